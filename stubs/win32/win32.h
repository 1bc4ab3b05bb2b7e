/* win32.h: what kernel32.c, user32.c and shell32.c share: Windows types, UTF-16 strings to
   UTF-8, Windows paths to plain paths, and errno values to Windows error codes. */
#ifndef WIN32_STUB_H
#define WIN32_STUB_H
#define _GNU_SOURCE
#include <errno.h>
#include <stdint.h>
#include <stdlib.h>
#include <string.h>

typedef int BOOL;
typedef uint32_t DWORD;
typedef uint16_t WCHAR;
typedef void *HANDLE;
#define INVALID_HANDLE_VALUE ((HANDLE)(intptr_t)-1)

/* A UTF-16 string (as Mono passes CharSet.Unicode strings) as a new UTF-8 string; NULL stays NULL. */
static inline char *utf8(const WCHAR *w)
{
    if (!w) return NULL;
    size_t n = 0;
    while (w[n]) n++;
    char *s = malloc(n * 3 + 1), *p = s;
    for (size_t i = 0; i < n; i++) {
        uint32_t c = w[i];
        if (c >= 0xD800 && c < 0xDC00 && w[i + 1] >= 0xDC00 && w[i + 1] < 0xE000)
            c = 0x10000 + ((c - 0xD800) << 10) + (w[++i] - 0xDC00);
        if (c < 0x80) *p++ = c;
        else if (c < 0x800) { *p++ = 0xC0 | c >> 6; *p++ = 0x80 | (c & 0x3F); }
        else if (c < 0x10000) { *p++ = 0xE0 | c >> 12; *p++ = 0x80 | (c >> 6 & 0x3F); *p++ = 0x80 | (c & 0x3F); }
        else { *p++ = 0xF0 | c >> 18; *p++ = 0x80 | (c >> 12 & 0x3F); *p++ = 0x80 | (c >> 6 & 0x3F); *p++ = 0x80 | (c & 0x3F); }
    }
    *p = 0;
    return s;
}

/* A Windows path as a plain path: "\\?\" dropped ("\\?\UNC\" becomes "//"), backslashes made slashes. */
static inline char *plain_path(const WCHAR *w)
{
    char *s = utf8(w);
    if (!s) return NULL;
    if (!strncmp(s, "\\\\?\\UNC\\", 8)) memmove(s + 2, s + 8, strlen(s + 8) + 1);
    else if (!strncmp(s, "\\\\?\\", 4)) memmove(s, s + 4, strlen(s + 4) + 1);
    for (char *p = s; *p; p++)
        if (*p == '\\') *p = '/';
    return s;
}

/* The Windows error code for an errno value. */
static inline int win_error(int e)
{
    switch (e) {
    case ENOENT: return 2;              /* ERROR_FILE_NOT_FOUND */
    case ENOTDIR: return 3;             /* ERROR_PATH_NOT_FOUND */
    case EMFILE: case ENFILE: return 4; /* ERROR_TOO_MANY_OPEN_FILES */
    case EBADF: return 6;               /* ERROR_INVALID_HANDLE */
    case EACCES: case EPERM: case EROFS: case EISDIR: return 5; /* ERROR_ACCESS_DENIED */
    case EXDEV: return 17;              /* ERROR_NOT_SAME_DEVICE */
    case EBUSY: case ETXTBSY: case EWOULDBLOCK: return 32; /* ERROR_SHARING_VIOLATION */
    case EEXIST: return 80;             /* ERROR_FILE_EXISTS */
    case EINVAL: return 87;             /* ERROR_INVALID_PARAMETER */
    case ENOSPC: case EDQUOT: return 112; /* ERROR_DISK_FULL */
    case ENOTEMPTY: return 145;         /* ERROR_DIR_NOT_EMPTY */
    case ENAMETOOLONG: return 206;      /* ERROR_FILENAME_EXCED_RANGE */
    default: return 31;                 /* ERROR_GEN_FAILURE */
    }
}

/* Fails with a Windows error code. Mono's SetLastError reads errno right after the call, so the
   code is left there: set it last, after any call that may change errno. */
#define FAIL_WITH(code) (errno = (code), 0)
#define FAIL() FAIL_WITH(win_error(errno))

#endif
