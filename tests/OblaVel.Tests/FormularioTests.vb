' The form's Load: staging folders, last update date, drive scan and the client's name.
Public Class FormularioTests
    Inherits Entorno

    <Fact>
    Public Sub Load_shows_the_date_of_the_last_update()
        Abrir_Formulario()

        Assert.True(File.Exists(Raiz_Ftp & "2811261030.SFD"))
        ' The file name's digits 2811261030 appear on the label as 28/11/26 10:30.
        Assert.Equal("Ultima actualización: 28/11/26 10:30", Formulario.Fecha.Text)
    End Sub

    <Fact>
    Public Sub Load_makes_the_staging_folders_and_enables_the_modules_found()
        Crear_Modulo("/Softtran", False, "SOFTTRAN.EXE=old")
        Crear_Modulo("/Almacen", False, "SOFTGES.EXE=old")

        Abrir_Formulario()

        For Each Carpeta In {"Softtran/Log", "Softtran/Doc_Crystal", "Softtran/RenleniaTBai", "Softges/x64", "Softges/x86", "Softcon/Log", "Conexion_Renlenia/Log"}
            Assert.True(Directory.Exists("/Softseg/Renlenia_Update/" & Carpeta), Carpeta)
        Next
        ' CheckBox1 follows /Softtran, CheckBox2 /Almacen and CheckBox3 /Softcon. Only the first
        ' two folders exist here.
        Assert.True(Formulario.CheckBox1.Enabled)
        Assert.True(Formulario.CheckBox2.Enabled)
        Assert.False(Formulario.CheckBox3.Enabled)
        Assert.Contains("/", Formulario.ComboBox1.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub Almacen_client_is_code_29999_or_else_the_invoice_of_code_20()
        Crear_Modulo("/Almacen", True, "SOFTGES.EXE=old")
        Datos_ERP("FAuxiliar VALUES (29999, 'Almacenes Norte', NULL)", "FAuxiliar VALUES (20, NULL, 1583)")
        Abrir_Formulario()
        ' Code 29999 carries the name in ValorAlfa1, which wins when it is set.
        Assert.Equal("Almacenes Norte", Privado("Nombre_Cliente"))

        ' A name of blanks counts as none. The client becomes "Factura" and code 20's Valor3.
        Datos_ERP("FAuxiliar VALUES (29999, '  ', NULL)", "FAuxiliar VALUES (20, NULL, 1583)")
        Abrir_Formulario()
        Assert.Equal("Factura 1583", Privado("Nombre_Cliente"))
    End Sub

    <Fact>
    Public Sub Softtran_client_is_the_first_section_client_or_else_client_0000()
        Crear_Modulo("/Softtran", True, "SOFTTRAN.EXE=old")
        Dim Clientes = {"FBascli VALUES ('0000', 'Cliente general')", "FBascli VALUES ('4300001', 'Transportes Sur')", "FSeccion VALUES (2)"}
        ' FSeccion gives section 2. The FAuxil row numbered 2 holds the client code after 43
        ' blanks, with trailing blanks. That code finds the client in FBascli.
        Datos_ERP(Clientes.Concat({"FAuxil VALUES (1, 2, '" & Space(43) & "4300001   ')"}).ToArray())
        Abrir_Formulario()
        Assert.Equal("Transportes Sur", Privado("Nombre_Cliente"))

        ' The row is numbered 3 and no longer matches section 2, so the name falls back to client
        ' 0000.
        Datos_ERP(Clientes.Concat({"FAuxil VALUES (1, 3, '" & Space(43) & "4300001')"}).ToArray())
        Abrir_Formulario()
        Assert.Equal("Cliente general", Privado("Nombre_Cliente"))
    End Sub
End Class
