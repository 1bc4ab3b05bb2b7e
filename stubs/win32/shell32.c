/* shell32.c: stand-in for the shell32 functions that Win32API.vb declares, built as
   libshell32.so. ShellExecute hands a file or address to xdg-open where it is installed (else it
   writes the request to standard error), and takes shell:RecycleBinFolder as the freedesktop
   trash folder; SHFileOperation deletes, to that trash when FOF_ALLOWUNDO is set. */
#include "win32.h"
#include <fcntl.h>
#include <ftw.h>
#include <limits.h>
#include <stdio.h>
#include <sys/stat.h>
#include <sys/wait.h>
#include <time.h>
#include <unistd.h>

#define FO_DELETE 3
#define FOF_ALLOWUNDO 0x40

typedef struct {
    void *hwnd;
    DWORD wFunc;
    const WCHAR *pFrom, *pTo;
    uint16_t fFlags;
    BOOL fAnyOperationsAborted;
    void *hNameMappings;
    const WCHAR *lpszProgressTitle;
} SHFILEOPSTRUCTW;

static int on_path(const char *program)
{
    char file[PATH_MAX], *paths = strdup(getenv("PATH") ? getenv("PATH") : ""), *save = NULL;
    int found = 0;
    for (char *dir = strtok_r(paths, ":", &save); dir && !found; dir = strtok_r(NULL, ":", &save)) {
        snprintf(file, sizeof file, "%s/%s", dir, program);
        found = !access(file, X_OK);
    }
    free(paths);
    return found;
}

/* ~/.local/share/Trash, or $XDG_DATA_HOME/Trash. */
static void trash_folder(char *trash, size_t size)
{
    const char *data = getenv("XDG_DATA_HOME");
    if (data && *data) snprintf(trash, size, "%s/Trash", data);
    else snprintf(trash, size, "%s/.local/share/Trash", getenv("HOME") ? getenv("HOME") : "");
}

/* Returns 42, as Windows returns a value above 32 for success. */
intptr_t ShellExecuteW(void *hwnd, const WCHAR *lpOperation, const WCHAR *lpFile,
                       const WCHAR *lpParameters, const WCHAR *lpDirectory, int nShowCmd)
{
    char *file = utf8(lpFile);
    if (file && !strstr(file, ":/") && strncmp(file, "mailto:", 7)) {
        free(file);
        file = plain_path(lpFile);
    }
    if (file && !strcmp(file, "shell:RecycleBinFolder")) {
        file = realloc(file, PATH_MAX);
        trash_folder(file, PATH_MAX);
    }
    if (file && on_path("xdg-open")) {
        /* Detached through a second fork, so nothing is left to wait for. */
        pid_t pid = fork();
        if (pid == 0) {
            if (fork() == 0) {
                setsid();
                execlp("xdg-open", "xdg-open", file, (char *)NULL);
            }
            _exit(0);
        }
        if (pid > 0) waitpid(pid, NULL, 0);
    } else {
        char *operation = utf8(lpOperation), *parameters = utf8(lpParameters);
        fprintf(stderr, "ShellExecute: %s %s%s%s\n", operation && *operation ? operation : "open",
                file ? file : "", parameters && *parameters ? " " : "", parameters ? parameters : "");
        free(operation);
        free(parameters);
    }
    free(file);
    return 42;
}

static int remove_entry(const char *path, const struct stat *st, int flag, struct FTW *ftw)
{
    return remove(path);
}

static void url_escape(FILE *f, const char *s)
{
    for (; *s; s++)
        if ((*s >= 'a' && *s <= 'z') || (*s >= 'A' && *s <= 'Z') || (*s >= '0' && *s <= '9') || strchr("/-_.~", *s))
            fputc(*s, f);
        else
            fprintf(f, "%%%02X", (unsigned char)*s);
}

/* Moves path into ~/.local/share/Trash (or $XDG_DATA_HOME/Trash) with its .trashinfo. */
static int move_to_trash(const char *path)
{
    char trash[PATH_MAX], info[PATH_MAX], target[PATH_MAX], full[PATH_MAX], date[32];
    const char *name = strrchr(path, '/');
    name = name ? name + 1 : path;
    trash_folder(trash, sizeof trash);
    if (!realpath(path, full)) return -1;
    /* The trash folders, parents first. */
    snprintf(info, sizeof info, "%s/files", trash);
    for (char *p = info + 1; (p = strchr(p, '/')); *p++ = '/') {
        *p = 0;
        mkdir(info, 0700);
    }
    mkdir(info, 0700);
    snprintf(info, sizeof info, "%s/info", trash);
    mkdir(info, 0700);
    /* The .trashinfo, made with O_EXCL, reserves a name not yet in use. */
    int fd = -1;
    for (int i = 1; fd < 0; i++) {
        if (i == 1) snprintf(target, sizeof target, "%s", name);
        else snprintf(target, sizeof target, "%s.%d", name, i);
        snprintf(info, sizeof info, "%s/info/%s.trashinfo", trash, target);
        fd = open(info, O_WRONLY | O_CREAT | O_EXCL, 0600);
        if (fd < 0 && errno != EEXIST) return -1;
    }
    time_t now = time(NULL);
    strftime(date, sizeof date, "%Y-%m-%dT%H:%M:%S", localtime(&now));
    FILE *f = fdopen(fd, "w");
    fputs("[Trash Info]\nPath=", f);
    url_escape(f, full);
    fprintf(f, "\nDeletionDate=%s\n", date);
    fclose(f);
    char moved[PATH_MAX];
    snprintf(moved, sizeof moved, "%s/files/%s", trash, target);
    if (!rename(path, moved)) return 0;
    int e = errno;
    unlink(info);
    errno = e;
    return -1;
}

/* FO_DELETE alone; a file on another file system than the trash is deleted for good, as Windows
   does where a drive has no recycle bin. Returns 0 or a Windows error code. */
int SHFileOperationW(SHFILEOPSTRUCTW *lpFileOp)
{
    if (lpFileOp->wFunc != FO_DELETE) return 87;
    lpFileOp->fAnyOperationsAborted = 0;
    for (const WCHAR *w = lpFileOp->pFrom; w && *w; ) {
        char *path = plain_path(w);
        struct stat st;
        int failed = lstat(path, &st);
        if (failed) ;
        else if (!(lpFileOp->fFlags & FOF_ALLOWUNDO)) failed = nftw(path, remove_entry, 16, FTW_DEPTH | FTW_PHYS);
        else if (move_to_trash(path)) failed = errno == EXDEV ? nftw(path, remove_entry, 16, FTW_DEPTH | FTW_PHYS) : -1;
        int e = errno;
        free(path);
        if (failed) return win_error(e);
        while (*w++);
    }
    return 0;
}
