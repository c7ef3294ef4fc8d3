/*
 * cancomm.c - stand-in for the CAN board driver cancomm.dll and for the
 * CANopen modules on its bus.
 *
 * This is a DEVICE STAND-IN, not the real driver.  It lets CANOpener run
 * under Mono on Linux: built to libcancomm.so and placed beside
 * CANOpener.exe, Mono loads it for "cancomm.dll".  It exports only the
 * functions CANOpener calls, with the argument types and order of the
 * P/Invoke declarations in src/CANCOMM.vb, and answers from a plain text
 * "bus file" instead of real hardware.  Nothing is canned: every value
 * comes from the bus file or from writes made through this library.
 *
 * Build:  gcc -Wall -O2 -shared -fPIC -o libcancomm.so cancomm.c -lpthread
 *
 * BUS FILE
 * --------
 * Named by the environment variable CANCOMM_BUS and read by QD_InitBoard.
 * After that a watcher thread polls it every ~100 ms and takes in lines
 * appended to it; only complete ('\n'-terminated) lines are taken, so a
 * line still being written is picked up once its newline arrives.  (At
 * QD_InitBoard the whole file is read, a final line without '\n' included.)
 *
 * One item per line, fields separated by spaces or tabs:
 *
 *   SDO  node index subindex hexbytes
 *        The module `node` holds object (index, subindex) with this value.
 *        Several lines for one object queue up: each read takes the first
 *        queued value and removes it, except that the last value always
 *        stays (this serves FIFO objects such as the alarm FIFO 0x2008).
 *        A write replaces the whole queue by the written bytes.
 *   PDO  node pdonumber hexbytes
 *        A PDO frame arrives (queued, at most 8 data bytes; the rest is
 *        dropped) and is announced through the rxpdo callback.
 *   EMCY node errorcode register [hexbytes]
 *        An emergency frame arrives (queued, at most 5 data bytes, which
 *        may be absent) and is announced through the emcy callback.
 *
 *   Numbers (node, index, subindex, pdonumber, errorcode, register) are
 *   read with strtoul base 0: decimal, 0x-prefixed hex (or 0-prefixed
 *   octal).  hexbytes is one token of contiguous hex digit pairs WITHOUT a
 *   0x prefix, in the byte order they have on the bus (CANopen is
 *   little-endian), e.g. `SDO 3 0x1008 0 54434D` holds the bytes
 *   54 43 4D ("TCM"); `SDO 3 0x2001 6 01` holds the single byte 1.
 *   SDO values hold at least one byte and at most 256 (longer ones are
 *   truncated).  Keywords are case-insensitive.
 *
 *   Blank lines and lines whose first non-blank character is '#' are
 *   ignored; a field starting with '#' ends the line (trailing comment).
 *   Malformed lines are ignored (with a note on stderr).
 *
 *   Every line, of any kind, makes its node "known".  A node named by no
 *   line answers R_NOTFOUND; an object a known node lacks answers R_ABORT
 *   with SDO abort code 0x06020000 ("object does not exist") written
 *   little-endian into p_cnfdata[0..3].
 *
 * CONVENTIONS
 * -----------
 *   QD_ReadSDO: on entry *p_rxlen holds the capacity of p_rxdat; on return
 *   it holds the number of bytes copied (the value is truncated at the
 *   capacity).  p_cnfdata has room for at least 4 bytes.
 *   QD_ReadPDOEx / QD_GetEmergencyObj: R_EMPTY (9) when nothing is queued.
 *   QD_TimeStamp: seconds since 2000-01-01 00:00:00 local time.
 *
 * THREADING
 * ---------
 * One mutex guards all state.  Callbacks are never called while it is
 * held, so a callback may call back into this library (CANOpener calls
 * QD_ReadPDOEx, QD_GetEmergencyObj and QD_ReadSDO from its callbacks, on
 * the watcher thread).
 */

#define _GNU_SOURCE
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>
#include <errno.h>
#include <time.h>
#include <pthread.h>
#include <sys/time.h>
#include <sys/stat.h>

/* Return codes (CANCOMMReturnCode in src/CANOpener.Types.vb).  R_OK is also
 * an access() flag in <unistd.h> (value 4); make sure ours is the one used. */
#undef R_OK
#define R_ERR       (-1)
#define R_IFERROR   (-2)
#define R_NOTFOUND  (-34)
#define R_OK        0
#define R_ABORT     4
#define R_NOT_INIT  6
#define R_EMPTY     9

