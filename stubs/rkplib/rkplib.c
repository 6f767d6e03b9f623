/*
 * rkplib.c - a stand-in for the device library rkplib.dll, with a simulated device.
 *
 * The real library talks to a drive over a serial link; it cannot be had. This replacement,
 * built as librkplib.so, gives the program the calls it makes. The drive
 * is simulated in memory from the text file named by the environment variable RKPLIB_DEVICE
 * ([device], [values], [waves], [stages], [pending], [history]); the file is re-read whenever it
 * changes on disk. What the library itself does - the variable table, expressions, number
 * formats, transfers, alarm lists, the trace file and its CSV export - is done for real.
 *
 * Build: gcc -shared -fPIC -O2 -Wall -o librkplib.so rkplib.c -lpthread -lm
 *
 * Every call comes from the program's UI thread, so transfers and datalogger sampling are
 * advanced lazily (on each call, against the clock) instead of on a thread of their own.
 * Strings are VB buffers: output buffers arrive filled with spaces and their capacity is their
 * length at entry.
 */
#define _GNU_SOURCE
#include <ctype.h>
#include <float.h>
#include <locale.h>
#include <math.h>
#include <stdarg.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/stat.h>
#include <time.h>
#include <unistd.h>

#if __BYTE_ORDER__ != __ORDER_LITTLE_ENDIAN__
#error "the trace file holds little-endian floats; this build assumes a little-endian host"
#endif

/* ---------------------------------------------------------------- small helpers */

typedef struct { char *s; size_t n, cap; } sbuf;

static void sb_add(sbuf *b, const char *s)
{
    size_t n = strlen(s);
    if (b->n + n + 1 > b->cap) {
        b->cap = (b->n + n + 1) * 2;
        b->s = realloc(b->s, b->cap);
    }
    memcpy(b->s + b->n, s, n + 1);
    b->n += n;
}
static const char *sb_str(const sbuf *b) { return b->s ? b->s : ""; }

static locale_t c_locale(void)
{
    static locale_t loc;
    if (!loc) loc = newlocale(LC_ALL_MASK, "C", (locale_t)0);
    return loc;
}

/* snprintf with '.' as decimal separator whatever the process locale is */
static void cfmt(char *dst, size_t n, const char *fmt, ...)
{
    va_list ap;
    locale_t old = uselocale(c_locale());
    va_start(ap, fmt);
    vsnprintf(dst, n, fmt, ap);
    va_end(ap);
    uselocale(old);
}

static char *trim(char *s)
{
    size_t n;
    while (*s == ' ' || *s == '\t') s++;
    n = strlen(s);
    while (n && strchr(" \t\r\n", s[n - 1])) s[--n] = 0;
    return s;
}

static void slashes(char *s) { for (; *s; s++) if (*s == '\\') *s = '/'; }

/* Writes s into a VB output buffer: at most strlen(buf) characters, then a NUL. */
static int out(char *buf, const char *s)
{
    size_t cap, n;
    if (!buf) return 0;
    cap = strlen(buf);
    n = strlen(s);
    if (n > cap) n = cap;
    memcpy(buf, s, n);
    buf[n] = 0;
    return 1;
}

/* "12|40": addresses in decimal, into an output buffer */
static int out_addrs(char *buf, const unsigned short *a, int n)
{
    sbuf b = {0};
    char num[16];
    int i;
    for (i = 0; i < n; i++) { snprintf(num, sizeof num, "%s%u", i ? "|" : "", a[i]); sb_add(&b, num); }
    out(buf, sb_str(&b));
    free(b.s);
    return 1;
}

/* A number at s: leading spaces, sign, digits with '.' or ',' as decimal separator and an
   optional exponent, or 0x hex. Returns 0 when there is none. */
static int numparse(const char *s, double *v, const char **end)
{
    char b[80];
    int n = 0, digits = 0, neg;
    const char *p = s;
    while (*p == ' ' || *p == '\t') p++;
    neg = *p == '-';
    if (*p == '+' || *p == '-') b[n++] = *p++;
    if (p[0] == '0' && (p[1] == 'x' || p[1] == 'X') && isxdigit((unsigned char)p[2])) {
        char *e;
        double h = (double)strtoull(p + 2, &e, 16);
        *v = neg ? -h : h;
        if (end) *end = e;
        return 1;
    }
    for (; isdigit((unsigned char)*p); p++, digits++) if (n < 70) b[n++] = *p;
    if ((*p == '.' || *p == ',') && (digits || isdigit((unsigned char)p[1]))) {
        b[n++] = '.';
        for (p++; isdigit((unsigned char)*p); p++, digits++) if (n < 70) b[n++] = *p;
    }
    if (!digits) return 0;
    if (*p == 'e' || *p == 'E') {
        const char *q = p + 1;
        if (*q == '+' || *q == '-') q++;
        if (isdigit((unsigned char)*q)) {
            b[n++] = 'e';
            for (p++; (*p == '+' || *p == '-' || isdigit((unsigned char)*p)) && n < 78; p++) b[n++] = *p;
        }
    }
    b[n] = 0;
    *v = strtod_l(b, NULL, c_locale());
    if (end) *end = p;
    return 1;
}

/* the whole text (spaces aside) is one number */
static int whole_number(const char *s, double *v)
{
    const char *e;
    if (!numparse(s, v, &e)) return 0;
    while (*e == ' ' || *e == '\t') e++;
    return *e == 0;
}

/* address, decimal or 0x..; -1 when there is none */
static int parse_addr(const char *s, const char **end)
{
    char *e;
    unsigned long v;
    while (*s == ' ' || *s == '\t') s++;
    if (s[0] == '0' && (s[1] == 'x' || s[1] == 'X')) {
        if (!isxdigit((unsigned char)s[2])) return -1;
        v = strtoul(s + 2, &e, 16);
    } else {
        if (!isdigit((unsigned char)*s)) return -1;
        v = strtoul(s, &e, 10);
    }
    if (v > 65535) return -1;
    if (end) *end = e;
    return (int)v;
}

/* "12|0x0F|" -> array of addresses; returns the count */
static int parse_list(const char *s, unsigned short *a, int max)
{
    int n = 0, v;
    const char *e;
    while (*s && n < max) {
        if (*s == '|' || *s == ' ') { s++; continue; }
        if ((v = parse_addr(s, &e)) < 0) { while (*s && *s != '|') s++; continue; }
        a[n++] = (unsigned short)v;
        s = e;
    }
    return n;
}

static double mono_ms(void)
{
    struct timespec ts;
    clock_gettime(CLOCK_MONOTONIC, &ts);
    return ts.tv_sec * 1e3 + ts.tv_nsec / 1e6;
}

