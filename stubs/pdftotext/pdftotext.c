/*
 * Stand-in for the Windows DLLs pdftotext32.dll / pdftotext64.dll declared in
 * 001_IW2019MAIN/src/pdfClass.vb, the calls the program makes (xpdfOpen, xpdfGetPageCount,
 * xpdfGetPageText, xpdfClose). Built by build.sh as libpdftotext.so over poppler-glib;
 * IW2019MAIN.exe.config maps both DLL names to it with <dllmap>.
 *
 * Contract taken from the callers: one document is open at a time (no handle); 0 means success;
 * text goes into the caller's byte buffer as a .NET BinaryReader string (7-bit encoded length, then
 * Windows-1252 bytes) with lines separated by CR. fixedPitch is the character width in tenths of a
 * point, or -1 for automatic. Characters are placed by their glyph positions, so columns of a
 * fixed-width report line up by character position.
 */
#include <poppler.h>
#include <stdlib.h>
#include <string.h>
#include <math.h>

typedef struct { gunichar c; double x1, x2, yc, h; int sp; } Glyph;

static PopplerDocument *g_doc;

static int cmp_dbl(const void *a, const void *b)
{
    double d = *(const double *)a - *(const double *)b;
    return d < 0 ? -1 : d > 0;
}
static int cmp_y(const void *a, const void *b)
{
    double d = ((const Glyph *)a)->yc - ((const Glyph *)b)->yc;
    return d < 0 ? -1 : d > 0;
}
static int cmp_x(const void *a, const void *b)
{
    double d = ((const Glyph *)a)->x1 - ((const Glyph *)b)->x1;
    return d < 0 ? -1 : d > 0;
}

/* Median of v[0..n-1] (sorts v); 0 when n is 0. */
static double median(double *v, int n)
{
    if (n <= 0) return 0;
    qsort(v, n, sizeof(double), cmp_dbl);
    return v[n / 2];
}

/* Writes UTF-8 s into buf as a BinaryReader string in Windows-1252: 0, 2 if buf is too small, 3 if the text can't be converted. */
static int put_string(const char *s, unsigned char *buf, int bufSize)
{
    gsize n = 0, v;
    int p = 0;
    char *cp = g_convert_with_fallback(s, -1, "WINDOWS-1252//TRANSLIT", "UTF-8", "?", NULL, &n, NULL);
    if (!cp) return 3;
    if (n + 5 > (gsize)bufSize) { g_free(cp); return 2; }
    v = n;
    do { buf[p] = v & 0x7F; v >>= 7; if (v) buf[p] |= 0x80; p++; } while (v);
    memcpy(buf + p, cp, n);
    g_free(cp);
    return 0;
}

int xpdfClose(void)
{
    g_clear_object(&g_doc);
    return 0;
}

/* Opens a PDF: 0, 1 if it cannot be opened, 4 if it is encrypted. */
int xpdfOpen(const char *pdf)
{
    GError *err = NULL;
    char *path, *uri;
    int rc = 0;
    xpdfClose();
    path = g_canonicalize_filename(pdf, NULL);
    g_strdelimit(path, "\\", '/');               /* Windows-style paths from models */
    uri = g_filename_to_uri(path, NULL, NULL);
    if (uri) g_doc = poppler_document_new_from_file(uri, NULL, &err);
    if (!g_doc) rc = g_error_matches(err, POPPLER_ERROR, POPPLER_ERROR_ENCRYPTED) ? 4 : 1;
    g_clear_error(&err);
    g_free(uri);
    g_free(path);
    return rc;
}

/* Page count of the open document, -1 if none is open. */
int xpdfGetPageCount(void)
{
    return g_doc ? poppler_document_get_n_pages(g_doc) : -1;
}

/*
 * Text of page pageno (1-based) laid out by position: glyphs are grouped into rows by their
 * vertical centre, each word starts at column (x - left edge) / pitch (at least one space after
 * the word before), and vertical gaps of whole line spacings become blank lines.
 */
int xpdfGetPageText(int pageno, int fixedPitch, unsigned char *buf, int bufSize)
{
    PopplerPage *page;
    PopplerRectangle *rects = NULL;
    guint nr = 0, i;
    int ng = 0, r, j, rc, nrows = 0, sp;
    char *text, *t, *s;
    Glyph *g;
    double *w, pitch, xmin = 1e9, spacing, prevy = 0;
    GString *out;

    if (!g_doc) return 1;
    if (pageno < 1 || pageno > poppler_document_get_n_pages(g_doc)) return 2;
    page = poppler_document_get_page(g_doc, pageno - 1);
    text = poppler_page_get_text(page);
    poppler_page_get_text_layout(page, &rects, &nr);
    g = g_new0(Glyph, nr + 1);
    w = g_new0(double, nr + 1);
    for (t = text, i = 0, sp = 1; t && *t && i < nr; t = g_utf8_next_char(t), i++) {
        gunichar c = g_utf8_get_char(t);
        if (g_unichar_isspace(c)) { sp = 1; continue; }
        if (c == 0x2212) c = '-';                 /* minus sign, as in amounts */
        g[ng] = (Glyph){ c, rects[i].x1, rects[i].x2, (rects[i].y1 + rects[i].y2) / 2, rects[i].y2 - rects[i].y1, sp };
        sp = 0;
        w[ng] = rects[i].x2 - rects[i].x1;
        if (rects[i].x1 < xmin) xmin = rects[i].x1;
        ng++;
    }
    pitch = fixedPitch > 0 ? fixedPitch / 10.0 : median(w, ng);
    if (pitch <= 0) pitch = 1;

    /* rows: runs of glyphs whose centres lie within half a glyph height of the row's first */
    qsort(g, ng, sizeof(Glyph), cmp_y);
    int *start = g_new0(int, ng + 1);
    for (r = 0; r < ng; r = j) {
        for (j = r + 1; j < ng && g[j].yc - g[r].yc < g[r].h / 2; j++) ;
        start[nrows] = r;
        if (nrows > 0) w[nrows - 1] = g[r].yc - prevy;   /* gaps between rows */
        prevy = g[r].yc;
        nrows++;
    }
    start[nrows] = ng;
    spacing = median(w, nrows - 1);

    out = g_string_new(NULL);
    for (r = 0; r < nrows; r++) {
        int a = start[r], b = start[r + 1], col = 0;
        if (r > 0) {
            long blanks = spacing > 0 ? lround((g[a].yc - g[start[r - 1]].yc) / spacing) - 1 : 0;
            g_string_append_c(out, '\r');
            for (; blanks > 0; blanks--) g_string_append_c(out, '\r');
        }
        qsort(g + a, b - a, sizeof(Glyph), cmp_x);
        for (j = a; j < b; j++) {
            /* poppler's word break or a gap of half a glyph starts a new word */
            if (j == a || g[j].sp || g[j].x1 - g[j - 1].x2 >= (g[j - 1].x2 - g[j - 1].x1) / 2) {
                long target = lround((g[j].x1 - xmin) / pitch);
                if (target <= col && j > a) target = col + 1;
                for (; col < target; col++) g_string_append_c(out, ' ');
            }
            g_string_append_unichar(out, g[j].c);
            col++;
        }
    }
    s = g_string_free(out, FALSE);
    rc = put_string(s, buf, bufSize);

    g_free(s);
    g_free(start);
    g_free(w);
    g_free(g);
    g_free(rects);
    g_free(text);
    g_object_unref(page);
    return rc;
}