#define SDO_ABORT_NO_OBJECT 0x06020000UL

#define MAX_VALUE   256     /* bytes kept per SDO value */
#define MAX_PDO     8
#define MAX_EMCY    5
#define POLL_MS     100

typedef void (*cop_callback_t)(unsigned char que_num, unsigned char can_line);

typedef struct {
    unsigned short len;
    unsigned char  data[MAX_VALUE];
} sdo_value_t;

typedef struct {
    unsigned char  node;
    unsigned short idx;
    unsigned short subidx;
    size_t         nvals, capvals;
    sdo_value_t   *vals;        /* queue: vals[0] is read first */
} sdo_object_t;

typedef struct {
    unsigned char node, pdo_no, len;
    unsigned char data[MAX_PDO];
    double        timestamp;
} pdo_frame_t;

typedef struct {
    unsigned char  node;
    unsigned short err_value;
    unsigned char  err_register;
    unsigned char  len;
    unsigned char  data[MAX_EMCY];
} emcy_frame_t;

/* ---- state, all guarded by g_lock ------------------------------------ */

static pthread_mutex_t g_lock = PTHREAD_MUTEX_INITIALIZER;

static int            g_board_init;     /* QD_InitBoard succeeded */
static int            g_thread_started;
static char          *g_bus_path;
static long           g_bus_offset;     /* bytes of the bus file consumed */
static unsigned long  g_line_no;        /* for messages only */

static unsigned char  g_known[256];     /* node named by some line */

static sdo_object_t  *g_objs;
static size_t         g_nobjs, g_capobjs;

static pdo_frame_t   *g_pdos;
static size_t         g_pdo_head, g_pdo_count, g_pdo_cap;   /* used: [head, count) */

static emcy_frame_t  *g_emcys;
static size_t         g_emcy_head, g_emcy_count, g_emcy_cap;

static cop_callback_t g_cb_rxpdo, g_cb_emcy, g_cb_netevent, g_cb_sync;

/* ---- time ------------------------------------------------------------ */

double QD_TimeStamp(void)
{
    struct tm origin;
    struct timeval now;
    time_t t0;

    memset(&origin, 0, sizeof origin);
    origin.tm_year  = 2000 - 1900;
    origin.tm_mon   = 0;
    origin.tm_mday  = 1;
    origin.tm_isdst = -1;
    t0 = mktime(&origin);
    gettimeofday(&now, NULL);
    return difftime(now.tv_sec, t0) + now.tv_usec / 1e6;
}

/* ---- storage helpers (call with g_lock held) -------------------------- */

static sdo_object_t *find_object(unsigned char node, unsigned short idx, unsigned short subidx)
{
    size_t i;
    for (i = 0; i < g_nobjs; i++)
        if (g_objs[i].node == node && g_objs[i].idx == idx && g_objs[i].subidx == subidx)
            return &g_objs[i];
    return NULL;
}

static sdo_object_t *get_object(unsigned char node, unsigned short idx, unsigned short subidx)
{
    sdo_object_t *o = find_object(node, idx, subidx);
    if (o)
        return o;
    if (g_nobjs == g_capobjs) {
        size_t ncap = g_capobjs ? g_capobjs * 2 : 64;
        sdo_object_t *p = realloc(g_objs, ncap * sizeof *p);
        if (!p)
            return NULL;
        g_objs = p;
        g_capobjs = ncap;
    }
    o = &g_objs[g_nobjs++];
    memset(o, 0, sizeof *o);
    o->node = node;
    o->idx = idx;
    o->subidx = subidx;
    return o;
}

static int object_append(sdo_object_t *o, const unsigned char *data, size_t len)
{
    if (o->nvals == o->capvals) {
        size_t ncap = o->capvals ? o->capvals * 2 : 2;
        sdo_value_t *p = realloc(o->vals, ncap * sizeof *p);
        if (!p)
            return -1;
        o->vals = p;
        o->capvals = ncap;
    }
    if (len > MAX_VALUE)
        len = MAX_VALUE;
    o->vals[o->nvals].len = (unsigned short)len;
    if (len)
        memcpy(o->vals[o->nvals].data, data, len);
    o->nvals++;
    return 0;
}

static int object_set(sdo_object_t *o, const unsigned char *data, size_t len)
{
    o->nvals = 0;
    return object_append(o, data, len);
}