static void fmt_time(time_t t, char *buf, size_t n)
{
    struct tm tm;
    localtime_r(&t, &tm);
    strftime(buf, n, "%Y-%m-%d %H:%M:%S", &tm);
}

/* ---------------------------------------------------------------- transmission log */

#define LOGMAX 256 /* lines waiting for ZALVOVIA_GetLogData; the oldest go first */
static char *logq[LOGMAX];
static int loghead, logcount;
static int is_open, c_baud, c_addr;
static char c_port[64];
static int tx_state, rx_state; /* 0 idle, 1 traffic, 2 error since the last GetCommStatus */

static void logv(const char *dir, const char *fmt, va_list ap)
{
    char line[300];
    struct timespec ts;
    struct tm tm;
    int n;
    locale_t old;
    clock_gettime(CLOCK_REALTIME, &ts);
    localtime_r(&ts.tv_sec, &tm);
    n = snprintf(line, sizeof line, "%02d:%02d:%02d.%03ld %s ", tm.tm_hour, tm.tm_min, tm.tm_sec,
                 ts.tv_nsec / 1000000, dir);
    old = uselocale(c_locale());
    vsnprintf(line + n, sizeof line - n, fmt, ap);
    uselocale(old);
    if (logcount == LOGMAX) {
        free(logq[loghead]);
        loghead = (loghead + 1) % LOGMAX;
        logcount--;
    }
    logq[(loghead + logcount++) % LOGMAX] = strdup(line);
}

static void note(const char *fmt, ...)
{
    va_list ap;
    va_start(ap, fmt);
    logv("--", fmt, ap);
    va_end(ap);
}

/* ---------------------------------------------------------------- the simulated device */

typedef struct { unsigned char type, ro; char *val, *line; } dvar; /* line: its text in the file */
typedef struct { unsigned short type; unsigned maxlen; char *val; } tvar;
typedef struct { unsigned short addr; double min, max, period; } wave_t;
typedef struct { unsigned short faddr; int stage, dur; char sets[256]; } stage_t;
typedef struct { char f[6][48]; } alarm_t; /* ID;State;Type;Occurred;Acknowledged;Cleared */

static dvar *dev[65536];
static tvar *tbl[65536];
static struct {
    int loaded, baud, addr, period;
    char ports[256], port[64], ident[256], path[1024];
    struct timespec mtime;
    off_t size;
} D;
static wave_t waves[64];
static int nwaves;
static double wave_t0;
static stage_t stages[64];
static int nstages;
static alarm_t pend[256], hist[256];
static int npend, nhist;
static sbuf sec_text[4]; /* last text of [waves] [stages] [pending] [history] */
static time_t clock_offset;
static int dirty, save_read = 1;
static char tempdir[512];

static dvar *dev_new(int a, int type, const char *val)
{
    if (!dev[a]) {
        dev[a] = calloc(1, sizeof(dvar));
        dev[a]->type = type;
        dev[a]->val = strdup(val);
    }
    return dev[a];
}

static void value_line(char *l)
{
    char *orig = strdup(l), *p = l, *a = strsep(&p, ";"), *t = strsep(&p, ";"), *v = strsep(&p, ";");
    int addr = a ? parse_addr(a, NULL) : -1, type = t ? atoi(t) : 0;
    dvar *d;
    if (addr < 0 || type < 1 || type > 13 || !v) { free(orig); return; }
    d = dev_new(addr, type, v);
    if (d->line && !strcmp(d->line, orig)) { free(orig); return; } /* unchanged: keep the value */
    free(d->line);
    free(d->val);
    d->line = orig;
    d->val = strdup(v);
    d->type = type;
    d->ro = p && strchr(p, 'r');
}

static void device_key(char *l)
{
    char *eq = strchr(l, '='), *k, *v, *c;
    if (!eq) return;
    *eq = 0;
    k = trim(l);
    v = eq + 1;
    for (c = v; *c; c++) /* a trailing "   # comment" */
        if (*c == '#' && (c == v || c[-1] == ' ' || c[-1] == '\t')) { *c = 0; break; }
    v = trim(v);
    if (!strcasecmp(k, "ports")) snprintf(D.ports, sizeof D.ports, "%s", v);
    else if (!strcasecmp(k, "port")) snprintf(D.port, sizeof D.port, "%s", v);
    else if (!strcasecmp(k, "baud")) D.baud = atoi(v);
    else if (!strcasecmp(k, "address")) D.addr = parse_addr(v, NULL);
    else if (!strcasecmp(k, "identity")) snprintf(D.ident, sizeof D.ident, "%s", v);
    else if (!strcasecmp(k, "period")) D.period = atoi(v) > 0 ? atoi(v) : 200;
}

/* a section whose text changed: 0 waves, 1 stages, 2 pending, 3 history */
static void apply_section(int which, char *text)
{
    char *l, *p, *f[6];
    int i, a;
    if (which == 0) nwaves = 0, wave_t0 = mono_ms();
    if (which == 1) nstages = 0;
    if (which == 2) npend = 0;
    if (which == 3) nhist = 0;
    while ((l = strsep(&text, "\n"))) {
        if (!*l) continue;
        p = l;
        for (i = 0; i < 6; i++) f[i] = p ? strsep(&p, ";") : NULL;
        if (which >= 2) {
            alarm_t *r = which == 2 ? &pend[npend] : &hist[nhist];
            if ((which == 2 ? npend : nhist) >= 256) continue;
            for (i = 0; i < 6; i++) snprintf(r->f[i], sizeof r->f[i], "%s", f[i] ? trim(f[i]) : "");
            if (which == 2) npend++; else nhist++;
            continue;
        }
        if ((a = parse_addr(l, NULL)) < 0 || !f[2] || (which == 0 && !f[3])) continue;
        if (which == 0 && nwaves < 64) {
            wave_t *w = &waves[nwaves++];
            w->addr = a;
            w->min = w->max = 0;
            numparse(f[1], &w->min, NULL);
            numparse(f[2], &w->max, NULL);
            w->period = atof(f[3]) > 0 ? atof(f[3]) : 1000;
            dev_new(a, 8, "0");
        } else if (which == 1 && nstages < 64) {
            stage_t *s = &stages[nstages++];
            s->faddr = a;
            s->stage = atoi(f[1]);
            s->dur = atoi(f[2]);
            snprintf(s->sets, sizeof s->sets, "%s", f[3] ? trim(f[3]) : "");
            dev_new(a, 13, "0");
        }
    }
}

