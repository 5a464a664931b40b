/* Stand-in for the KERNEL32.DLL functions that the program declares (INI.vb, PlanRoomDraw.vb), which
 * cannot be had off Windows. Built by the build into libkernel32stub.so beside the program and mapped
 * to KERNEL32.DLL with a dllmap in app.config. Mono passes the strings as UTF-8.
 * Ini files: section and key names match without regard to case; a missing file, section or key
 * gives the default; a write creates the file, section and key; a NULL key deletes the section and
 * a NULL value deletes the key. The program writes paths with backslashes: they are read as '/'.
 * Also the SHELL32.DLL function ShellExecuteEx (frmImageShow's プロパティ), mapped to this library
 * with a dllmap for Shell32: the property sheet it asks for is a part of the Windows shell, so the
 * stand-in says on stderr which verb was asked for which file. */
#include <errno.h>
#include <unistd.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>
#include <time.h>

typedef struct { char **lines; int count; } IniText;

/* The file name with '/' for each backslash. */
static const char *unix_path(const char *path)
{
    static char buf[4096];
    snprintf(buf, sizeof buf, "%s", path);
    for (char *c = buf; *c; c++) if (*c == '\\') *c = '/';
    return buf;
}

static void ini_load(const char *path, IniText *t)
{
    char buf[8192];
    FILE *f = fopen(unix_path(path), "rb");
    t->lines = NULL; t->count = 0;
    if (!f) return;
    while (fgets(buf, sizeof buf, f)) {
        buf[strcspn(buf, "\r\n")] = '\0';
        t->lines = realloc(t->lines, sizeof(char *) * (t->count + 1));
        t->lines[t->count++] = strdup(buf);
    }
    fclose(f);
}

static void ini_free(IniText *t)
{
    for (int i = 0; i < t->count; i++) free(t->lines[i]);
    free(t->lines);
}

/* Copies s without the white space around it into out (size bytes). */
static void trim_copy(const char *s, size_t n, char *out, size_t size)
{
    while (n > 0 && isspace((unsigned char)*s)) { s++; n--; }
    while (n > 0 && isspace((unsigned char)s[n - 1])) n--;
    if (n >= size) n = size - 1;
    memcpy(out, s, n);
    out[n] = '\0';
}

/* Is line i the header of the named section? */
static int is_section(const char *line, const char *section)
{
    char name[1024];
    const char *end;
    while (isspace((unsigned char)*line)) line++;
    if (*line != '[' || !(end = strchr(line, ']'))) return 0;
    trim_copy(line + 1, end - line - 1, name, sizeof name);
    return section == NULL || strcasecmp(name, section) == 0;
}

/* Finds the key in the section [start, stop): the line index, and the value's start. */
static int find_key(IniText *t, int start, int stop, const char *key, const char **value)
{
    char name[1024];
    for (int i = start; i < stop; i++) {
        const char *eq = strchr(t->lines[i], '=');
        if (!eq) continue;
        trim_copy(t->lines[i], eq - t->lines[i], name, sizeof name);
        if (strcasecmp(name, key) == 0) { *value = eq + 1; return i; }
    }
    return -1;
}

/* The section's header line, or -1; *stop is the line after its last. */
static int find_section(IniText *t, const char *section, int *stop)
{
    for (int i = 0; i < t->count; i++) {
        if (!is_section(t->lines[i], section)) continue;
        *stop = i + 1;
        while (*stop < t->count && !is_section(t->lines[*stop], NULL)) (*stop)++;
        return i;
    }
    return -1;
}

/* Looks the value up; returns 1 and copies it into out when found. */
static int ini_lookup(const char *section, const char *key, const char *file, char *out, size_t size)
{
    IniText t;
    int stop, found = 0;
    const char *value;
    ini_load(file, &t);
    int head = find_section(&t, section, &stop);
    if (head >= 0 && find_key(&t, head + 1, stop, key, &value) >= 0) {
        trim_copy(value, strlen(value), out, size);
        found = 1;
    }
    ini_free(&t);
    return found;
}