static void pdo_push(const pdo_frame_t *f)
{
    if (g_pdo_head > 0 && g_pdo_count == g_pdo_cap) {  /* compact */
        memmove(g_pdos, g_pdos + g_pdo_head, (g_pdo_count - g_pdo_head) * sizeof *g_pdos);
        g_pdo_count -= g_pdo_head;
        g_pdo_head = 0;
    }
    if (g_pdo_count == g_pdo_cap) {
        size_t ncap = g_pdo_cap ? g_pdo_cap * 2 : 32;
        pdo_frame_t *p = realloc(g_pdos, ncap * sizeof *p);
        if (!p)
            return;
        g_pdos = p;
        g_pdo_cap = ncap;
    }
    g_pdos[g_pdo_count++] = *f;
}

static void emcy_push(const emcy_frame_t *f)
{
    if (g_emcy_head > 0 && g_emcy_count == g_emcy_cap) {
        memmove(g_emcys, g_emcys + g_emcy_head, (g_emcy_count - g_emcy_head) * sizeof *g_emcys);
        g_emcy_count -= g_emcy_head;
        g_emcy_head = 0;
    }
    if (g_emcy_count == g_emcy_cap) {
        size_t ncap = g_emcy_cap ? g_emcy_cap * 2 : 32;
        emcy_frame_t *p = realloc(g_emcys, ncap * sizeof *p);
        if (!p)
            return;
        g_emcys = p;
        g_emcy_cap = ncap;
    }
    g_emcys[g_emcy_count++] = *f;
}

static int pdo_pending(void)  { return g_pdo_count > g_pdo_head; }
static int emcy_pending(void) { return g_emcy_count > g_emcy_head; }

/* ---- bus file parsing (call with g_lock held) ------------------------- */

/* strtoul base 0 over a whole token, with an upper bound */
static int parse_num(const char *tok, unsigned long max, unsigned long *out)
{
    char *end;
    unsigned long v;
    if (!tok || !*tok || *tok == '-' || *tok == '+')
        return -1;
    errno = 0;
    v = strtoul(tok, &end, 0);
    if (errno || *end || v > max)
        return -1;
    *out = v;
    return 0;
}

static int hexval(int c)
{
    if (c >= '0' && c <= '9') return c - '0';
    if (c >= 'a' && c <= 'f') return c - 'a' + 10;
    if (c >= 'A' && c <= 'F') return c - 'A' + 10;
    return -1;
}

/* contiguous hex digit pairs; keeps at most max bytes, returns count or -1 */
static int parse_hexbytes(const char *tok, unsigned char *out, size_t max, size_t *len)
{
    size_t n = strlen(tok), i, k = 0;
    if (n == 0 || n % 2)
        return -1;
    for (i = 0; i < n; i += 2) {
        int hi = hexval((unsigned char)tok[i]), lo = hexval((unsigned char)tok[i + 1]);
        if (hi < 0 || lo < 0)
            return -1;
        if (k < max)
            out[k++] = (unsigned char)(hi << 4 | lo);
    }
    *len = k;
    return 0;
}

static void malformed(const char *orig)
{
    fprintf(stderr, "cancomm stand-in: ignoring malformed bus line %lu: %s\n", g_line_no, orig);
}