/* Reads the device file when it is new or changed on disk; only what changed takes effect. */
static void sync_device(void)
{
    const char *fn = getenv("RKPLIB_DEVICE");
    struct stat st;
    sbuf txt = {0}, sec[4] = {{0}};
    char chunk[4096], *rest, *l;
    size_t n;
    int cur = -1, i;
    FILE *f;
    if (!fn || stat(fn, &st)) return;
    if (D.loaded && strcmp(fn, D.path)) { /* another file: another device, as that file gives it */
        for (i = 0; i < 65536; i++)
            if (dev[i]) { free(dev[i]->val); free(dev[i]->line); free(dev[i]); dev[i] = NULL; }
        for (i = 0; i < 4; i++) { free(sec_text[i].s); sec_text[i] = (sbuf){0}; }
        nwaves = nstages = npend = nhist = 0;
        clock_offset = 0;
        D.loaded = 0;
    }
    if (D.loaded && st.st_mtim.tv_sec == D.mtime.tv_sec && st.st_mtim.tv_nsec == D.mtime.tv_nsec &&
        st.st_size == D.size)
        return;
    if (!(f = fopen(fn, "rb"))) return;
    while ((n = fread(chunk, 1, sizeof chunk - 1, f)) > 0) { chunk[n] = 0; sb_add(&txt, chunk); }
    fclose(f);
    D.mtime = st.st_mtim;
    D.size = st.st_size;
    snprintf(D.path, sizeof D.path, "%s", fn);
    D.ports[0] = D.port[0] = D.ident[0] = 0;
    D.baud = D.addr = 0;
    D.period = 200;
    rest = txt.s;
    while (rest && (l = strsep(&rest, "\n"))) {
        l = trim(l);
        if (!*l || *l == '#') continue;
        if (*l == '[') {
            static const char *names[] = {"[device]", "[values]", "[waves]", "[stages]", "[pending]", "[history]"};
            for (cur = -1, i = 0; i < 6; i++) if (!strncasecmp(l, names[i], strlen(names[i]))) cur = i;
            continue;
        }
        if (cur == 0) device_key(l);
        else if (cur == 1) value_line(l);
        else if (cur >= 2) { sb_add(&sec[cur - 2], l); sb_add(&sec[cur - 2], "\n"); }
    }
    for (i = 0; i < 4; i++) {
        if (strcmp(sb_str(&sec[i]), sb_str(&sec_text[i]))) {
            char *copy = strdup(sb_str(&sec[i]));
            apply_section(i, copy);
            free(copy);
            free(sec_text[i].s);
            sec_text[i] = sec[i];
        } else free(sec[i].s);
    }
    free(txt.s);
    if (!D.loaded) note("Device file %s read", fn); else note("Device file changed, re-read");
    D.loaded = 1;
}

static int answers(void)
{
    return is_open && D.loaded && !strcasecmp(c_port, D.port) && c_baud == D.baud && c_addr == D.addr;
}

static void answer(int err, const char *fmt, ...)
{
    va_list ap;
    va_start(ap, fmt);
    logv("RX", fmt, ap);
    va_end(ap);
    if (rx_state < (err ? 2 : 1)) rx_state = err ? 2 : 1;
}

/* Sends a request (a TX log line); 0 when the port is closed or nothing answers (a timeout). */
static int request(const char *fmt, ...)
{
    va_list ap;
    if (!is_open) return 0;
    va_start(ap, fmt);
    logv("TX", fmt, ap);
    va_end(ap);
    if (tx_state < 1) tx_state = 1;
    if (answers()) return 1;
    answer(1, "Timeout, no answer");
    return 0;
}

/* the device's value text at monotonic time t (waves follow their triangle) */
static const char *dev_text(int a, double t)
{
    static char buf[64];
    int i;
    if (!dev[a]) return NULL;
    for (i = 0; i < nwaves; i++) {
        if (waves[i].addr != a) continue;
        double ph = fmod((t - wave_t0) / waves[i].period, 1.0), k = ph < 0.5 ? 2 * ph : 2 - 2 * ph;
        double v = waves[i].min + (waves[i].max - waves[i].min) * k;
        if (dev[a]->type == 8 || dev[a]->type == 9) cfmt(buf, sizeof buf, "%.2f", v);
        else cfmt(buf, sizeof buf, "%lld", llround(v));
        return buf;
    }
    return dev[a]->val;
}

/* a value as the device stores it for that type, or NULL when the device refuses it */
static char *normalise(int type, const char *v)
{
    static const double lo[] = {0, 0, -128, 0, -32768, 0, -2147483648.0, 0, 0, 0, 0, 0, 0, 0};
    static const double hi[] = {0, 1, 127, 255, 32767, 65535, 2147483647.0, 4294967295.0, 0, 0, 65535, 0, 0, 65535};
    char buf[32];
    double x, r;
    if (type < 1 || type > 13 || type == 11 || type == 12) return strdup(v);
    if (!whole_number(v, &x)) return NULL;
    if (type == 8 || type == 9) {
        char *s = strdup(v), *t = trim(s), *res;
        if (type == 8 && fabs(x) > FLT_MAX) { free(s); return NULL; }
        res = strdup(t);
        free(s);
        return res;
    }
    r = round(x);
    if (r < lo[type] || r > hi[type]) return NULL;
    snprintf(buf, sizeof buf, "%lld", llround(r));
    return strdup(buf);
}

static void tbl_set(int a, int type, const char *v)
{
    tvar *t = tbl[a];
    char *nv = strdup(v);
    if (!t) t = tbl[a] = calloc(1, sizeof(tvar));
    if (t->maxlen && type == 11 && strlen(nv) > t->maxlen) nv[t->maxlen] = 0;
    free(t->val);
    t->val = nv;
    t->type = type;
}

/* one read request; the value text (and *type) or NULL */
static const char *dev_read(int a, int *type)
{
    const char *v;
    if (!request("Read 0x%04X", a)) return NULL;
    if (!(v = dev_text(a, mono_ms()))) { answer(1, "0x%04X unknown address", a); return NULL; }
    answer(0, "0x%04X = %s", a, v);
    *type = dev[a]->type;
    return v;
}

/* ---------------------------------------------------------------- transfers */

enum { XF_NONE, XF_READ, XF_WRITE, XF_FILE, XF_DELAY, XF_STAGE };
#define ERASE_MS 300.0
#define CHUNK 256
static struct {
    int kind, status, pct;      /* status: 0 idle, 4 running, 1 complete, 2 error, 3 aborted */
    double t0, dur;
    int n, done, nerr;
    unsigned short *addr, *err; /* items of ReadValues / WriteValues, failed addresses */
    char **val;
    unsigned char *data;        /* file being sent */
    long size, sent;
    unsigned sum;
    unsigned short faddr;       /* running function stage */
    int stage;
    char sets[256];
} X;

