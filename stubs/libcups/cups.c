/* Stand-in for the Windows printer "Microsoft Print to PDF" (a device, not to be had here).
 * Mono's System.Drawing.Printing reaches printers only through libcups; built as libcups.so.2 and
 * put first on LD_LIBRARY_PATH, this offers just the calls Mono makes: one destination, the
 * default, named "Microsoft Print to PDF", an empty PPD, no options, a temp file, and
 * cupsPrintFile, which does the printer's work: it turns the PostScript file Mono hands it into a
 * PDF at the same path with ghostscript's ps2pdf. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>
#include <sys/wait.h>

#define PRINTER_NAME "Microsoft Print to PDF"

typedef struct { char *name; char *value; } cups_option_t;
typedef struct { char *name; char *instance; int is_default; int num_options; cups_option_t *options; } cups_dest_t;

const char *cupsGetDefault(void) { return PRINTER_NAME; }

int cupsGetDests(cups_dest_t **dests)
{
    *dests = calloc(1, sizeof(cups_dest_t));
    (*dests)->name = strdup(PRINTER_NAME);
    (*dests)->is_default = 1;
    return 1;
}

void cupsFreeDests(int num_dests, cups_dest_t *dests)
{
    for (int i = 0; i < num_dests; i++) free(dests[i].name);
    free(dests);
}

/* The printer has no PPD file of its own; ppdOpenFile hands back a zeroed record (A4, 300 dpi). */
const char *cupsGetPPD(const char *printer) { return strcmp(printer, PRINTER_NAME) == 0 ? "/dev/null" : NULL; }
void *ppdOpenFile(const char *filename) { return calloc(1, 4096); }
void *ppdFindOption(void *ppd, const char *keyword) { return NULL; }
void ppdClose(void *ppd) { free(ppd); }

int cupsParseOptions(const char *arg, int num_options, cups_option_t **options)
{
    *options = NULL;
    return 0;
}

void cupsFreeOptions(int num_options, cups_option_t *options) { }

int cupsTempFd(char *filename, int len)
{
    snprintf(filename, len, "%s/cupsXXXXXX", getenv("TMPDIR") ? getenv("TMPDIR") : "/tmp");
    return mkstemp(filename);
}

/* Prints the PostScript file: it becomes a PDF at the same path. Returns a job id, 0 on failure. */
int cupsPrintFile(const char *printer, const char *filename, const char *title, int num_options, cups_option_t *options)
{
    if (strcmp(printer, PRINTER_NAME) != 0) return 0;
    size_t len = strlen(filename) + 5;
    char *pdf = malloc(len);
    snprintf(pdf, len, "%s.pdf", filename);
    int status = -1;
    pid_t pid = fork();
    if (pid == 0) {
        execlp("ps2pdf", "ps2pdf", filename, pdf, (char *)NULL);
        _exit(127);
    }
    if (pid > 0) waitpid(pid, &status, 0);
    int ok = pid > 0 && WIFEXITED(status) && WEXITSTATUS(status) == 0 && rename(pdf, filename) == 0;
    if (!ok) unlink(pdf);
    free(pdf);
    return ok ? 1 : 0;
}