/* Parses one line (no '\n').  Sets *new_pdo / *new_emcy when a frame was queued. */
static void parse_line(const char *line, int *new_pdo, int *new_emcy)
{
    char buf[1024], orig[1024];
    char *tok[8], *save = NULL, *t;
    int n = 0;
    unsigned long node, a, b;

    g_line_no++;
    snprintf(orig, sizeof orig, "%s", line);
    {   /* strip trailing CR for the message */
        size_t l = strlen(orig);
        while (l && (orig[l - 1] == '\r'))
            orig[--l] = 0;
    }
    if (strlen(line) >= sizeof buf) {
        malformed(orig);
        return;
    }
    strcpy(buf, line);

    for (t = strtok_r(buf, " \t\r\v\f", &save); t; t = strtok_r(NULL, " \t\r\v\f", &save)) {
        if (*t == '#')
            break;
        if (n == (int)(sizeof tok / sizeof tok[0])) {
            malformed(orig);
            return;
        }
        tok[n++] = t;
    }
    if (n == 0)
        return;                         /* blank or comment */

    if (strcasecmp(tok[0], "SDO") == 0) {
        sdo_object_t *o;
        unsigned char data[MAX_VALUE];
        size_t len;
        if (n != 5 || parse_num(tok[1], 255, &node) || parse_num(tok[2], 0xFFFF, &a) ||
            parse_num(tok[3], 0xFFFF, &b) || parse_hexbytes(tok[4], data, MAX_VALUE, &len)) {
            malformed(orig);
            return;
        }
        g_known[node] = 1;
        o = get_object((unsigned char)node, (unsigned short)a, (unsigned short)b);
        if (o)
            object_append(o, data, len);
    } else if (strcasecmp(tok[0], "PDO") == 0) {
        pdo_frame_t f;
        size_t len;
        memset(&f, 0, sizeof f);
        if (n != 4 || parse_num(tok[1], 255, &node) || parse_num(tok[2], 255, &a) ||
            parse_hexbytes(tok[3], f.data, MAX_PDO, &len)) {
            malformed(orig);
            return;
        }
        g_known[node] = 1;
        f.node = (unsigned char)node;
        f.pdo_no = (unsigned char)a;
        f.len = (unsigned char)len;
        f.timestamp = QD_TimeStamp();
        pdo_push(&f);
        *new_pdo = 1;
    } else if (strcasecmp(tok[0], "EMCY") == 0) {
        emcy_frame_t f;
        size_t len = 0;
        memset(&f, 0, sizeof f);
        if ((n != 4 && n != 5) || parse_num(tok[1], 255, &node) ||
            parse_num(tok[2], 0xFFFF, &a) || parse_num(tok[3], 255, &b) ||
            (n == 5 && parse_hexbytes(tok[4], f.data, MAX_EMCY, &len))) {
            malformed(orig);
            return;
        }
        g_known[node] = 1;
        f.node = (unsigned char)node;
        f.err_value = (unsigned short)a;
        f.err_register = (unsigned char)b;
        f.len = (unsigned char)len;
        emcy_push(&f);
        *new_emcy = 1;
    } else {
        malformed(orig);
    }
}

/*
 * Reads the bus file from g_bus_offset on and parses its lines.  With
 * take_partial, a final line without '\n' is taken too.  Returns 0, or -1
 * if the file could not be opened.
 */
static int read_bus(int take_partial, int *new_pdo, int *new_emcy)
{
    FILE *f;
    struct stat st;
    char *data = NULL;
    size_t len = 0, cap = 0, start, i;

    f = fopen(g_bus_path, "rb");
    if (!f)
        return -1;
    if (fstat(fileno(f), &st) == 0 && (long)st.st_size < g_bus_offset) {
        fprintf(stderr, "cancomm stand-in: bus file shrank; reading on from its new end\n");
        g_bus_offset = (long)st.st_size;
    }
    if (fseek(f, g_bus_offset, SEEK_SET) != 0) {
        fclose(f);
        return 0;
    }
    for (;;) {
        size_t got;
        if (cap - len < 4096) {
            size_t ncap = cap ? cap * 2 : 8192;
            char *p = realloc(data, ncap);
            if (!p)
                break;
            data = p;
            cap = ncap;
        }
        got = fread(data + len, 1, cap - len - 1, f);
        len += got;
        if (got == 0)
            break;
    }
    fclose(f);
    if (!data)
        return 0;

    start = 0;
    for (i = 0; i < len; i++) {
        if (data[i] == '\n') {
            data[i] = 0;
            parse_line(data + start, new_pdo, new_emcy);
            start = i + 1;
        }
    }
    if (take_partial && start < len) {
        data[len] = 0;
        parse_line(data + start, new_pdo, new_emcy);
        start = len;
    }
    g_bus_offset += (long)start;
    free(data);
    return 0;
}

/* Calls the callbacks for new frames.  Must be called WITHOUT g_lock. */
static void announce(cop_callback_t rxpdo, int new_pdo, cop_callback_t emcy, int new_emcy)
{
    if (new_pdo && rxpdo)
        rxpdo(0, 0);
    if (new_emcy && emcy)
        emcy(0, 0);
}

/* The callbacks run on a short-lived thread: a thread that has called into Mono stays attached
 * to the caller's AppDomain until it ends, and the watcher never ends, which hangs the unload. */
struct ann { cop_callback_t rxpdo; int new_pdo; cop_callback_t emcy; int new_emcy; };
static void *announcer(void *arg)
{
    struct ann *a = arg;
    announce(a->rxpdo, a->new_pdo, a->emcy, a->new_emcy);
    return NULL;
}

