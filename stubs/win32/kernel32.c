/* kernel32.c: stand-in for the kernel32 functions that Win32API.vb declares, built as
   libkernel32.so. They work on this machine's files: copy and move with the progress callback,
   attributes, file times, find-first, open with share mode as an flock lock, close. */
#include "win32.h"
#include <fcntl.h>
#include <stdio.h>
#include <sys/file.h>
#include <sys/stat.h>
#include <sys/xattr.h>
#include <unistd.h>

typedef struct { DWORD dwLowDateTime, dwHighDateTime; } FILETIME;

typedef struct {
    DWORD dwFileAttributes;
    FILETIME ftCreationTime, ftLastAccessTime, ftLastWriteTime;
    DWORD nFileSizeHigh, nFileSizeLow, dwReserved0, dwReserved1;
    WCHAR cFileName[260];
    WCHAR cAlternateFileName[14];
} WIN32_FIND_DATAW;

typedef DWORD (*PROGRESS_ROUTINE)(int64_t TotalFileSize, int64_t TotalBytesTransferred,
                                  int64_t StreamSize, int64_t StreamBytesTransferred,
                                  DWORD dwStreamNumber, DWORD dwCallbackReason,
                                  HANDLE hSourceFile, HANDLE hDestinationFile, void *lpData);

#define HANDLE_OF(fd) ((HANDLE)(intptr_t)((fd) + 1))
#define FD_OF(h) ((int)(intptr_t)(h) - 1)

#define ATTR_READONLY 0x1
#define ATTR_HIDDEN 0x2
#define ATTR_DIRECTORY 0x10
#define ATTR_NORMAL 0x80
#define ATTR_REPARSE_POINT 0x400
/* Hidden, system, archive, temporary, offline, not content indexed: kept in an extended
   attribute where the file system allows it (read-only too for folders, whose write
   permission stays as it is). */
#define KEPT_ATTRIBUTES (0x2 | 0x4 | 0x20 | 0x100 | 0x1000 | 0x2000)
#define ATTRIBUTES_XATTR "user.win32.attributes"

#define COPY_FILE_FAIL_IF_EXISTS 0x1
#define COPY_FILE_COPY_SYMLINK 0x800
#define MOVEFILE_REPLACE_EXISTING 0x1
#define MOVEFILE_COPY_ALLOWED 0x2
#define PROGRESS_CANCEL 1
#define PROGRESS_STOP 2
#define PROGRESS_QUIET 3
#define ERROR_ALREADY_EXISTS 183
#define ERROR_REQUEST_ABORTED 1235
#define COPY_CHUNK (1 << 20)

/* 100-ns intervals between 1601-01-01 (FILETIME) and 1970-01-01. */
#define EPOCH_DIFFERENCE 116444736000000000LL

static FILETIME to_filetime(struct timespec t)
{
    uint64_t v = (uint64_t)((int64_t)t.tv_sec * 10000000 + t.tv_nsec / 100 + EPOCH_DIFFERENCE);
    return (FILETIME){ (DWORD)v, (DWORD)(v >> 32) };
}

/* NULL, zero and all-ones FILETIMEs leave the time as it is, as on Windows. */
static struct timespec from_filetime(const FILETIME *f)
{
    if (!f || (!f->dwLowDateTime && !f->dwHighDateTime) ||
        (f->dwLowDateTime == 0xFFFFFFFF && f->dwHighDateTime == 0xFFFFFFFF))
        return (struct timespec){ 0, UTIME_OMIT };
    int64_t v = (int64_t)((uint64_t)f->dwHighDateTime << 32 | f->dwLowDateTime) - EPOCH_DIFFERENCE;
    int64_t s = v / 10000000, r = v % 10000000;
    if (r < 0) { s--; r += 10000000; }
    return (struct timespec){ s, r * 100 };
}

static DWORD kept_attributes(const char *path)
{
    char v[16] = { 0 };
    return getxattr(path, ATTRIBUTES_XATTR, v, sizeof v - 1) > 0 ? (DWORD)strtoul(v, NULL, 10) : 0;
}

/* Read-only is a file without write permission; hidden also a name that starts with a dot. */
static DWORD attributes_of(const char *path, const struct stat *st)
{
    struct stat l;
    const char *name = strrchr(path, '/');
    name = name ? name + 1 : path;
    DWORD a = kept_attributes(path);
    if (S_ISDIR(st->st_mode)) a |= ATTR_DIRECTORY;
    else if (!(st->st_mode & 0222)) a |= ATTR_READONLY;
    if (!lstat(path, &l) && S_ISLNK(l.st_mode)) a |= ATTR_REPARSE_POINT;
    if (name[0] == '.' && strcmp(name, ".") && strcmp(name, "..")) a |= ATTR_HIDDEN;
    return a ? a : ATTR_NORMAL;
}

