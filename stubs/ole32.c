/* Stand-in for the native MaxExchEvents COM component (the synchronization server's events
 * component) and for the one piece of COM activation that Mono calls, ole32!CoCreateInstance.
 * Built by the build as stubs/bin/libole32.so; Mono finds it through LD_LIBRARY_PATH. Interface
 * pointers use the COM binary layout: the first word of every interface points to its vtable;
 * calls use the C calling convention, as Mono does for COM on Linux. */
#include <pthread.h>
#include <stddef.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

typedef int32_t HRESULT;
typedef uint16_t *BSTR; /* UTF-16 */
typedef struct { uint32_t a; uint16_t b, c; uint8_t d[8]; } GUID;
typedef struct { void **vt; } Itf; /* any COM interface */
typedef HRESULT (*QueryInterfaceFn)(Itf *, const GUID *, Itf **);
typedef uint32_t (*RefFn)(Itf *);

#define E_NOTIMPL ((HRESULT)0x80004001)
#define E_NOINTERFACE ((HRESULT)0x80004002)
#define E_POINTER ((HRESULT)0x80004003)
#define E_OUTOFMEMORY ((HRESULT)0x8007000E)
#define REGDB_E_CLASSNOTREG ((HRESULT)0x80040154)
#define CONNECT_E_NOCONNECTION ((HRESULT)0x80040200)
#define CONNECT_E_CANNOTCONNECT ((HRESULT)0x80040202)

static const GUID IID_IUnknown = {0x00000000, 0, 0, {0xC0, 0, 0, 0, 0, 0, 0, 0x46}};
static const GUID IID_IDispatch = {0x00020400, 0, 0, {0xC0, 0, 0, 0, 0, 0, 0, 0x46}};
static const GUID IID_ICPContainer = {0xB196B284, 0xBAB4, 0x101A, {0xB6, 0x9C, 0x00, 0xAA, 0x00, 0x34, 0x1D, 0x07}};
static const GUID IID_IConnectionPoint = {0xB196B286, 0xBAB4, 0x101A, {0xB6, 0x9C, 0x00, 0xAA, 0x00, 0x34, 0x1D, 0x07}};
static const GUID CLSID_MaxExchEvents = {0x9CD7588B, 0x936D, 0x40D2, {0xAF, 0xF6, 0x33, 0x16, 0xC4, 0xCF, 0x4A, 0x55}};
static const GUID IID_IMaxExchRaiseEvents = {0xF8BEF04F, 0xA1C7, 0x4B84, {0x80, 0x39, 0xFE, 0xB9, 0x5C, 0x0F, 0xCD, 0x79}};
static const GUID IID_IMaxExchEvents = {0x5DCF9B37, 0xA641, 0x4F96, {0x95, 0x4C, 0xEA, 0x23, 0xE1, 0x2B, 0xE6, 0xB6}};

static int same(const GUID *x, const GUID *y) { return memcmp(x, y, sizeof(GUID)) == 0; }
static void trace(const char *what) { const char *t = getenv("COMSTUB_TRACE"); if (t && *t) fprintf(stderr, "[stub] %s\n", what); }

/* BSTR in the layout Mono 6.8 uses on Linux (its default COM provider): malloc'ed block, 4-byte
 * byte-length prefix, UTF-16 text, 2-byte terminator; Mono frees an [out] BSTR with
 * free(p - 4). (Newer Mono sources use a pointer-sized prefix instead.) */
static BSTR bstr_alloc(const uint16_t *s, uint32_t n) {
    char *base = malloc(4 + 2 * (size_t)n + 2);
    if (!base) return NULL;
    BSTR b = (BSTR)(base + 4);
    ((uint32_t *)b)[-1] = 2 * n;
    if (s) memcpy(b, s, 2 * (size_t)n);
    b[n] = 0;
    return b;
}
static uint32_t bstr_len(BSTR b) { return b ? ((uint32_t *)b)[-1] / 2 : 0; }

/* Connections are process-wide, like a single server object that every instance shares, so
 * RaiseEvent_X on any instance reaches every advised sink. */
typedef struct { uint32_t cookie; Itf *sink; } Conn;
static Conn conns[256];
static int nconns;
static uint32_t last_cookie;
static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;

/* One allocation holds the component (IMaxExchRaiseEvents + IConnectionPointContainer) and its one
 * connection point; each interface is a vtable pointer inside it, all sharing one reference count. */