static void *watcher(void *arg)
{
    struct timespec ts;
    (void)arg;
    ts.tv_sec = 0;
    ts.tv_nsec = POLL_MS * 1000000L;
    for (;;) {
        int new_pdo = 0, new_emcy = 0;
        cop_callback_t rxpdo, emcy;

        nanosleep(&ts, NULL);

        pthread_mutex_lock(&g_lock);
        read_bus(0, &new_pdo, &new_emcy);
        rxpdo = g_cb_rxpdo;
        emcy = g_cb_emcy;
        pthread_mutex_unlock(&g_lock);

        if ((new_pdo && rxpdo) || (new_emcy && emcy)) {
            struct ann a = { rxpdo, new_pdo, emcy, new_emcy };
            pthread_t th;
            if (pthread_create(&th, NULL, announcer, &a) == 0)
                pthread_join(th, NULL);
        }
    }
    return NULL;
}

/* ---- exports ---------------------------------------------------------- */

short QD_InitBoard(unsigned short *boardhdl, unsigned short board_type,
                   unsigned short base_address, unsigned char irq_num,
                   unsigned char o_download)
{
    int new_pdo = 0, new_emcy = 0;
    short rc = R_OK;
    cop_callback_t rxpdo, emcy;
    (void)board_type; (void)base_address; (void)irq_num; (void)o_download;

    pthread_mutex_lock(&g_lock);
    if (!g_board_init) {
        const char *path = getenv("CANCOMM_BUS");
        if (!path || !*path) {
            pthread_mutex_unlock(&g_lock);
            return R_IFERROR;
        }
        free(g_bus_path);
        g_bus_path = strdup(path);
        g_bus_offset = 0;
        g_line_no = 0;
        if (!g_bus_path || read_bus(1, &new_pdo, &new_emcy) != 0) {
            pthread_mutex_unlock(&g_lock);
            return R_IFERROR;
        }
        g_board_init = 1;
    }
    if (!g_thread_started) {
        pthread_t th;
        if (pthread_create(&th, NULL, watcher, NULL) == 0) {
            pthread_detach(th);
            g_thread_started = 1;
        } else {
            rc = R_ERR;
        }
    }
    if (boardhdl)
        *boardhdl = 1;
    rxpdo = g_cb_rxpdo;
    emcy = g_cb_emcy;
    pthread_mutex_unlock(&g_lock);

    announce(rxpdo, new_pdo, emcy, new_emcy);
    return rc;
}

short QD_InitInterface(unsigned short boardhdl, unsigned char baudtable, unsigned char baudrate)
{
    int init;
    (void)boardhdl; (void)baudtable; (void)baudrate;
    pthread_mutex_lock(&g_lock);
    init = g_board_init;
    pthread_mutex_unlock(&g_lock);
    return init ? R_OK : R_NOT_INIT;
}

static void put_abort(unsigned char *p_cnfdata, unsigned long code)
{
    if (!p_cnfdata)
        return;
    p_cnfdata[0] = (unsigned char)(code & 0xFF);
    p_cnfdata[1] = (unsigned char)(code >> 8 & 0xFF);
    p_cnfdata[2] = (unsigned char)(code >> 16 & 0xFF);
    p_cnfdata[3] = (unsigned char)(code >> 24 & 0xFF);
}

short QD_ReadSDO(unsigned short boardhdl, unsigned char node_no, unsigned char sdo_no,
                 unsigned short idx, unsigned short subidx, unsigned short *p_rxlen,
                 unsigned char *p_rxdat, unsigned char *p_cnfdata)
{
    sdo_object_t *o;
    size_t cap, n;
    (void)boardhdl; (void)sdo_no;

    pthread_mutex_lock(&g_lock);
    if (!g_known[node_no]) {
        pthread_mutex_unlock(&g_lock);
        if (p_rxlen)
            *p_rxlen = 0;
        return R_NOTFOUND;
    }
    o = find_object(node_no, idx, subidx);
    if (!o || o->nvals == 0) {
        pthread_mutex_unlock(&g_lock);
        if (p_rxlen)
            *p_rxlen = 0;
        put_abort(p_cnfdata, SDO_ABORT_NO_OBJECT);
        return R_ABORT;
    }
    cap = (p_rxlen && p_rxdat) ? *p_rxlen : 0;
    n = o->vals[0].len;
    if (n > cap)
        n = cap;
    if (n)
        memcpy(p_rxdat, o->vals[0].data, n);
    if (p_rxlen)
        *p_rxlen = (unsigned short)n;
    if (o->nvals > 1) {
        memmove(o->vals, o->vals + 1, (o->nvals - 1) * sizeof *o->vals);
        o->nvals--;
    }
    pthread_mutex_unlock(&g_lock);
    put_abort(p_cnfdata, 0);
    return R_OK;
}