/* Opens and takes an flock lock without waiting; a lock held elsewhere is a sharing violation. */
static int open_locked(const char *path, int oflags, int lock)
{
    int fd = open(path, oflags | O_CLOEXEC, 0666);
    if (fd >= 0 && flock(fd, lock | LOCK_NB)) {
        close(fd);
        errno = EWOULDBLOCK;
        return -1;
    }
    return fd;
}

static int write_all(int fd, const char *buf, ssize_t n)
{
    for (ssize_t w; n > 0; buf += w, n -= w)
        if ((w = write(fd, buf, n)) < 0) return -1;
    return 0;
}

/* Copies as CopyFileEx does; on failure errno holds the Windows error code. */
static BOOL copy_file(const char *from, const char *to, PROGRESS_ROUTINE progress, void *data,
                      const BOOL *cancel, DWORD flags)
{
    struct stat st, dst;
    int exists = !lstat(to, &dst);
    if (lstat(from, &st)) return FAIL();
    if (exists && (flags & COPY_FILE_FAIL_IF_EXISTS)) return FAIL_WITH(80);
    if (S_ISLNK(st.st_mode) && (flags & COPY_FILE_COPY_SYMLINK)) {
        char target[4096];
        ssize_t n = readlink(from, target, sizeof target - 1);
        if (n < 0 || (exists && unlink(to))) return FAIL();
        target[n] = 0;
        return symlink(target, to) ? FAIL() : 1;
    }
    /* As on Windows, an existing read-only or hidden destination is not overwritten. */
    if (exists && !S_ISDIR(dst.st_mode) && (!(dst.st_mode & 0222) || (kept_attributes(to) & ATTR_HIDDEN)))
        return FAIL_WITH(5);
    int in = open_locked(from, O_RDONLY, LOCK_SH);
    if (in < 0) return FAIL();
    if (fstat(in, &st) || S_ISDIR(st.st_mode)) {
        int e = S_ISDIR(st.st_mode) ? EACCES : errno;
        close(in);
        return FAIL_WITH(win_error(e));
    }
    int out = open_locked(to, O_WRONLY | O_CREAT | (flags & COPY_FILE_FAIL_IF_EXISTS ? O_EXCL : 0), LOCK_EX);
    if (out < 0 || ftruncate(out, 0)) {
        int e = errno;
        close(in);
        if (out >= 0) close(out);
        return FAIL_WITH(win_error(e));
    }
    char *buf = malloc(COPY_CHUNK);
    int64_t total = st.st_size, done = 0;
    DWORD reason = 1, answer = 0; /* CALLBACK_STREAM_SWITCH first, then CALLBACK_CHUNK_FINISHED */
    int error = 0, quiet = !progress;
    ssize_t n = 0;
    for (;;) {
        if (!quiet) {
            answer = progress(total, done, total, done, 1, reason, HANDLE_OF(in), HANDLE_OF(out), data);
            quiet = answer == PROGRESS_QUIET;
        }
        if (answer == PROGRESS_CANCEL || answer == PROGRESS_STOP || (cancel && *cancel)) {
            error = ERROR_REQUEST_ABORTED;
            break;
        }
        if (reason == 0 && (n == 0 || done >= total)) break;
        reason = 0;
        if ((n = read(in, buf, COPY_CHUNK)) < 0 || write_all(out, buf, n)) {
            error = win_error(errno);
            break;
        }
        done += n;
    }
    free(buf);
    if (!error) {
        char v[16];
        ssize_t len = fgetxattr(in, ATTRIBUTES_XATTR, v, sizeof v);
        if (len > 0) fsetxattr(out, ATTRIBUTES_XATTR, v, len, 0);
        struct timespec times[2] = { st.st_atim, st.st_mtim };
        if (fchmod(out, st.st_mode & 07777) || futimens(out, times)) error = win_error(errno);
    }
    if (close(out) && !error) error = win_error(errno);
    close(in);
    if (error) unlink(to);
    return error ? FAIL_WITH(error) : 1;
}

BOOL CopyFileExW(const WCHAR *lpExistingFileName, const WCHAR *lpNewFileName,
                 PROGRESS_ROUTINE lpProgressRoutine, void *lpData, const BOOL *pbCancel, DWORD dwCopyFlags)
{
    char *from = plain_path(lpExistingFileName), *to = plain_path(lpNewFileName);
    BOOL ok = copy_file(from, to, lpProgressRoutine, lpData, pbCancel, dwCopyFlags);
    int e = errno;
    free(from);
    free(to);
    errno = e;
    return ok;
}

