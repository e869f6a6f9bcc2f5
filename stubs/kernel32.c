/* Stand-in for the Windows kernel32 functions that Module1 declares: Sleep and the INI file
   functions of IniFile. Built into libkernel32.so and loaded with LD_PRELOAD under Mono.
   Sections and keys match without regard to case; strings come as UTF-8. */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <time.h>

void Sleep(int ms)
{
    struct timespec t = { ms / 1000, (ms % 1000) * 1000000L };
    nanosleep(&t, NULL);
}

/* The whole file, NUL-terminated, or NULL where it can't be read. */
static char *load(const char *file)
{
    FILE *f = fopen(file, "rb");
    if (!f)
        return NULL;
    fseek(f, 0, SEEK_END);
    long n = ftell(f);
    char *text = malloc(n + 1);
    rewind(f);
    text[fread(text, 1, n, f)] = 0;
    fclose(f);
    return text;
}

static const char *trim(const char *b, const char **e)
{
    while (b < *e && isspace((unsigned char)*b))
        b++;
    while (*e > b && isspace((unsigned char)(*e)[-1]))
        (*e)--;
    return b;
}

static int same(const char *b, const char *e, const char *name)
{
    return (size_t)(e - b) == strlen(name) && strncasecmp(b, name, e - b) == 0;
}

/* Finds key in [section]: *val..*vend is its value. *send is the end of the section's last
   line, NULL where there is no such section. Returns 1 where the key stands. */
static int find(const char *text, const char *section, const char *key,
                const char **val, const char **vend, const char **send)
{
    int in = 0;
    *send = NULL;
    for (const char *p = text; *p;) {
        const char *e = strchr(p, '\n'), *next = e ? e + 1 : p + strlen(p);
        e = e ? e : next;
        const char *b = trim(p, &e), *eq = memchr(b, '=', e - b);
        if (b < e && *b == '[')
            in = e[-1] == ']' && same(b + 1, e - 1, section);
        else if (in && eq) {
            const char *ke = eq;
            const char *kb = trim(b, &ke);
            if (same(kb, ke, key)) {
                *vend = e;
                *val = trim(eq + 1, vend);
                return 1;
            }
        }
        if (in && b < e)
            *send = next;
        p = next;
    }
    return 0;
}

int GetPrivateProfileStringA(const char *section, const char *key, const char *def,
                             char *buffer, int size, const char *file)
{
    char *text = load(file);
    const char *val, *vend, *send;
    if (!text || !find(text, section, key, &val, &vend, &send)) {
        val = def ? def : "";
        vend = val + strlen(val);
    }
    int n = vend - val < size - 1 ? vend - val : size - 1;
    memcpy(buffer, val, n);
    buffer[n] = 0;
    free(text);
    return n;
}

int GetPrivateProfileIntA(const char *section, const char *key, int def, const char *file)
{
    char value[64];
    if (GetPrivateProfileStringA(section, key, "", value, sizeof value, file) == 0)
        return def;
    return (int)strtol(value, NULL, 10);
}

int WritePrivateProfileStringA(const char *section, const char *key, const char *value,
                               const char *file)
{
    if (!section)
        return 1; /* the flush: nothing is cached */
    char *text = load(file);
    const char *val, *vend, *send, *rest = "";
    text = text ? text : calloc(1, 1);
    int found = find(text, section, key, &val, &vend, &send);
    const char *at = found ? val : send ? send : text + strlen(text);
    FILE *f = fopen(file, "wb");
    if (!f) {
        free(text);
        return 0;
    }
    fwrite(text, 1, at - text, f);
    if (found)
        fprintf(f, "%s", value), rest = vend;
    else {
        if (at > text && at[-1] != '\n')
            fputc('\n', f);
        if (!send)
            fprintf(f, "[%s]\n", section);
        fprintf(f, "%s=%s\n", key, value), rest = at;
    }
    fputs(rest, f);
    fclose(f);
    free(text);
    return 1;
}