short QD_WriteSDO(unsigned short boardhdl, int node_no, unsigned char sdo_no,
                  unsigned short idx, unsigned short subidx, unsigned short txlen,
                  unsigned char *p_txdata, unsigned char *p_cnfdata)
{
    sdo_object_t *o;
    (void)boardhdl; (void)sdo_no;

    if (node_no < 0 || node_no > 255)
        return R_NOTFOUND;
    pthread_mutex_lock(&g_lock);
    if (!g_known[node_no]) {
        pthread_mutex_unlock(&g_lock);
        return R_NOTFOUND;
    }
    o = find_object((unsigned char)node_no, idx, subidx);
    if (!o) {
        pthread_mutex_unlock(&g_lock);
        put_abort(p_cnfdata, SDO_ABORT_NO_OBJECT);
        return R_ABORT;
    }
    object_set(o, p_txdata, p_txdata ? txlen : 0);
    pthread_mutex_unlock(&g_lock);
    put_abort(p_cnfdata, 0);
    return R_OK;
}

static short set_state(unsigned char node_no, unsigned char value)
{
    sdo_object_t *o;
    short rc = R_OK;
    pthread_mutex_lock(&g_lock);
    if (!g_known[node_no]) {
        rc = R_NOTFOUND;
    } else {
        o = get_object(node_no, 0x2001, 6);
        if (!o || object_set(o, &value, 1) != 0)
            rc = R_ERR;
    }
    pthread_mutex_unlock(&g_lock);
    return rc;
}

short QD_SetOperational(unsigned short boardhdl, unsigned char node_no)
{
    (void)boardhdl;
    return set_state(node_no, 1);
}

short QD_SetPreOperational(unsigned short boardhdl, unsigned char node_no)
{
    (void)boardhdl;
    return set_state(node_no, 0);
}

short QD_DefineCallbacks(unsigned short boardhdl, cop_callback_t rxpdo, cop_callback_t emcy,
                         cop_callback_t netevent, cop_callback_t sync)
{
    int have_pdo, have_emcy;
    (void)boardhdl;

    pthread_mutex_lock(&g_lock);
    g_cb_rxpdo = rxpdo;
    g_cb_emcy = emcy;
    g_cb_netevent = netevent;
    g_cb_sync = sync;
    have_pdo = pdo_pending();
    have_emcy = emcy_pending();
    pthread_mutex_unlock(&g_lock);

    announce(rxpdo, have_pdo, emcy, have_emcy);
    return R_OK;
}

short QD_ReadPDOEx(unsigned short boardhdl, unsigned char *node_no, unsigned char *pdo_no,
                   unsigned char *rxlen, unsigned char *p_rxdat, double *TimeStamp)
{
    pdo_frame_t f;
    (void)boardhdl;

    pthread_mutex_lock(&g_lock);
    if (!pdo_pending()) {
        pthread_mutex_unlock(&g_lock);
        return R_EMPTY;
    }
    f = g_pdos[g_pdo_head++];
    if (g_pdo_head == g_pdo_count)
        g_pdo_head = g_pdo_count = 0;
    pthread_mutex_unlock(&g_lock);

    if (node_no)   *node_no = f.node;
    if (pdo_no)    *pdo_no = f.pdo_no;
    if (rxlen)     *rxlen = f.len;
    if (p_rxdat && f.len)
        memcpy(p_rxdat, f.data, f.len);
    if (TimeStamp) *TimeStamp = f.timestamp;
    return R_OK;
}

short QD_GetEmergencyObj(unsigned short boardhdl, unsigned char *node_no,
                         unsigned short *err_value, unsigned char *err_register,
                         unsigned char *p_err_data)
{
    emcy_frame_t f;
    (void)boardhdl;

    pthread_mutex_lock(&g_lock);
    if (!emcy_pending()) {
        pthread_mutex_unlock(&g_lock);
        return R_EMPTY;
    }
    f = g_emcys[g_emcy_head++];
    if (g_emcy_head == g_emcy_count)
        g_emcy_head = g_emcy_count = 0;
    pthread_mutex_unlock(&g_lock);

    if (node_no)      *node_no = f.node;
    if (err_value)    *err_value = f.err_value;
    if (err_register) *err_register = f.err_register;
    if (p_err_data)
        memcpy(p_err_data, f.data, MAX_EMCY);   /* unused bytes are zero */
    return R_OK;
}
