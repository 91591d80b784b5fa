/*
 * Stand-in for coredll.dll, the Windows CE system library that Expense calls through
 * Declare statements (RegEdit.vb, EditModeHandler.vb). Only the functions that the code calls
 * are here. Registry values are kept in one text file, one "key<TAB>name<TAB>value" line each,
 * so that settings and the trial date last between runs. The file is $COREDLL_REGISTRY, or
 * ~/.coredll-registry when that is not set. There is no device keypad here, so GetFocus and
 * SendMessage do nothing.
 *
 * Build: gcc -shared -fPIC -o libcoredll.so coredll.c
 * Mono finds it for "coredll.dll" on LD_LIBRARY_PATH or beside the .exe.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#define MAX_KEYS 64
#define MAX_LINE 4096
#define ERROR_FILE_NOT_FOUND 2
#define ERROR_INVALID_HANDLE 6
#define ERROR_MORE_DATA 234
#define REG_SZ 1

/* Open keys: a handle is its slot number plus one; the slot holds "root\subkey". */
static char *keys[MAX_KEYS];
static int opened[MAX_KEYS];

static const char *registry_path(void)
{
    static char path[1024];
    const char *env = getenv("COREDLL_REGISTRY");
    if (env && *env)
        return env;
    snprintf(path, sizeof path, "%s/.coredll-registry", getenv("HOME") ? getenv("HOME") : ".");
    return path;
}

static const char *key_name(int hKey)
{
    if (hKey < 1 || hKey > MAX_KEYS || !keys[hKey - 1])
        return NULL;
    return keys[hKey - 1];
}

/* Tabs, line breaks and backslashes in names and values are written escaped. */
static void write_escaped(FILE *f, const char *s)
{
    for (; *s; s++) {
        if (*s == '\\') fputs("\\\\", f);
        else if (*s == '\t') fputs("\\t", f);
        else if (*s == '\n') fputs("\\n", f);
        else fputc(*s, f);
    }
}

static void unescape(char *s)
{
    char *out = s;
    for (; *s; s++) {
        if (*s == '\\' && s[1]) {
            s++;
            *out++ = *s == 't' ? '\t' : *s == 'n' ? '\n' : *s;
        } else {
            *out++ = *s;
        }
    }
    *out = '\0';
}

/* Splits a stored line into its three fields; 0 when the line is not one. */
static int split_line(char *line, char **key, char **name, char **value)
{
    line[strcspn(line, "\n")] = '\0';
    *key = line;
    if (!(*name = strchr(*key, '\t')))
        return 0;
    *(*name)++ = '\0';
    if (!(*value = strchr(*name, '\t')))
        return 0;
    *(*value)++ = '\0';
    unescape(*key);
    unescape(*name);
    unescape(*value);
    return 1;
}

int RegOpenKeyEx(int hKey, const char *lpSubKey, int ulOptions, int samDesired, int *phkResult)
{
    char name[1024];
    int i, free_slot = -1;
    snprintf(name, sizeof name, "%08X\\%s", (unsigned)hKey, lpSubKey ? lpSubKey : "");
    for (i = 0; i < MAX_KEYS; i++) {
        if (keys[i] && strcmp(keys[i], name) == 0) {
            opened[i]++;
            *phkResult = i + 1;
            return 0;
        }
        if (!keys[i] && free_slot < 0)
            free_slot = i;
    }
    if (free_slot < 0)
        return ERROR_INVALID_HANDLE;
    keys[free_slot] = strdup(name);
    opened[free_slot] = 1;
    *phkResult = free_slot + 1;
    return 0;
}

int RegCloseKey(int hKey)
{
    if (!key_name(hKey))
        return ERROR_INVALID_HANDLE;
    if (--opened[hKey - 1] == 0) {
        free(keys[hKey - 1]);
        keys[hKey - 1] = NULL;
    }
    return 0;
}

/* The size is in bytes, as the device counts them for its two-byte characters. */
int RegQueryValueEx(int hKey, const char *lpValueName, const char *lpReserved, int *lpType,
                    char *lpData, int *lpcbData)
{
    char line[MAX_LINE], *key, *name, *value;
    const char *wanted = key_name(hKey);
    int result = ERROR_FILE_NOT_FOUND;
    FILE *f;
    if (!wanted)
        return ERROR_INVALID_HANDLE;
    if (!(f = fopen(registry_path(), "r")))
        return ERROR_FILE_NOT_FOUND;
    while (fgets(line, sizeof line, f)) {
        if (!split_line(line, &key, &name, &value) || strcmp(key, wanted) || strcmp(name, lpValueName))
            continue;
        *lpType = REG_SZ;
        if (((int)strlen(value) + 1) * 2 > *lpcbData) {
            result = ERROR_MORE_DATA;
        } else {
            strcpy(lpData, value);
            result = 0;
        }
        *lpcbData = ((int)strlen(value) + 1) * 2;
        break;
    }
    fclose(f);
    return result;
}

/* Rewrites the file with the value set, keeping every other line. */
int RegSetValueEx(int hKey, const char *lpValueName, int lpReserved, int dwType,
                  const char *lpData, int cbData)
{
    char line[MAX_LINE], copy[MAX_LINE], tmp[1100], *key, *name, *value;
    const char *path = registry_path(), *wanted = key_name(hKey);
    FILE *in, *out;
    if (!wanted)
        return ERROR_INVALID_HANDLE;
    snprintf(tmp, sizeof tmp, "%s.new", path);
    if (!(out = fopen(tmp, "w")))
        return ERROR_FILE_NOT_FOUND;
    if ((in = fopen(path, "r"))) {
        while (fgets(line, sizeof line, in)) {
            strcpy(copy, line);
            if (split_line(copy, &key, &name, &value) && strcmp(key, wanted) == 0
                && strcmp(name, lpValueName) == 0)
                continue;
            fputs(line, out);
        }
        fclose(in);
    }
    write_escaped(out, wanted);
    fputc('\t', out);
    write_escaped(out, lpValueName);
    fputc('\t', out);
    write_escaped(out, lpData ? lpData : "");
    fputc('\n', out);
    if (fclose(out) != 0 || rename(tmp, path) != 0)
        return ERROR_FILE_NOT_FOUND;
    return 0;
}

int GetFocus(void)
{
    return 0;
}

int SendMessage(int hWnd, int wMsg, int wParam, int lParam)
{
    return 0;
}