static void xf_begin(int kind, double dur)
{
    int i;
    for (i = 0; X.val && i < X.n; i++) free(X.val[i]);
    free(X.val); free(X.addr); free(X.err); free(X.data);
    memset(&X, 0, sizeof X);
    X.kind = kind;
    X.status = 4;
    X.dur = dur;
    X.t0 = mono_ms();
}

static void xf_end(int status)
{
    X.status = status;
    if (status == 1) X.pct = 100;
}

static void stage_results(const char *sets)
{
    char tmp[256], *s = tmp, *t, *eq;
    int a;
    double x;
    snprintf(tmp, sizeof tmp, "%s", sets);
    while ((t = strsep(&s, ","))) {
        if (!(eq = strchr(t, '=')) || (*eq = 0, a = parse_addr(t, NULL)) < 0) continue;
        const char *v = trim(eq + 1);
        dvar *d = dev[a] ? dev[a] : dev_new(a, whole_number(v, &x) ? 8 : 11, v);
        char *nv = normalise(d->type, v);
        free(d->val);
        d->val = nv ? nv : strdup(v);
    }
}

/* A write request: 1 when the device took it (stored normalised by the address's type). */
static int dev_write(int a, const char *v, int allow_stage)
{
    dvar *d = dev[a];
    char *nv;
    int i, st = -1, func;
    if (!request("Write 0x%04X = %s", a, v)) return 0;
    nv = d && !d->ro ? normalise(d->type, v) : NULL;
    for (func = d && d->type == 13, i = 0; i < nstages; i++) if (stages[i].faddr == a) func = 1;
    if (nv && func && !allow_stage) { /* a bulk write takes a function address and runs nothing */
        free(nv);
        answer(0, "0x%04X function, not run", a);
        return 1;
    }
    if (nv && func) {
        for (i = 0; i < nstages; i++) if (stages[i].faddr == a && stages[i].stage == atoi(nv)) st = i;
        if (st < 0) { free(nv); nv = NULL; }
    }
    if (!nv) { answer(1, "0x%04X refused", a); return 0; }
    free(d->val);
    d->val = nv;
    answer(0, "0x%04X ok", a);
    if (st >= 0) {
        xf_begin(XF_STAGE, stages[st].dur);
        X.faddr = a;
        X.stage = stages[st].stage;
        snprintf(X.sets, sizeof X.sets, "%s", stages[st].sets);
        note("Function 0x%04X stage %d running", a, X.stage);
    }
    return 1;
}

/* moves a running transfer on to where the clock says it is */
static void advance(void)
{
    double el;
    if (X.status != 4) return;
    el = mono_ms() - X.t0;
    switch (X.kind) {
    case XF_READ:
    case XF_WRITE: {
        int due = X.dur > 0 ? (int)(el / X.dur * X.n) : X.n, t;
        if (due > X.n) due = X.n;
        while (X.done < due) {
            int a = X.addr[X.done];
            const char *v;
            if (!answers()) { request("%s 0x%04X", X.kind == XF_READ ? "Read" : "Write", a); xf_end(2); return; }
            if (X.kind == XF_READ) {
                if ((v = dev_read(a, &t))) tbl_set(a, t, v); else X.err[X.nerr++] = a;
            } else {
                if (dev_write(a, X.val[X.done], 0)) tbl_set(a, dev[a]->type, dev[a]->val); else X.err[X.nerr++] = a;
            }
            X.done++;
        }
        X.pct = X.n ? X.done * 100 / X.n : 100;
        if (X.done == X.n) {
            note("%s complete, %d of %d failed", X.kind == XF_READ ? "Read" : "Write", X.nerr, X.n);
            xf_end(X.kind == XF_WRITE && X.nerr ? 2 : 1);
        }
        break;
    }
    case XF_FILE: {
        long due;
        if (el < ERASE_MS) break; /* erasing: percent stays 0 */
        due = el - ERASE_MS >= X.dur ? X.size : (long)(X.size * ((el - ERASE_MS) / X.dur));
        while (X.sent < due) {
            long k, c = X.size - X.sent < CHUNK ? X.size - X.sent : CHUNK;
            if (!request("File block at %ld, %ld bytes", X.sent, c)) { xf_end(2); return; }
            for (k = 0; k < c; k++) X.sum += X.data[X.sent + k];
            X.sent += c;
            answer(0, "Block ok");
        }
        X.pct = X.size ? (int)(X.sent * 100 / X.size) : 100;
        if (X.sent >= X.size) {
            note("File sent, %ld bytes, checksum 0x%04X", X.size, X.sum & 0xFFFF);
            xf_end(1);
        }
        break;
    }
    case XF_DELAY:
    case XF_STAGE:
        X.pct = X.dur > 0 && el < X.dur ? (int)(el * 100 / X.dur) : 100;
        if (el < X.dur) break;
        if (X.kind == XF_DELAY) { xf_end(1); break; }
        if (!request("Status function 0x%04X", X.faddr)) { xf_end(2); break; }
        stage_results(X.sets);
        answer(0, "Function 0x%04X stage %d complete", X.faddr, X.stage);
        xf_end(1);
        break;
    }
}

/* at the start of each call that talks to the device: the file may have changed, a transfer
   may have moved on */
static void enter(void)
{
    sync_device();
    advance();
}

/* ---------------------------------------------------------------- datalogger state */

#define QMAX 4096
static struct {
    int on, ntr, period;
    unsigned short tr[8];
    double next;
    float q[QMAX][8];
    int qh, qn;
} L;
static int data_source, page_size, page_tracks, page_pos, page_left;

static void tpath(char *buf, size_t n, const char *name)
{
    snprintf(buf, n, "%s/%s", tempdir[0] ? tempdir : "/tmp", name);
}

/* takes every sample that is due by now */
static void sample(void)
{
    double now = mono_ms(), x;
    int i, taken = 0;
    char path[600], txt[200];
    FILE *f = NULL;
    tpath(path, sizeof path, "reeldm.dat");
    while (L.on && L.next <= now && taken++ < 10000) {
        float *v = L.q[(L.qh + L.qn) % QMAX];
        if (!request("Read data set")) { L.on = 0; break; }
        txt[0] = 0;
        for (i = 0; i < L.ntr; i++) {
            const char *s = dev_text(L.tr[i], L.next);
            v[i] = s && numparse(s, &x, NULL) ? (float)x : 0.0f;
            cfmt(txt + strlen(txt), sizeof txt - strlen(txt), "%s%g", i ? ";" : "", v[i]);
        }
        answer(0, "Data set %s", txt);
        if (L.qn == QMAX) L.qh = (L.qh + 1) % QMAX; else L.qn++;
        if (!f) f = fopen(path, "ab");
        if (f && fwrite(v, sizeof(float), L.ntr, f) != (size_t)L.ntr) note("Cannot write %s", path);
        L.next += L.period;
    }
    if (f) fclose(f);
}

