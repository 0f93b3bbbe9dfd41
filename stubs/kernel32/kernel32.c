/* Stand-in for the two Windows kernel32 calls that clsSetupRead declares, so that it runs on
   Linux under Mono: GetPrivateProfileString reads a Windows INI file, GetModuleFileNameA gives
   the path of the running executable. Built into libkernel32.so by stubs/stubs.targets. */
#include <ctype.h>
#include <stdio.h>
#include <string.h>
#include <strings.h>
#include <unistd.h>

static char *trim(char *s)
{
    char *end;
    while (isspace((unsigned char)*s)) s++;
    end = s + strlen(s);
    while (end > s && isspace((unsigned char)end[-1])) *--end = '\0';
    return s;
}

/* Copies at most size - 1 characters and a NUL; returns the number copied. */
static int copy_out(char *dest, const char *src, int size)
{
    int n = (int)strlen(src);
    if (size <= 0) return 0;
    if (n > size - 1) n = size - 1;
    memcpy(dest, src, n);
    dest[n] = '\0';
    return n;
}

int GetPrivateProfileString(const char *section, const char *key, const char *def,
                            char *returned, int size, const char *fileName)
{
    char path[4096], line[4096], *p, *eq;
    int inSection = 0;
    FILE *f;

    copy_out(path, fileName ? fileName : "", sizeof path);
    for (p = path; *p; p++)
        if (*p == '\\') *p = '/';
    f = fopen(path, "r");
    if (f) {
        while (fgets(line, sizeof line, f)) {
            p = trim(line);
            if (*p == '[') {
                char *close = strchr(p, ']');
                if (close) *close = '\0';
                inSection = strcasecmp(trim(p + 1), section) == 0;
            } else if (inSection && (eq = strchr(p, '=')) != NULL) {
                *eq = '\0';
                if (strcasecmp(trim(p), key) == 0) {
                    fclose(f);
                    return copy_out(returned, trim(eq + 1), size);
                }
            }
        }
        fclose(f);
    }
    return copy_out(returned, def ? def : "", size);
}

int GetModuleFileNameA(int module, char *fileName, int size)
{
    char path[4096];
    ssize_t n = readlink("/proc/self/exe", path, sizeof path - 1);
    (void)module;
    if (n <= 0) return 0;
    path[n] = '\0';
    return copy_out(fileName, path, size);
}
