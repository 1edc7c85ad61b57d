/* Stand-in for the one kernel32.dll function the program calls, GetPrivateProfileStringA, for Mono
   on Linux, where kernel32.dll does not exist. App.config maps kernel32.dll to this library.
   Windows' rules: section and key without regard to case, lpDefault when either is missing, at most
   nSize - 1 characters copied and closed with a null, the count copied returned; a backslash in
   the path is a folder separator. */
#include <ctype.h>
#include <stdio.h>
#include <string.h>
#include <strings.h>

static char *trim(char *s)
{
    char *end;
    while (isspace((unsigned char)*s)) s++;
    end = s + strlen(s);
    while (end > s && isspace((unsigned char)end[-1])) *--end = '\0';
    return s;
}

static int copy_out(const char *value, char *out, int size)
{
    int n;
    if (out == NULL || size <= 0) return 0;
    n = (int)strlen(value);
    if (n > size - 1) n = size - 1;
    memcpy(out, value, n);
    out[n] = '\0';
    return n;
}

int GetPrivateProfileStringA(const char *section, const char *key, const char *def,
                             char *out, int size, const char *file)
{
    char path[4096], line[4096];
    char *p, *eq;
    int in_section = 0;
    FILE *f;

    if (def == NULL) def = "";
    snprintf(path, sizeof path, "%s", file ? file : "");
    for (p = path; *p; p++) if (*p == '\\') *p = '/';
    f = fopen(path, "r");
    if (f == NULL) return copy_out(def, out, size);

    while (fgets(line, sizeof line, f)) {
        p = trim(line);
        if (*p == '[') {
            char *close = strchr(p, ']');
            if (close) *close = '\0';
            in_section = section && strcasecmp(trim(p + 1), section) == 0;
            continue;
        }
        if (!in_section || *p == ';' || (eq = strchr(p, '=')) == NULL) continue;
        *eq = '\0';
        if (key && strcasecmp(trim(p), key) == 0) {
            int n = copy_out(trim(eq + 1), out, size);
            fclose(f);
            return n;
        }
    }
    fclose(f);
    return copy_out(def, out, size);
}