/* the track lines of <Temp Dir>/current.dds; returns how many */
static int read_dds(char lines[][256], int max)
{
    char path[600], l[256];
    int n = 0;
    FILE *f;
    tpath(path, sizeof path, "current.dds");
    if (!(f = fopen(path, "r"))) return 0;
    while (n < max && fgets(l, sizeof l, f)) {
        char *t = trim(l);
        if (*t) snprintf(lines[n++], 256, "%s", t);
    }
    fclose(f);
    return n;
}

/* ================================================================ exported calls */

/* Connection */

int GetCommPortList(char *buf)
{
    sync_device();
    out(buf, D.ports);
    return D.loaded;
}

int ZALVOVIA_Open(char *conn)
{
    char tmp[128], list[sizeof D.ports], *at, *colon, *s, *t;
    int addr, known = 0;
    sync_device();
    snprintf(tmp, 128, "%s", conn ? conn : "");
    if (!(at = strrchr(tmp, '@')) || !(colon = strchr(tmp, ':'))) return 0;
    *at = *colon = 0;
    if ((addr = parse_addr(at + 1, NULL)) < 0 || atoi(colon + 1) <= 0) return 0;
    memcpy(list, D.ports, sizeof list);
    for (s = list; (t = strsep(&s, "|"));) if (*trim(t) && !strcasecmp(trim(t), trim(tmp))) known = 1;
    if (!known) { note("Cannot open %s: no such port", trim(tmp)); return 0; }
    snprintf(c_port, sizeof c_port, "%s", trim(tmp));
    c_baud = atoi(colon + 1);
    c_addr = addr;
    is_open = 1;
    note("Port %s open (%s), device address %d", c_port, colon + 1, addr);
    return 1;
}

int ZALVOVIA_Close(void)
{
    if (is_open) note("Port %s closed", c_port);
    is_open = 0;
    return 1;
}

int ZALVOVIA_Terminate(void)
{
    if (X.status == 4) xf_end(3);
    L.on = 0;
    return ZALVOVIA_Close();
}

int ZALVOVIA_ReadDeviceId(char *buf)
{
    enter();
    if (!request("Read device identification")) return 0;
    answer(0, "%s", D.ident);
    return out(buf, D.ident);
}

int ZALVOVIA_GetCommStatus(short *link, short *tx, short *rx)
{
    enter();
    if (link) *link = !is_open ? 0 : answers() ? 1 : 2;
    if (tx) *tx = tx_state;
    if (rx) *rx = rx_state;
    tx_state = rx_state = 0;
    return 1;
}

int ZALVOVIA_GetLogData(char *buf)
{
    if (!logcount) return 0;
    out(buf, logq[loghead]);
    free(logq[loghead]);
    loghead = (loghead + 1) % LOGMAX;
    logcount--;
    return 1;
}

int ZALVOVIA_SetIniVar(char *name, char *value)
{
    char n[64], v[512]; /* copies: the caller's buffers are left as they are */
    if (!name || !value) return 0;
    snprintf(n, sizeof n, "%s", name);
    snprintf(v, sizeof v, "%s", value);
    if (!strcasecmp(trim(n), "Save Read Vars")) save_read = atoi(v) != 0;
    else if (!strcasecmp(trim(n), "Temp Dir")) {
        snprintf(tempdir, sizeof tempdir, "%s", trim(v));
        slashes(tempdir);
        while (strlen(tempdir) > 1 && tempdir[strlen(tempdir) - 1] == '/') tempdir[strlen(tempdir) - 1] = 0;
    }
    return 1;
}

/* Variables */

int ZALVOVIA_SetVarValue(unsigned short addr, unsigned short type, char *value, unsigned int maxLen)
{
    int a;
    if (addr == 0) {
        for (a = 0; a < 65536; a++) if (tbl[a]) { free(tbl[a]->val); free(tbl[a]); tbl[a] = NULL; }
        return 1;
    }
    if (!tbl[addr]) tbl[addr] = calloc(1, sizeof(tvar));
    if (maxLen) tbl[addr]->maxlen = maxLen;
    tbl_set(addr, type, value ? value : "");
    dirty = 1;
    return 1;
}

static int supervised(int a);
static void sup_cycle(void);
static double sup_time[65536];

int ZALVOVIA_GetVarValue(unsigned short addr, unsigned short *type, char *buf)
{
    enter();
    if (supervised(addr) && answers() && mono_ms() - sup_time[addr] >= 250) sup_cycle();
    if (!tbl[addr]) return 0;
    if (type) *type = tbl[addr]->type;
    return out(buf, tbl[addr]->val);
}

int ZALVOVIA_ReadValue(unsigned short addr, unsigned short *type, char *buf)
{
    const char *v;
    int t;
    enter();
    if (!(v = dev_read(addr, &t))) return 0;
    if (type) *type = t;
    if (save_read) tbl_set(addr, t, v);
    return out(buf, v);
}

int ZALVOVIA_WriteValue(unsigned short addr, unsigned short type, char *value)
{
    enter();
    if (X.status == 4) return 2;
    (void)type; /* the device stores by the address's own type */
    if (!dev_write(addr, value ? value : "", 1)) return 0;
    tbl_set(addr, dev[addr]->type, dev[addr]->val);
    return 1;
}

int ZALVOVIA_GetDirtyFlag(void) { return dirty; }
int ZALVOVIA_ResetDirtyFlag(void) { dirty = 0; return 1; }

/* Expressions: numbers, V<address>, ( ), unary ! and -, binary operators with C precedence;
   binary '!' (DeviceXml's "bwnot") is (a & b) == 0. */
static const char *ep;
static int eerr;

static void ews(void) { while (*ep == ' ' || *ep == '\t') ep++; }

static double var_value(int a)
{
    double v;
    return a >= 0 && tbl[a] && numparse(tbl[a]->val, &v, NULL) ? v : 0;
}

static double e_bin(int minp);

