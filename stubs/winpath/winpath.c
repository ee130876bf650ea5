/* Stand-in for Windows' file naming, for OblaVel under Mono: loaded with LD_PRELOAD, it
 * resolves each path that reaches these C library calls the way Windows would. A '\' is a
 * separator, a drive component such as "C:" restarts the path at the one drive "/", and a
 * name missing in its own case is taken in another case where the folder holds one.
 * Build: gcc -shared -fPIC -O2 -o winpath.so winpath.c -ldl */
#define _GNU_SOURCE
#include <ctype.h>
#include <dirent.h>
#include <dlfcn.h>
#include <fcntl.h>
#include <limits.h>
#include <stdarg.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/stat.h>
#include <sys/time.h>
#include <unistd.h>
#include <utime.h>

#define REAL(name) static __typeof__(name) *real_##name; \
    if (!real_##name) real_##name = (__typeof__(name) *)dlsym(RTLD_NEXT, #name)

static int exists(const char *path)
{
    struct stat st;
    REAL(lstat);
    return real_lstat(path, &st) == 0;
}

/* Appends to out (a folder, "" for the current one) the entry of that folder named as name in
 * any case; name itself where none is there. */
static void add_component(char *out, const char *name)
{
    size_t len = strlen(out);
    char *end = out + len;
    if (len && out[len - 1] != '/' && len + 1 < PATH_MAX) *end++ = '/', *end = 0;
    snprintf(end, PATH_MAX - (end - out), "%s", name);
    if (exists(out[0] ? out : ".")) return;
    REAL(opendir);
    *end = 0;
    DIR *dir = real_opendir(out[0] ? out : ".");
    struct dirent *entry;
    const char *found = name;
    while (dir && (entry = readdir(dir)))
        if (strcasecmp(entry->d_name, name) == 0) { found = entry->d_name; break; }
    snprintf(end, PATH_MAX - (end - out), "%s", found);
    if (dir) closedir(dir);
}

static const char *windows_path(const char *path, char *out)
{
    char copy[PATH_MAX], *part, *rest;
    if (!path || (!strchr(path, '\\') && exists(path)) || strlen(path) >= PATH_MAX) return path;
    strcpy(copy, path);
    for (part = copy; *part; part++) if (*part == '\\') *part = '/';
    strcpy(out, copy[0] == '/' ? "/" : "");
    for (part = strtok_r(copy, "/", &rest); part; part = strtok_r(NULL, "/", &rest)) {
        if (isalpha((unsigned char)part[0]) && part[1] == ':' && !part[2]) strcpy(out, "/");
        else if (strcmp(part, ".") != 0) add_component(out, part);
    }
    if (!out[0]) strcpy(out, ".");
    return out;
}

#define ONE_PATH(type, name, params, args) type name params \
    { char buf[PATH_MAX]; REAL(name); path = windows_path(path, buf); return real_##name args; }

ONE_PATH(int, stat, (const char *path, struct stat *st), (path, st))
ONE_PATH(int, lstat, (const char *path, struct stat *st), (path, st))
ONE_PATH(int, access, (const char *path, int mode), (path, mode))
ONE_PATH(int, mkdir, (const char *path, mode_t mode), (path, mode))
ONE_PATH(int, rmdir, (const char *path), (path))
ONE_PATH(int, chdir, (const char *path), (path))
ONE_PATH(int, unlink, (const char *path), (path))
ONE_PATH(int, chmod, (const char *path, mode_t mode), (path, mode))
ONE_PATH(DIR *, opendir, (const char *path), (path))
ONE_PATH(FILE *, fopen, (const char *path, const char *mode), (path, mode))
ONE_PATH(char *, realpath, (const char *path, char *resolved), (path, resolved))
ONE_PATH(ssize_t, readlink, (const char *path, char *buf2, size_t size), (path, buf2, size))
ONE_PATH(int, utime, (const char *path, const struct utimbuf *times), (path, times))
ONE_PATH(int, utimes, (const char *path, const struct timeval times[2]), (path, times))

int open(const char *path, int flags, ...)
{
    char buf[PATH_MAX];
    mode_t mode = 0;
    va_list args;
    REAL(open);
    va_start(args, flags);
    if (flags & (O_CREAT | O_TMPFILE)) mode = va_arg(args, mode_t);
    va_end(args);
    return real_open(windows_path(path, buf), flags, mode);
}

int rename(const char *from, const char *to)
{
    char buf_from[PATH_MAX], buf_to[PATH_MAX];
    REAL(rename);
    return real_rename(windows_path(from, buf_from), windows_path(to, buf_to));
}