/* A rename; across file systems (MOVEFILE_COPY_ALLOWED) a copy with progress, then a delete. */
BOOL MoveFileWithProgressW(const WCHAR *lpExistingFileName, const WCHAR *lpNewFileName,
                           PROGRESS_ROUTINE lpProgressRoutine, void *lpData, DWORD dwFlags)
{
    char *from = plain_path(lpExistingFileName), *to = plain_path(lpNewFileName);
    struct stat sf, st;
    BOOL ok;
    if (lstat(from, &sf)) ok = FAIL();
    else if (!(dwFlags & MOVEFILE_REPLACE_EXISTING) && !lstat(to, &st) &&
             (st.st_ino != sf.st_ino || st.st_dev != sf.st_dev))
        ok = FAIL_WITH(ERROR_ALREADY_EXISTS);
    else if (!rename(from, to)) ok = 1;
    else if (errno != EXDEV || !(dwFlags & MOVEFILE_COPY_ALLOWED) || S_ISDIR(sf.st_mode)) ok = FAIL();
    else
        ok = copy_file(from, to, lpProgressRoutine, lpData, NULL,
                       COPY_FILE_COPY_SYMLINK | (dwFlags & MOVEFILE_REPLACE_EXISTING ? 0 : COPY_FILE_FAIL_IF_EXISTS)) &&
             (unlink(from) ? FAIL() : 1);
    int e = errno;
    free(from);
    free(to);
    errno = e;
    return ok;
}

/* Handles are the descriptor + 1. A share mode without FILE_SHARE_READ takes an exclusive lock,
   any other a shared one. */
HANDLE CreateFileW(const WCHAR *lpFileName, DWORD dwDesiredAccess, DWORD dwShareMode,
                   void *lpSecurityAttributes, DWORD dwCreationDisposition,
                   DWORD dwFlagsAndAttributes, HANDLE hTemplateFile)
{
    static const int disposition[] = { 0, O_CREAT | O_EXCL, O_CREAT, 0, O_CREAT, 0 };
    char *path = plain_path(lpFileName);
    int write = dwDesiredAccess & (0x40000000 | 0x10000000 | 0x2 | 0x4);
    int read = dwDesiredAccess & (0x80000000 | 0x10000000 | 0x1);
    int fd = -1, e = EINVAL;
    struct stat st;
    if (dwCreationDisposition >= 1 && dwCreationDisposition <= 5) {
        int oflags = (write ? (read ? O_RDWR : O_WRONLY) : O_RDONLY) | disposition[dwCreationDisposition];
        fd = open_locked(path, oflags, dwShareMode & 1 ? LOCK_SH : LOCK_EX);
        /* Folders open (read only) with FILE_FLAG_BACKUP_SEMANTICS alone. */
        if (fd < 0 && errno == EISDIR && (dwFlagsAndAttributes & 0x02000000))
            fd = open_locked(path, O_RDONLY, dwShareMode & 1 ? LOCK_SH : LOCK_EX);
        e = errno;
        if (fd >= 0 && !fstat(fd, &st) && S_ISDIR(st.st_mode) && !(dwFlagsAndAttributes & 0x02000000)) {
            close(fd);
            fd = -1;
            e = EACCES;
        }
        /* CREATE_ALWAYS and TRUNCATE_EXISTING empty the file once it is locked. */
        if (fd >= 0 && (dwCreationDisposition == 2 || dwCreationDisposition == 5) && ftruncate(fd, 0)) {
            e = errno;
            close(fd);
            fd = -1;
        }
    }
    free(path);
    errno = win_error(e);
    return fd < 0 ? INVALID_HANDLE_VALUE : HANDLE_OF(fd);
}

BOOL CloseHandle(HANDLE hObject)
{
    return close(FD_OF(hObject)) ? FAIL() : 1;
}

/* The creation time cannot be set on this file system and is left as it is. */
BOOL SetFileTime(HANDLE hFile, const FILETIME *lpCreationTime, const FILETIME *lpLastAccessTime,
                 const FILETIME *lpLastWriteTime)
{
    struct timespec times[2] = { from_filetime(lpLastAccessTime), from_filetime(lpLastWriteTime) };
    return futimens(FD_OF(hFile), times) ? FAIL() : 1;
}

DWORD GetFileAttributesW(const WCHAR *lpFileName)
{
    char *path = plain_path(lpFileName);
    struct stat st;
    DWORD a = stat(path, &st) ? (DWORD)-1 : attributes_of(path, &st);
    int e = errno;
    free(path);
    errno = a == (DWORD)-1 ? win_error(e) : 0;
    return a;
}

/* Read-only is the write permission of a file; the kept attributes go to the extended
   attribute where the file system can keep it. */