static double e_unary(void)
{
    double v;
    const char *e;
    int a;
    ews();
    if (*ep == '(') {
        ep++;
        ews();
        if (*ep == ')') { ep++; return 1; } /* "()" is true */
        v = e_bin(1);
        ews();
        if (*ep == ')') ep++; else eerr = 1;
        return v;
    }
    if (*ep == '!') { ep++; return e_unary() == 0; }
    if (*ep == '-') { ep++; return -e_unary(); }
    if (*ep == '+') { ep++; return e_unary(); }
    if (*ep == 'V' || *ep == 'v') {
        if ((a = parse_addr(ep + 1, &e)) < 0) { eerr = 1; return 0; }
        ep = e;
        return var_value(a);
    }
    if ((isdigit((unsigned char)*ep) || *ep == '.') && numparse(ep, &v, &e)) { ep = e; return v; }
    eerr = 1;
    return 0;
}

/* the operator at ep: its code (as text), precedence and length; 0 when none */
static int e_op(int *prec, int *len)
{
    static const struct { const char *s; int p; } ops[] = {
        {"||", 1}, {"&&", 2}, {"==", 6}, {"!=", 6}, {"<=", 7}, {">=", 7},
        {"|", 3}, {"^", 4}, {"&", 5}, {"!", 6}, {"<", 7}, {">", 7}};
    int i;
    for (i = 0; i < 12; i++)
        if (!strncmp(ep, ops[i].s, strlen(ops[i].s))) {
            *prec = ops[i].p;
            *len = strlen(ops[i].s);
            return i + 1;
        }
    return 0;
}

static double e_bin(int minp)
{
    double l = e_unary(), r;
    int op, p, n;
    long long a, b;
    for (;;) {
        ews();
        if (!(op = e_op(&p, &n)) || p < minp) return l;
        ep += n;
        r = e_bin(p + 1);
        a = (long long)l;
        b = (long long)r;
        switch (op) {
        case 1: l = l != 0 || r != 0; break;
        case 2: l = l != 0 && r != 0; break;
        case 3: l = l == r; break;
        case 4: l = l != r; break;
        case 5: l = l <= r; break;
        case 6: l = l >= r; break;
        case 7: l = (double)(a | b); break;
        case 8: l = (double)(a ^ b); break;
        case 9: l = (double)(a & b); break;
        case 10: l = (a & b) == 0; break;
        case 11: l = l < r; break;
        case 12: l = l > r; break;
        }
    }
}

int ZALVOVIA_EvalExpr(char *expr)
{
    double v;
    ep = expr ? expr : "";
    ews();
    if (!*ep) return 1;
    eerr = 0;
    v = e_bin(1);
    ews();
    if (eerr || *ep || v != v) return 0; /* malformed: false */
    return v > 2147483647.0 ? 2147483647 : v < -2147483648.0 ? (int)-2147483648LL : (int)v;
}

/* the distinct V addresses of expr */
static int expr_vars(const char *s, unsigned short *a, int max)
{
    int n = 0, v, i;
    const char *e;
    for (; *s; s++) {
        if ((*s != 'V' && *s != 'v') || (v = parse_addr(s + 1, &e)) < 0) continue;
        for (i = 0; i < n && a[i] != v; i++) ;
        if (i == n && n < max) a[n++] = v;
        s = e - 1;
    }
    return n;
}

int ZALVOVIA_EvalExprOnline(char *expr)
{
    unsigned short a[256];
    int n, i, t;
    const char *v;
    enter();
    n = expr_vars(expr ? expr : "", a, 256);
    for (i = 0; i < n && answers(); i++) if ((v = dev_read(a[i], &t))) tbl_set(a[i], t, v);
    return ZALVOVIA_EvalExpr(expr);
}

int ZALVOVIA_GetVarsInExpr(char *expr, char *buf)
{
    unsigned short a[256];
    int n = expr_vars(expr ? expr : "", a, 256);
    out_addrs(buf, a, n);
    return n;
}

double ConvertToDouble(char *s)
{
    double v;
    return s && numparse(s, &v, NULL) ? v : 0;
}

int FormatDouble(char *dest, double x, unsigned int decimals)
{
    char buf[400];
    cfmt(buf, sizeof buf, "%.*f", decimals > 30 ? 30 : (int)decimals, x);
    return out(dest, buf);
}

/* Transfers */

int ZALVOVIA_GetTransferStatus(unsigned short *status, unsigned short *percent)
{
    enter();
    if (status) *status = X.status;
    if (percent) *percent = X.pct;
    return 1;
}

int ZALVOVIA_ReadValues(void)
{
    int a, n = 0;
    enter();
    if (X.status == 4 || !request("Read all values")) return 0;
    answer(0, "Ready");
    for (a = 1; a < 65536; a++) n += tbl[a] != NULL;
    xf_begin(XF_READ, n * 15.0 < 8000 ? n * 15.0 : 8000);
    X.addr = malloc((n + 1) * sizeof *X.addr);
    X.err = malloc((n + 1) * sizeof *X.err);
    for (a = 1; a < 65536; a++) if (tbl[a]) X.addr[X.n++] = a;
    return 1;
}

int ZALVOVIA_WriteValues(char *list)
{
    char *copy, *s, *item, *p, *at, *ty;
    int n = 1, a;
    enter();
    if (X.status == 4 || !request("Write values")) return 0;
    answer(0, "Ready");
    for (s = list; s && *s; s++) n += *s == '|';
    xf_begin(XF_WRITE, 0);
    X.addr = malloc(n * sizeof *X.addr);
    X.err = malloc(n * sizeof *X.err);
    X.val = malloc(n * sizeof *X.val);
    copy = strdup(list ? list : "");
    for (s = copy; (item = strsep(&s, "|"));) {
        p = item;
        at = strsep(&p, ";");
        ty = strsep(&p, ";");
        if (!ty || !p || (a = parse_addr(at, NULL)) < 0) continue;
        X.addr[X.n] = a;
        X.val[X.n++] = strdup(p);
    }
    free(copy);
    X.dur = X.n * 15.0 < 8000 ? X.n * 15.0 : 8000;
    return 1;
}

int ZALVOVIA_GetTransferErrorCount(void) { return X.nerr; }

int ZALVOVIA_GetTransferErrorList(char *buf)
{
    return out_addrs(buf, X.err, X.nerr);
}

/* does the file's extension match the filter (".hex", "*.hex", several split by ';')? */
static int filter_ok(const char *file, const char *filter)
{
    const char *base = strrchr(file, '/'), *ext;
    char f[256], *s = f, *t;
    int any = 1;
    base = base ? base + 1 : file;
    ext = strrchr(base, '.');
    snprintf(f, sizeof f, "%s", filter ? filter : "");
    while ((t = strsep(&s, ";,|"))) {
        t = trim(t);
        while (*t == '*') t++;
        if (!*t) continue;
        any = 0;
        if (!strcmp(t, ".*") || (ext && !strcasecmp(ext + (*t != '.'), t))) return 1;
    }
    return any;
}