int GetPrivateProfileString(const char *section, const char *key, const char *def,
                            char *returned, int size, const char *file)
{
    if (size <= 0) return 0;
    if (!section || !key || !ini_lookup(section, key, file, returned, size))
        trim_copy(def ? def : "", def ? strlen(def) : 0, returned, size);
    /* A cut must not end inside a UTF-8 character. */
    size_t n = strlen(returned);
    if (n == (size_t)size - 1) {
        while (n > 0 && ((unsigned char)returned[n - 1] & 0xC0) == 0x80) n--;
        if (n > 0 && ((unsigned char)returned[n - 1] & 0x80)) n--;
        if (n < (size_t)size - 1) returned[n] = '\0';
    }
    return (int)strlen(returned);
}

int GetPrivateProfileInt(const char *section, const char *key, int def, const char *file)
{
    char value[1024];
    if (!section || !key || !ini_lookup(section, key, file, value, sizeof value)) return def;
    return (int)strtol(value, NULL, 10);
}

int WritePrivateProfileString(const char *section, const char *key, const char *value, const char *file)
{
    IniText t;
    int stop, line = -1;
    const char *old;
    char *added = NULL;
    if (!section) return 0;
    ini_load(file, &t);
    int head = find_section(&t, section, &stop);
    int from = 0, to = 0; /* lines [from, to) are dropped */
    if (!key) {
        if (head >= 0) { from = head; to = stop; }
    } else if (head >= 0 && (line = find_key(&t, head + 1, stop, key, &old)) >= 0) {
        from = line; to = line + 1;
    }
    if (key && value) {
        added = malloc(strlen(key) + strlen(value) + 2);
        sprintf(added, "%s=%s", key, value);
    }
    FILE *f = fopen(unix_path(file), "wb");
    if (!f) { ini_free(&t); free(added); return 0; }
    for (int i = 0; i < t.count; i++) {
        if (i >= from && i < to) {
            if (i == line && added) fprintf(f, "%s\r\n", added);
            continue;
        }
        fprintf(f, "%s\r\n", t.lines[i]);
        /* A new key goes at the end of its section. */
        if (added && line < 0 && head >= 0 && i == stop - 1) fprintf(f, "%s\r\n", added);
    }
    if (added && head < 0) fprintf(f, "[%s]\r\n%s\r\n", section, added);
    fclose(f);
    ini_free(&t);
    free(added);
    return 1;
}

/* SHELLEXECUTEINFO as the program declares it (frmImageShow.ImageOperations.vb), laid out as C lays it out:
 * 112 bytes with 64-bit pointers. Mono passes its strings as UTF-8. */
typedef struct {
    unsigned int cbSize, fMask;
    void *hwnd;
    const char *lpVerb, *lpFile, *lpParameters, *lpDirectory;
    int nShow;
    void *hInstApp, *lpIDList;
    const char *lpClass;
    void *hkeyClass;
    unsigned int dwHotKey;
    void *hIcon, *hProcess;
} ShellExecuteInfo;

/* As the shell does, fails (last error ERROR_INVALID_PARAMETER) on a structure of another size
 * and (ERROR_FILE_NOT_FOUND) on a file that is not there; otherwise reports and succeeds. */
int ShellExecuteEx(ShellExecuteInfo *info)
{
    if (!info || info->cbSize != sizeof *info) { errno = 87; return 0; }
    if (!info->lpFile || !*info->lpFile || access(unix_path(info->lpFile), F_OK) != 0) { errno = 2; return 0; }
    fprintf(stderr, "ShellExecuteEx: %s %s\n", info->lpVerb ? info->lpVerb : "open", info->lpFile);
    fflush(stderr);
    info->hInstApp = (void *)42; /* above 32: success */
    return 1;
}
