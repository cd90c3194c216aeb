/* Stand-in for kernel32.dll (libkernel32.so for Declare ... Lib "kernel32"): GetPrivateProfileStringA and Sleep. */
#include <stdio.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>
#include <time.h>

static char *trim(char *s)
{
    char *e;
    while (isspace((unsigned char)*s)) s++;
    e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1])) *--e = 0;
    return s;
}

/* INI file read: section and key without case, blanks around "=" and the value dropped. */
int GetPrivateProfileStringA(const char *sec, const char *key, const char *def, char *buf, int size, const char *file)
{
    char path[4096], line[4096], *s, *eq, *p;
    const char *val = def ? def : "";
    int in = 0, n;
    FILE *f;
    snprintf(path, sizeof path, "%s", file);
    for (p = path; *p; p++) if (*p == '\\') *p = '/';
    if ((f = fopen(path, "r")) != NULL) {
        while (fgets(line, sizeof line, f)) {
            s = line;
            if (!strncmp(s, "\xEF\xBB\xBF", 3)) s += 3;
            s = trim(s);
            if (*s == '[') {
                if ((p = strchr(s, ']')) != NULL) *p = 0;
                in = !strcasecmp(trim(s + 1), sec);
            } else if (in && (eq = strchr(s, '=')) != NULL) {
                *eq = 0;
                if (!strcasecmp(trim(s), key)) { val = trim(eq + 1); break; }
            }
        }
        fclose(f);
    }
    n = strlen(val);
    if (n > size - 1) n = size - 1;
    memmove(buf, val, n);
    buf[n] = 0;
    return n;
}

void Sleep(int ms)
{
    struct timespec t = { ms / 1000, (ms % 1000) * 1000000L };
    nanosleep(&t, NULL);
}