int ZALVOVIA_DownloadFirmware(char *file, unsigned short fileId, char *protocol, char *filter,
                              unsigned short select)
{
    char path[1024], *fn;
    struct stat st;
    FILE *f;
    long size;
    unsigned char *data;
    enter();
    snprintf(path, sizeof path, "%s", file ? file : "");
    slashes(fn = trim(path));
    if (X.status == 4 || !filter_ok(fn, filter) || stat(fn, &st) || !S_ISREG(st.st_mode) ||
        !(f = fopen(fn, "rb")))
        return 0;
    size = st.st_size;
    data = malloc(size + 1);
    if (!data || fread(data, 1, size, f) != (size_t)size) { fclose(f); free(data); return 0; }
    fclose(f);
    if (!request("Download %s (file id %u, protocol %s, select %u, %ld bytes)", fn, fileId,
                 protocol ? protocol : "", select, size)) { free(data); return 0; }
    answer(0, "Erasing flash");
    xf_begin(XF_FILE, size / 4.0 < 1000 ? 1000 : size / 4.0 > 30000 ? 30000 : size / 4.0);
    X.data = data;
    X.size = size;
    return 1;
}

int ZALVOVIA_Delay(int ms)
{
    advance();
    if (X.status == 4) return 0;
    xf_begin(XF_DELAY, ms > 0 ? ms : 0);
    return 1;
}

int ZALVOVIA_AbortFileTransfer(void)
{
    advance();
    if (X.status == 4) { note("Transfer aborted"); xf_end(3); }
    if (L.on) note("Data set sampling stopped");
    L.on = 0;
    return 1;
}

/* Alarms */

static int alarm_list(const char *what, alarm_t *r, const int *count, char *buf)
{
    sbuf b = {0};
    int i, k, n;
    enter(); /* may replace the lists */
    n = *count;
    if (!request("Read %s alarms", what)) return 0;
    for (i = 0; i < n; i++)
        for (k = 0; k < 6; k++) { sb_add(&b, k ? ";" : i ? "|" : ""); sb_add(&b, r[i].f[k]); }
    answer(0, "%d %s alarms", n, what);
    out(buf, sb_str(&b));
    free(b.s);
    return n;
}

int ZALVOVIA_ReadPendingAlarmList(char *buf) { return alarm_list("pending", pend, &npend, buf); }
int ZALVOVIA_ReadHistoricalAlarmList(char *buf) { return alarm_list("historical", hist, &nhist, buf); }

int ZALVOVIA_AcknowledgePendingAlarm(unsigned short id)
{
    int i, found = 0;
    char now[32];
    enter();
    if (!request("Acknowledge alarm %u", id)) return 0;
    fmt_time(time(NULL) + clock_offset, now, sizeof now);
    for (i = 0; i < npend; i++) {
        if (id != 0xFFFF && atoi(pend[i].f[0]) != id) continue;
        found = 1;
        snprintf(pend[i].f[1], sizeof pend[i].f[1], "Acknowledged");
        if (!pend[i].f[4][0]) snprintf(pend[i].f[4], sizeof pend[i].f[4], "%s", now);
    }
    if (!found && id != 0xFFFF) { answer(1, "Unknown alarm %u", id); return 0; }
    answer(0, "Acknowledged");
    return 1;
}

int ZALVOVIA_DeleteAllHistoricalAlarms(void)
{
    enter();
    if (!request("Delete historical alarms")) return 0;
    nhist = 0;
    answer(0, "Deleted");
    return 1;
}

/* Date and time */

int ZALVOVIA_GetLocalTime(char *buf)
{
    char s[32];
    fmt_time(time(NULL), s, sizeof s);
    return out(buf, s);
}

int ZALVOVIA_ReadDateTime(char *buf)
{
    char s[32];
    enter();
    if (!request("Read date/time")) return 0;
    fmt_time(time(NULL) + clock_offset, s, sizeof s);
    answer(0, "%s", s);
    return out(buf, s);
}

int ZALVOVIA_WriteDateTime(char *value)
{
    struct tm tm = {0}, chk;
    int n = 0;
    time_t t;
    enter();
    if (!value || sscanf(value, " %d-%d-%d %d:%d:%d %n", &tm.tm_year, &tm.tm_mon, &tm.tm_mday,
                         &tm.tm_hour, &tm.tm_min, &tm.tm_sec, &n) != 6 || value[n])
        return 0;
    tm.tm_year -= 1900;
    tm.tm_mon -= 1;
    tm.tm_isdst = -1;
    chk = tm;
    if ((t = mktime(&tm)) == (time_t)-1 || tm.tm_mday != chk.tm_mday || tm.tm_mon != chk.tm_mon ||
        tm.tm_min != chk.tm_min || tm.tm_sec != chk.tm_sec)
        return 0; /* no such date or time */
    if (!request("Write date/time %.19s", value)) return 0;
    clock_offset = t - time(NULL);
    answer(0, "Date/time set");
    return 1;
}

/* Supervision */

static unsigned short sup[1024];
static int nsup, sup_started, next_start;
static struct reg { int start, n; unsigned short a[1024]; } *regs;
static int nregs;

static int supervised(int a)
{
    int i, k;
    for (i = 0; sup_started && i < nsup; i++) if (sup[i] == a) return 1;
    for (i = 0; i < nregs; i++)
        for (k = 0; k < regs[i].n; k++) if (regs[i].a[k] == a) return 1;
    return 0;
}

/* one supervision cycle: every supervised address read in one request and one answer frame */
static void sup_cycle(void)
{
    static unsigned short a[2048];
    int n = 0, i, k, bad = 0;
    double now = mono_ms();
    const char *v;
    for (i = 0; sup_started && i < nsup; i++) a[n++] = sup[i];
    for (i = 0; i < nregs; i++)
        for (k = 0; k < regs[i].n && n < 2048; k++) a[n++] = regs[i].a[k];
    if (!request("Read supervision data, %d addresses", n)) return;
    for (i = 0; i < n; i++) {
        sup_time[a[i]] = now;
        if ((v = dev_text(a[i], now))) tbl_set(a[i], dev[a[i]]->type, v); else bad++;
    }
    if (bad) answer(1, "%d values, %d unknown addresses", n - bad, bad);
    else answer(0, "%d values", n);
}

int ZALVOVIA_ReadSupervisionData(char *list)
{
    unsigned short a[1024];
    int n;
    enter();
    n = parse_list(list ? list : "", a, 1024);
    if (!request("Supervision list, %d addresses", n)) return 0;
    memcpy(sup, a, sizeof a);
    nsup = n;
    sup_started = 0;
    answer(0, "Supervision list set");
    return 1;
}

