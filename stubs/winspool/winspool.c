/* Stand-in for winspool.drv (Windows spooler API): the raw printing calls of RawPrinterHelper, on CUPS.
   A printer is a CUPS queue; the document is buffered and sent raw at EndDocPrinter.
   Build: cc -shared -fPIC -o libwinspool.Drv.so winspool.c -lcups */
#include <cups/cups.h>
#include <stdlib.h>
#include <string.h>

typedef struct { char *pDocName; char *pOutputFile; char *pDataType; } DOCINFOA;

typedef struct {
    char *name;
    char *title;
    int job;
    char *buf;
    size_t len, cap;
} Printer;

int OpenPrinterA(char *name, void **hPrinter, void *pDefault)
{
    cups_dest_t *dest;
    Printer *p;
    *hPrinter = NULL;
    if (name == NULL || (dest = cupsGetNamedDest(CUPS_HTTP_DEFAULT, name, NULL)) == NULL)
        return 0;
    cupsFreeDests(1, dest);
    p = calloc(1, sizeof(Printer));
    p->name = strdup(name);
    *hPrinter = p;
    return 1;
}

int ClosePrinter(void *h)
{
    Printer *p = h;
    if (p == NULL)
        return 0;
    if (p->job > 0)
        cupsCancelJob2(CUPS_HTTP_DEFAULT, p->name, p->job, 0);
    free(p->name);
    free(p->title);
    free(p->buf);
    free(p);
    return 1;
}

int StartDocPrinterA(void *h, int level, DOCINFOA *di)
{
    Printer *p = h;
    if (p == NULL || p->job > 0)
        return 0;
    free(p->title);
    p->title = strdup(di && di->pDocName ? di->pDocName : "Document");
    p->len = 0;
    p->job = cupsCreateJob(CUPS_HTTP_DEFAULT, p->name, p->title, 0, NULL);
    return p->job;
}

int StartPagePrinter(void *h) { return h != NULL; }
int EndPagePrinter(void *h) { return h != NULL; }

int WritePrinter(void *h, void *buf, int count, int *written)
{
    Printer *p = h;
    *written = 0;
    if (p == NULL || p->job <= 0 || count < 0)
        return 0;
    if (p->len + count > p->cap) {
        p->cap = (p->len + count) * 2;
        p->buf = realloc(p->buf, p->cap);
    }
    memcpy(p->buf + p->len, buf, count);
    p->len += count;
    *written = count;
    return 1;
}

int EndDocPrinter(void *h)
{
    Printer *p = h;
    int ok;
    if (p == NULL || p->job <= 0)
        return 0;
    ok = cupsStartDocument(CUPS_HTTP_DEFAULT, p->name, p->job, p->title, CUPS_FORMAT_RAW, 1) == HTTP_STATUS_CONTINUE
        && (p->len == 0 || cupsWriteRequestData(CUPS_HTTP_DEFAULT, p->buf, p->len) == HTTP_STATUS_CONTINUE)
        && cupsFinishDocument(CUPS_HTTP_DEFAULT, p->name) == IPP_STATUS_OK;
    if (ok)
        p->job = 0;
    p->len = 0;
    return ok;
}