typedef struct { void **raise, **cpc, **cp; int refs; } Obj;
static void *raise_vt[14], *cpc_vt[5], *cp_vt[8];

static Obj *obj_of(Itf *i) {
    size_t off = i->vt == raise_vt ? offsetof(Obj, raise) : i->vt == cpc_vt ? offsetof(Obj, cpc) : offsetof(Obj, cp);
    return (Obj *)((char *)i - off);
}
static uint32_t AddRef(Itf *i) { return __sync_add_and_fetch(&obj_of(i)->refs, 1); }
static uint32_t Release(Itf *i) {
    Obj *o = obj_of(i);
    int n = __sync_sub_and_fetch(&o->refs, 1);
    if (n == 0) { trace("object freed"); free(o); }
    return n;
}
static HRESULT QueryInterface(Itf *i, const GUID *iid, Itf **out) {
    Obj *o = obj_of(i);
    if (!out) return E_POINTER;
    *out = NULL;
    if (i->vt == cp_vt) { /* the connection point is a COM object of its own (own IUnknown identity) */
        if (same(iid, &IID_IUnknown) || same(iid, &IID_IConnectionPoint)) *out = i;
        else return E_NOINTERFACE;
    } else if (same(iid, &IID_IUnknown) || same(iid, &IID_IDispatch) || same(iid, &IID_IMaxExchRaiseEvents)) *out = (Itf *)&o->raise;
    else if (same(iid, &IID_ICPContainer)) *out = (Itf *)&o->cpc;
    else return E_NOINTERFACE;
    AddRef(*out);
    return 0;
}
static HRESULT NotImpl(void) { return E_NOTIMPL; }

/* ---- broadcasting to the sinks: IMaxExchEvents methods sit after the 7 IUnknown/IDispatch slots */
enum { EV_STATUS = 7, EV_STATE, EV_PROGRESS, EV_SITEINFO, EV_OPENMSG, EV_CLOSEMSG };
typedef HRESULT (*EvStr)(Itf *, BSTR);
typedef HRESULT (*EvInt)(Itf *, int32_t);
typedef HRESULT (*EvSite)(Itf *, BSTR, BSTR, int32_t, int32_t);
typedef HRESULT (*EvMsg)(Itf *, BSTR, int32_t, int32_t, int32_t);

/* Snapshot the sinks (AddRef'ed) so a handler may Advise/Unadvise while events are delivered. */
static int snapshot(Itf **out) {
    pthread_mutex_lock(&lock);
    int n = nconns;
    for (int k = 0; k < n; k++) { out[k] = conns[k].sink; ((RefFn)out[k]->vt[1])(out[k]); }
    pthread_mutex_unlock(&lock);
    return n;
}
#define BROADCAST(CALL)                                      \
    Itf *sinks[256];                                         \
    int n = snapshot(sinks);                                 \
    for (int k = 0; k < n; k++) {                            \
        Itf *s = sinks[k];                                   \
        CALL;                                                \
        ((RefFn)s->vt[2])(s);                                \
    }                                                        \
    return 0

static HRESULT R_Status(Itf *i, int32_t id, BSTR t) { trace("RaiseEvent_Status"); BROADCAST(((EvStr)s->vt[EV_STATUS])(s, t)); }
static HRESULT R_State(Itf *i, int32_t id, int32_t v) { trace("RaiseEvent_CurrentState"); BROADCAST(((EvInt)s->vt[EV_STATE])(s, v)); }
static HRESULT R_Progress(Itf *i, int32_t id, int32_t v) { BROADCAST(((EvInt)s->vt[EV_PROGRESS])(s, v)); }
static HRESULT R_SiteInfo(Itf *i, int32_t id, BSTR ab, BSTR site, int32_t sid, int32_t pkt) { BROADCAST(((EvSite)s->vt[EV_SITEINFO])(s, ab, site, sid, pkt)); }
static HRESULT R_OpenMsg(Itf *i, int32_t id, BSTR m, int32_t b, int32_t ic, int32_t d) { BROADCAST(((EvMsg)s->vt[EV_OPENMSG])(s, m, b, ic, d)); }
static HRESULT R_CloseMsg(Itf *i, int32_t id, int32_t b) { BROADCAST(((EvInt)s->vt[EV_CLOSEMSG])(s, b)); }

