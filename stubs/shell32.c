/*
 * Stand-in for shell32.dll under Mono on Linux: ShellExecuteA, which ShellExec in mdlSystem calls.
 * It starts the file with its parameters in the given directory (a file that is not executable is
 * handed to xdg-open, as Windows opens a document with its program) and returns a value over 32,
 * or ERROR_FILE_NOT_FOUND (2) when the file does not exist.
 */
#include <limits.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>
#include <sys/wait.h>

#define ERROR_FILE_NOT_FOUND 2

int ShellExecuteA(int hWnd, const char *operation, const char *file, const char *parameters,
                  const char *directory, int showCmd)
{
    pid_t pid;
    char path[4096], full[PATH_MAX];
    int in_dir = directory != NULL && *directory != '\0';

    if (file == NULL || *file == '\0')
        return ERROR_FILE_NOT_FOUND;
    /* A relative file is looked for in the given directory. */
    if (in_dir && file[0] != '/')
        snprintf(path, sizeof path, "%s/%s", directory, file);
    else
        snprintf(path, sizeof path, "%s", file);
    if (realpath(path, full) == NULL)
        return ERROR_FILE_NOT_FOUND;

    pid = fork();
    if (pid == 0) {
        /* The grandchild runs the program, so that no child is left for Mono to reap. */
        if (fork() == 0) {
            setsid();
            if (in_dir && chdir(directory) != 0)
                _exit(127);
            if (access(full, X_OK) == 0)
                execl("/bin/sh", "sh", "-c", "exec \"$0\" $1", full, parameters ? parameters : "", (char *)NULL);
            else
                execlp("xdg-open", "xdg-open", full, (char *)NULL);
            _exit(127);
        }
        _exit(0);
    }
    if (pid < 0)
        return 0;
    waitpid(pid, NULL, 0);
    return 42;
}
