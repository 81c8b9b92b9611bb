/* Stand-in for Windows' shell32.dll, which can't be had here: its ShellExecute opens nothing.
   It writes one line, the operation and the file, to standard output, or appends it to the file
   that SHELL32_OUT names where that is set, and returns 42, above 32, which is success. */
#include <stdio.h>
#include <stdlib.h>

int ShellExecute(void *hwnd, const char *operation, const char *file,
                 const char *parameters, const char *directory, int show)
{
    const char *path = getenv("SHELL32_OUT");
    FILE *out = path ? fopen(path, "a") : stdout;
    if (out == NULL)
        return 2;
    fprintf(out, "%s %s\n", operation ? operation : "", file ? file : "");
    if (path)
        fclose(out);
    else
        fflush(out);
    return 42;
}
