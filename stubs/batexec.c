/* Stand-in for the Windows shell's way of starting a bat file. Preloaded (LD_PRELOAD) into Mono,
 * it lets Mono's execute check pass for a path that ends in .bat, and makes the exec of such a
 * path run "$COMSPEC /c path" instead, as Windows does. A web address that Mono takes for a file
 * in the current folder is handed to xdg-open, as Windows hands it to the default browser.
 * Everything else is left alone.
 * Build: gcc -shared -fPIC -o stubs/batexec.so stubs/batexec.c -ldl */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/stat.h>
#include <unistd.h>

static int is_bat(const char *path)
{
    size_t n = path ? strlen(path) : 0;
    return n > 4 && strcasecmp(path + n - 4, ".bat") == 0 && getenv("COMSPEC") != NULL;
}

static char *web_address(const char *path)
{
    char *address = path ? strstr(path, "http://") : NULL;
    return address ? address : path ? strstr(path, "https://") : NULL;
}

int access(const char *path, int mode)
{
    int (*real_access)(const char *, int) = (int (*)(const char *, int))dlsym(RTLD_NEXT, "access");
    if (web_address(path))
        return 0;
    if (is_bat(path))
        mode &= ~X_OK;
    return real_access(path, mode);
}

int stat(const char *path, struct stat *buf)
{
    int (*real_stat)(const char *, struct stat *) = (int (*)(const char *, struct stat *))dlsym(RTLD_NEXT, "stat");
    if (web_address(path)) {
        memset(buf, 0, sizeof *buf);
        buf->st_mode = S_IFREG | 0755;
        return 0;
    }
    return real_stat(path, buf);
}

int execve(const char *path, char *const argv[], char *const envp[])
{
    int (*real_execve)(const char *, char *const[], char *const[]) =
        (int (*)(const char *, char *const[], char *const[]))dlsym(RTLD_NEXT, "execve");
    if (is_bat(path)) {
        char *comspec = getenv("COMSPEC");
        char *const shell_argv[] = { comspec, "/c", (char *)path, NULL };
        return real_execve(comspec, shell_argv, envp);
    }
    char *address = web_address(path);
    if (address) {
        char *const open_argv[] = { "xdg-open", address, NULL };
        return execvpe("xdg-open", open_argv, envp);
    }
    return real_execve(path, argv, envp);
}