int ZALVOVIA_StartSupervisionCommunication(void)
{
    enter();
    if (!nsup || !request("Start supervision")) return 0;
    answer(0, "Supervision started");
    sup_started = 1;
    return 1;
}

int ZALVOVIA_SuspendSupervisionCommunication(void)
{
    if (sup_started) note("Supervision suspended");
    sup_started = 0;
    return 1;
}

int ZALVOVIA_AddToSupervisionCommunication(char *list)
{
    struct reg *r;
    regs = realloc(regs, (nregs + 1) * sizeof *regs);
    r = &regs[nregs++];
    r->n = parse_list(list ? list : "", r->a, 1024);
    r->start = next_start;
    next_start += r->n ? r->n : 1;
    return r->start;
}

int ZALVOVIA_DeleteFromSupervisionCommunication(char *list, int start)
{
    int i;
    (void)list;
    for (i = 0; i < nregs; i++)
        if (regs[i].start == start) {
            regs[i] = regs[--nregs];
            return 1;
        }
    return 0;
}

/* Datalogger */

int ZALVOVIA_ReadDataSet(char *tracks, unsigned int cycleStampId)
{
    unsigned short a[8];
    int n;
    enter();
    if (!(n = parse_list(tracks ? tracks : "", a, 8))) return 0;
    if (!request("Start data set %s (cycle stamp %u, period %d ms)", tracks, cycleStampId, D.period)) return 0;
    answer(0, "Data set started");
    memcpy(L.tr, a, sizeof a);
    L.ntr = n;
    L.period = D.period > 0 ? D.period : 200;
    L.next = mono_ms() + L.period;
    L.qh = L.qn = 0;
    L.on = 1;
    return 1;
}

int ZALVOVIA_GetDataSet(float *values)
{
    enter();
    sample();
    if (data_source != 0 || !L.qn) return 0;
    memcpy(values, L.q[L.qh], L.ntr * sizeof(float));
    L.qh = (L.qh + 1) % QMAX;
    L.qn--;
    return 1;
}

int ZALVOVIA_SetDataSource(int source)
{
    data_source = source;
    return 1;
}

int ZALVOVIA_SetDataFilePage(int start, int samples, int tracks)
{
    char path[600];
    struct stat st;
    if (start >= 0) {
        page_pos = start;
        page_left = page_size;
        return 1;
    }
    page_size = samples;
    page_tracks = tracks;
    tpath(path, sizeof path, "reeldm.dat");
    if (tracks <= 0 || stat(path, &st)) return 0; /* the caller makes it its scroll bar's Maximum */
    return (int)(st.st_size / (tracks * sizeof(float)));
}

int ZALVOVIA_ReadDataFilePage(float *values)
{
    char path[600];
    FILE *f;
    int ok;
    if (data_source != 1 || page_left <= 0 || page_tracks <= 0 || page_tracks > 16) return 0;
    tpath(path, sizeof path, "reeldm.dat");
    if (!(f = fopen(path, "rb"))) return 0;
    ok = !fseek(f, (long)page_pos * page_tracks * sizeof(float), SEEK_SET) &&
         fread(values, sizeof(float), page_tracks, f) == (size_t)page_tracks;
    fclose(f);
    if (!ok) return 0;
    page_pos++;
    page_left--;
    return 1;
}

int ZALVOVIA_CheckTrackFile(char *names)
{
    char dds[16][256], path[600], list[2048], *s = list, *t;
    int n = read_dds(dds, 16), i = 0;
    tpath(path, sizeof path, "reeldm.dat");
    if (access(path, F_OK) || !n) return 0;
    snprintf(list, sizeof list, "%s", names ? names : "");
    while ((t = strsep(&s, "|"))) {
        if (i >= n || strncmp(dds[i], t, strlen(t)) || dds[i][strlen(t)] != ';') return 0;
        i++;
    }
    return i == n;
}

int ZALVOVIA_DeleteTrackFile(void)
{
    char path[600];
    tpath(path, sizeof path, "reeldm.dat");
    unlink(path);
    return 1;
}

/* one CSV row, padded with ';' to at least four fields */
static void csv_row(FILE *f, const char *row)
{
    int fields = 1;
    const char *c;
    for (c = row; *c; c++) fields += *c == ';';
    fputs(row, f);
    for (; fields < 4; fields++) fputc(';', f);
    fputs("\r\n", f);
}

int ZALVOVIA_ExportTrackFile(char *file, char *header)
{
    char dds[8][256], path[1024], row[2400], *name;
    /* The header is "product\0version\0period\0", but Mono's string marshalling stops at the
       first NUL, so only the product is readable here (anything past it is outside the buffer).
       The period is the one the trace was sampled with; the version is left empty. */
    const char *product = header ? header : "";
    int period = L.period > 0 ? L.period : D.period > 0 ? D.period : 200;
    int n = read_dds(dds, 8), i, k;
    long idx;
    float v[8];
    FILE *in, *o;
    if (!n) return 0;
    tpath(path, sizeof path, "reeldm.dat");
    if (!(in = fopen(path, "rb"))) return 0;
    snprintf(path, sizeof path, "%s", file ? file : "");
    slashes(path);
    if (!(o = fopen(trim(path), "wb"))) { fclose(in); return 0; }
    csv_row(o, "[File]");
    snprintf(row, sizeof row, "Product;%s", product);
    csv_row(o, row);
    csv_row(o, "Version");
    snprintf(row, sizeof row, "Period;%d;ms", period);
    csv_row(o, row);
    fputs("Format;CSV;[CSV]\r\n", o); /* unpadded: the rest after the second ';' is the marker */
    csv_row(o, "[Channels]");
    for (i = 0; i < n; i++) csv_row(o, dds[i]);
    csv_row(o, ";");
    csv_row(o, "[Data]");
    snprintf(row, sizeof row, "Index");
    for (i = 0; i < n; i++) {
        name = strchr(dds[i], ';');
        snprintf(row + strlen(row), sizeof row - strlen(row), ";%.*s", name ? (int)(name - dds[i]) : 255, dds[i]);
    }
    csv_row(o, row);
    for (idx = 0; fread(v, sizeof(float), n, in) == (size_t)n; idx++) {
        snprintf(row, sizeof row, "%ld", idx);
        for (k = 0; k < n; k++) cfmt(row + strlen(row), sizeof row - strlen(row), ";%.7g", v[k]);
        csv_row(o, row);
    }
    fclose(in);
    return fclose(o) == 0;
}
