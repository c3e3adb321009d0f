/* Stand-in for the Windows kernel32/user32 entry points WeightDetection calls through P/Invoke
 * (Mono on Linux has no such DLLs). Built with gcc into libwinapi.so beside
 * WeightDetection.exe; its App.config maps "kernel32.dll" and "user32.dll" to libwinapi.so for Mono.
 * GetPrivateProfileString / WritePrivateProfileString read and write a plain INI file (Mono hands
 * the strings over as UTF-8, so the file is UTF-8; a BOM is skipped). FlashWindowEx has no window
 * manager counterpart here and does nothing. The profile calls are serialized, as in Windows, since
 * the program reads and writes axis.ini from several threads at once. */
#include <ctype.h>
#include <pthread.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

static pthread_mutex_t profile_lock = PTHREAD_MUTEX_INITIALIZER;

static char *read_file(const char *path, long *len)
{
    FILE *f = fopen(path, "rb");
    if (!f) { *len = 0; return NULL; }
    fseek(f, 0, SEEK_END);
    *len = ftell(f);
    fseek(f, 0, SEEK_SET);
    char *buf = malloc(*len + 1);
    *len = (long)fread(buf, 1, *len, f);
    buf[*len] = 0;
    fclose(f);
    if (*len >= 3 && (unsigned char)buf[0] == 0xEF && (unsigned char)buf[1] == 0xBB && (unsigned char)buf[2] == 0xBF) {
        memmove(buf, buf + 3, *len - 2);
        *len -= 3;
    }
    return buf;
}

/* copies s[0..n) trimmed into a new string */
static char *trimmed(const char *s, size_t n)
{
    while (n && isspace((unsigned char)*s)) { s++; n--; }
    while (n && isspace((unsigned char)s[n - 1])) n--;
    char *r = malloc(n + 1);
    memcpy(r, s, n);
    r[n] = 0;
    return r;
}

/* Finds key in section. Sets line_start and line_end to the key's line, or of the insertion point
 * (end of the section, *found = 0) when the key is missing; *section_found tells if the section exists. */
static void locate(const char *buf, long len, const char *section, const char *key,
                   long *line_start, long *line_end, int *found, int *section_found, char **value)
{
    int in_section = 0;
    long pos = 0, insert = len;
    *found = 0; *section_found = 0;
    if (value) *value = NULL;
    while (pos < len) {
        long end = pos;
        while (end < len && buf[end] != '\n') end++;
        long next = end < len ? end + 1 : end;
        char *line = trimmed(buf + pos, end - pos);
        if (line[0] == '[') {
            char *close = strchr(line, ']');
            if (in_section) { free(line); break; }
            if (close) {
                char *name = trimmed(line + 1, close - line - 1);
                in_section = strcasecmp(name, section) == 0;
                if (in_section) { *section_found = 1; insert = next; }
                free(name);
            }
        } else if (in_section && line[0] && line[0] != ';' && line[0] != '#') {
            char *eq = strchr(line, '=');
            insert = next;
            if (eq && key) {
                char *k = trimmed(line, eq - line);
                if (strcasecmp(k, key) == 0) {
                    *found = 1;
                    *line_start = pos; *line_end = next;
                    if (value) {
                        char *v = trimmed(eq + 1, strlen(eq + 1));
                        size_t vl = strlen(v);
                        if (vl >= 2 && (v[0] == '"' || v[0] == '\'') && v[vl - 1] == v[0]) {
                            memmove(v, v + 1, vl - 2);
                            v[vl - 2] = 0;
                        }
                        *value = v;
                    }
                    free(k); free(line);
                    return;
                }
                free(k);
            }
        }
        free(line);
        pos = next;
    }
    *line_start = *line_end = insert;
}

int GetPrivateProfileString(const char *section, const char *key, const char *def,
                            char *ret, int size, const char *path)
{
    long len, s, e;
    int found, section_found;
    char *value = NULL;
    const char *src = def ? def : "";
    if (!ret || size <= 0) return 0;
    pthread_mutex_lock(&profile_lock);
    char *buf = read_file(path, &len);
    pthread_mutex_unlock(&profile_lock);
    if (buf && section && key) {
        locate(buf, len, section, key, &s, &e, &found, &section_found, &value);
        if (found) src = value;
    }
    size_t n = strlen(src);
    if (n > (size_t)size - 1) n = size - 1;
    memcpy(ret, src, n);
    ret[n] = 0;
    free(value);
    free(buf);
    return (int)n;
}

int WritePrivateProfileString(const char *section, const char *key, const char *val, const char *path)
{
    long len, s, e;
    int found, section_found;
    if (!section) return 0;
    if (!key) return 1; /* deleting a whole section is not needed here */
    pthread_mutex_lock(&profile_lock);
    char *buf = read_file(path, &len);
    if (!buf) { buf = calloc(1, 1); len = 0; }
    locate(buf, len, section, key, &s, &e, &found, &section_found, NULL);
    FILE *f = fopen(path, "wb");
    if (!f) { pthread_mutex_unlock(&profile_lock); free(buf); return 0; }
    fwrite(buf, 1, s, f);
    if (s > 0 && buf[s - 1] != '\n' && (val || !found)) fputs("\n", f);
    if (!section_found && val) fprintf(f, "[%s]\n", section);
    if (val) fprintf(f, "%s=%s\n", key, val);
    fwrite(buf + e, 1, len - e, f);
    fclose(f);
    pthread_mutex_unlock(&profile_lock);
    free(buf);
    return 1;
}

int FlashWindowEx(void *pfwi)
{
    (void)pfwi;
    return 0;
}