/* Encrypt: every UTF-16 unit XOR-ed with a repeating key, written as 4 upper-case hex digits.
 * Reversible: parse the hex and XOR again. */
static HRESULT Encrypt(Itf *i, BSTR in, BSTR *out) {
    static const char key[] = "MaxExch";
    static const char hex[] = "0123456789ABCDEF";
    trace("Encrypt");
    if (!out) return E_POINTER;
    uint32_t n = bstr_len(in);
    BSTR r = bstr_alloc(NULL, 4 * n);
    if (!r) return E_OUTOFMEMORY;
    for (uint32_t k = 0; k < n; k++) {
        uint16_t v = in[k] ^ (uint16_t)key[k % (sizeof key - 1)];
        for (int d = 0; d < 4; d++) r[4 * k + d] = hex[(v >> (12 - 4 * d)) & 0xF];
    }
    *out = r;
    return 0;
}

/* ---- IConnectionPointContainer / IConnectionPoint */
static HRESULT FindConnectionPoint(Itf *i, const GUID *iid, Itf **cp) {
    trace("IConnectionPointContainer::FindConnectionPoint");
    if (!cp) return E_POINTER;
    *cp = NULL;
    if (!same(iid, &IID_IMaxExchEvents)) return CONNECT_E_NOCONNECTION;
    *cp = (Itf *)&obj_of(i)->cp;
    AddRef(*cp);
    return 0;
}
static HRESULT GetConnectionInterface(Itf *i, GUID *iid) { *iid = IID_IMaxExchEvents; return 0; }
static HRESULT GetConnectionPointContainer(Itf *i, Itf **c) { *c = (Itf *)&obj_of(i)->cpc; AddRef(*c); return 0; }
static HRESULT Advise(Itf *i, Itf *unk, uint32_t *cookie) {
    Itf *sink = NULL;
    trace("IConnectionPoint::Advise");
    if (!unk || !cookie) return E_POINTER;
    if (((QueryInterfaceFn)unk->vt[0])(unk, &IID_IMaxExchEvents, &sink) < 0) return CONNECT_E_CANNOTCONNECT;
    pthread_mutex_lock(&lock);
    if (nconns == 256) { pthread_mutex_unlock(&lock); ((RefFn)sink->vt[2])(sink); return CONNECT_E_CANNOTCONNECT; }
    conns[nconns].cookie = *cookie = ++last_cookie;
    conns[nconns++].sink = sink; /* keeps the reference QueryInterface gave */
    pthread_mutex_unlock(&lock);
    return 0;
}
static HRESULT Unadvise(Itf *i, uint32_t cookie) {
    Itf *sink = NULL;
    trace("IConnectionPoint::Unadvise");
    pthread_mutex_lock(&lock);
    for (int k = 0; k < nconns; k++)
        if (conns[k].cookie == cookie) { sink = conns[k].sink; conns[k] = conns[--nconns]; break; }
    pthread_mutex_unlock(&lock);
    if (!sink) return CONNECT_E_NOCONNECTION;
    ((RefFn)sink->vt[2])(sink);
    return 0;
}

static void *raise_vt[14] = {QueryInterface, AddRef, Release, NotImpl, NotImpl, NotImpl, NotImpl,
                             R_Status, R_State, R_Progress, R_SiteInfo, R_OpenMsg, R_CloseMsg, Encrypt};
static void *cpc_vt[5] = {QueryInterface, AddRef, Release, NotImpl, FindConnectionPoint};
static void *cp_vt[8] = {QueryInterface, AddRef, Release, GetConnectionInterface, GetConnectionPointContainer,
                         Advise, Unadvise, NotImpl};

/* ---- the activation stand-in: what Mono's System.__ComObject calls for `new` on a [ComImport] class */
HRESULT CoCreateInstance(const GUID *clsid, Itf *outer, uint32_t ctx, const GUID *iid, Itf **out) {
    trace("CoCreateInstance");
    if (!out) return E_POINTER;
    *out = NULL;
    if (!same(clsid, &CLSID_MaxExchEvents)) return REGDB_E_CLASSNOTREG;
    Obj *o = calloc(1, sizeof *o);
    if (!o) return E_OUTOFMEMORY;
    o->raise = raise_vt; o->cpc = cpc_vt; o->cp = cp_vt; o->refs = 1;
    HRESULT hr = QueryInterface((Itf *)&o->raise, iid, out);
    Release((Itf *)&o->raise);
    return hr;
}