BOOL SetFileAttributesW(const WCHAR *lpFileName, DWORD dwFileAttributes)
{
    char *path = plain_path(lpFileName);
    struct stat st;
    BOOL ok = !stat(path, &st);
    if (ok && !S_ISDIR(st.st_mode)) {
        mode_t mode = dwFileAttributes & ATTR_READONLY ? st.st_mode & ~0222
                      : st.st_mode & 0222 ? st.st_mode : st.st_mode | S_IWUSR;
        ok = mode == st.st_mode || !chmod(path, mode & 07777);
    }
    int e = errno;
    if (ok) {
        DWORD kept = dwFileAttributes & (KEPT_ATTRIBUTES | (S_ISDIR(st.st_mode) ? ATTR_READONLY : 0));
        char v[16];
        snprintf(v, sizeof v, "%u", kept);
        if (kept) setxattr(path, ATTRIBUTES_XATTR, v, strlen(v), 0);
        else removexattr(path, ATTRIBUTES_XATTR);
    }
    free(path);
    errno = ok ? 0 : win_error(e);
    return ok;
}

/* Times as Mono reports them: no birth time here, so creation is the earlier of change and write time. */
static void fill_find_data(const char *path, const struct stat *st, WIN32_FIND_DATAW *d)
{
    const char *name = strrchr(path, '/');
    name = name && name[1] ? name + 1 : path;
    memset(d, 0, sizeof *d);
    d->dwFileAttributes = attributes_of(path, st);
    d->ftCreationTime = to_filetime(st->st_ctim.tv_sec < st->st_mtim.tv_sec ? st->st_ctim : st->st_mtim);
    d->ftLastAccessTime = to_filetime(st->st_atim);
    d->ftLastWriteTime = to_filetime(st->st_mtim);
    if (!S_ISDIR(st->st_mode)) {
        d->nFileSizeHigh = (DWORD)((uint64_t)st->st_size >> 32);
        d->nFileSizeLow = (DWORD)st->st_size;
    }
    /* The name back to UTF-16. */
    const unsigned char *s = (const unsigned char *)name;
    for (int i = 0; *s && i < 258;) {
        uint32_t c = *s++;
        int more = c >= 0xF0 ? 3 : c >= 0xE0 ? 2 : c >= 0xC0 ? 1 : 0;
        c &= more ? 0x3F >> more : 0x7F;
        while (more-- && (*s & 0xC0) == 0x80) c = c << 6 | (*s++ & 0x3F);
        if (c >= 0x10000) {
            d->cFileName[i++] = 0xD800 + ((c - 0x10000) >> 10);
            c = 0xDC00 + (c & 0x3FF);
        }
        d->cFileName[i++] = c;
    }
}

/* Finds the file or folder named (names with wildcards are not searched). The handle holds
   nothing further. */
HANDLE FindFirstFileW(const WCHAR *lpFileName, WIN32_FIND_DATAW *lpFindFileData)
{
    char *path = plain_path(lpFileName);
    struct stat st;
    int wildcards = strpbrk(path, "*?") != NULL;
    int found = !wildcards && !stat(path, &st);
    int e = wildcards ? ENOENT : errno;
    if (found) fill_find_data(path, &st, lpFindFileData);
    free(path);
    errno = win_error(e);
    return found ? malloc(1) : INVALID_HANDLE_VALUE;
}

BOOL FindClose(HANDLE hFindFile)
{
    free(hFindFile);
    return 1;
}

/* No short (8.3) or other long names here: a path that exists is its own short and long name. */
static DWORD same_path(const WCHAR *in, WCHAR *out, DWORD cch)
{
    char *path = plain_path(in);
    struct stat st;
    int e = stat(path, &st) ? errno : 0;
    free(path);
    if (e) return FAIL_WITH(win_error(e));
    DWORD n = 0;
    while (in[n]) n++;
    if (n >= cch) return n + 1;
    memmove(out, in, (n + 1) * sizeof(WCHAR));
    return n;
}

DWORD GetShortPathNameW(const WCHAR *lpszLongPath, WCHAR *lpszShortPath, DWORD cchBuffer)
{
    return same_path(lpszLongPath, lpszShortPath, cchBuffer);
}

DWORD GetLongPathNameW(const WCHAR *lpszShortPath, WCHAR *lpszLongPath, DWORD cchBuffer)
{
    return same_path(lpszShortPath, lpszLongPath, cchBuffer);
}

/* There is no power management to tell: the previous state is answered as ES_CONTINUOUS. */
DWORD SetThreadExecutionState(DWORD esFlags)
{
    (void)esFlags;
    return 0x80000000u;
}
