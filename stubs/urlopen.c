/*
 * Stand-in for the desktop's URL hand-off, preloaded into Mono (LD_PRELOAD). Debian's Mono 6.8
 * finds xdg-open for Process.Start("http://…") or Process.Start("mailto:…") but then fails
 * without running it, so FormVersion's web and mail buttons and FormMail's メール作成 would reach
 * no mail client or browser. Mono first tries the address as a program; this shim lets that
 * lookup find it and runs xdg-open with the address instead.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <string.h>
#include <sys/stat.h>
#include <unistd.h>

/* The address inside a program path that Mono built from it, or NULL. */
static const char *address_in(const char *path)
{
    static const char *schemes[] = { "http://", "https://", "mailto:" };
    size_t i;
    for (i = 0; path != NULL && i < sizeof schemes / sizeof schemes[0]; i++) {
        const char *found = strstr(path, schemes[i]);
        if (found != NULL && (found == path || found[-1] == '/'))
            return found;
    }
    return NULL;
}

int access(const char *path, int mode)
{
    static int (*real_access)(const char *, int);
    if (address_in(path) != NULL)
        return 0;
    if (real_access == NULL)
        real_access = (int (*)(const char *, int))dlsym(RTLD_NEXT, "access");
    return real_access(path, mode);
}

/* The address looks like an executable file, so that Mono goes on to run it. */
static int fake_program(struct stat *st)
{
    memset(st, 0, sizeof *st);
    st->st_mode = S_IFREG | 0755;
    return 0;
}

int stat(const char *path, struct stat *st)
{
    static int (*real_stat)(const char *, struct stat *);
    if (address_in(path) != NULL)
        return fake_program(st);
    if (real_stat == NULL)
        real_stat = (int (*)(const char *, struct stat *))dlsym(RTLD_NEXT, "stat");
    return real_stat(path, st);
}

int execve(const char *path, char *const argv[], char *const envp[])
{
    static int (*real_execve)(const char *, char *const[], char *const[]);
    const char *address = address_in(path);
    if (real_execve == NULL)
        real_execve = (int (*)(const char *, char *const[], char *const[]))dlsym(RTLD_NEXT, "execve");
    if (address != NULL) {
        char *open_argv[] = { "xdg-open", (char *)address, NULL };
        return execvpe("xdg-open", open_argv, envp);
    }
    return real_execve(path, argv, envp);
}
