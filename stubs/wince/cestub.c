/*
 * Stand-in for the Windows CE system libraries coredll.dll, ole32.dll and oleaut32.dll, as the
 * InTheHand library (001_InTheHand/src) calls them through DllImport on Linux. Built as
 * libcestub.so; the three DLL names are small files that load it (shim.c), so all of them share
 * this one state.
 *
 * The library keeps pointers in 32 bits, so every address it gets (memory, BSTRs, objects) comes
 * from one area mapped below 2^31.  Classes: one in-process class, "CeStub.Value", with IUnknown
 * and an int Value property that can be set and read.
 */
#define _GNU_SOURCE
#include <pthread.h>
#include <stdint.h>
#include <string.h>
#include <sys/mman.h>

#ifndef MAP_FIXED_NOREPLACE
#define MAP_FIXED_NOREPLACE 0x100000
#endif

#define EXPORT __attribute__((visibility("default")))

#define S_OK                 0
#define E_NOINTERFACE        ((int32_t)0x80004002)
#define E_POINTER            ((int32_t)0x80004003)
#define DISP_E_TYPEMISMATCH  ((int32_t)0x80020005)
#define DISP_E_BADPARAMCOUNT ((int32_t)0x8002000E)
#define DISP_E_BADCALLEE     ((int32_t)0x80020010)
#define REGDB_E_CLASSNOTREG  ((int32_t)0x80040154)
#define CO_E_CLASSSTRING     ((int32_t)0x800401F3)

#define LMEM_MOVEABLE 0x02
#define LMEM_ZEROINIT 0x40
#define CLSCTX_INPROC_SERVER 1
#define VT_I4 3

/* ---- memory: a first-fit heap in an area below 2^31 ---- */

#define ARENA_SIZE (64u << 20)
#define BLOCK_USED 0xB10C0001u

/* 16 bytes before each block: its room, whether it is in use, and the size last asked for */
struct block { uint32_t size; uint32_t used; uint32_t asked; uint32_t pad; };

static uint8_t *arena, *arena_top, *arena_end;
static pthread_mutex_t heap_lock = PTHREAD_MUTEX_INITIALIZER;

static void map_arena(void)
{
    /* Below 0x40000000: Mono puts its 32-bit JIT code above that. The kernel may take the fixed
       flag as a mere hint, so the address got is checked. */
    static const uintptr_t hints[] = { 0x10000000, 0x20000000, 0x30000000, 0x08000000 };
    for (unsigned i = 0; i < sizeof hints / sizeof hints[0] && !arena; i++) {
        void *p = mmap((void *)hints[i], ARENA_SIZE, PROT_READ | PROT_WRITE,
                       MAP_PRIVATE | MAP_ANONYMOUS | MAP_FIXED_NOREPLACE, -1, 0);
        if (p == MAP_FAILED)
            continue;
        if (p == (void *)hints[i])
            arena = p;
        else
            munmap(p, ARENA_SIZE);
    }
#ifdef MAP_32BIT
    if (!arena) {
        void *p = mmap(0, ARENA_SIZE, PROT_READ | PROT_WRITE, MAP_PRIVATE | MAP_ANONYMOUS | MAP_32BIT, -1, 0);
        if (p != MAP_FAILED && (uintptr_t)p + ARENA_SIZE <= 0x80000000u)
            arena = p;
        else if (p != MAP_FAILED)
            munmap(p, ARENA_SIZE);
    }
#endif
    if (arena) {
        arena_top = arena;
        arena_end = arena + ARENA_SIZE;
    }
}

static struct block *header(void *p)
{
    uint8_t *b = p;
    if (!arena || b < arena + sizeof(struct block) || b >= arena_top || ((uintptr_t)b & 15))
        return 0;
    struct block *h = (struct block *)(b - sizeof(struct block));
    return h->used == BLOCK_USED ? h : 0;
}

/* Joins the free blocks that follow h to it; a free run that reaches the top goes back to the
   unused space. Called with the lock held. */
static void join(struct block *h)
{
    uint8_t *next = (uint8_t *)(h + 1) + h->size;
    while (next < arena_top && ((struct block *)next)->used != BLOCK_USED) {
        h->size += sizeof(struct block) + ((struct block *)next)->size;
        next = (uint8_t *)(h + 1) + h->size;
    }
    if (next == arena_top)
        arena_top = (uint8_t *)h;
}

static void *heap_alloc(uint32_t n, int zero)
{
    static pthread_once_t once = PTHREAD_ONCE_INIT;
    pthread_once(&once, map_arena);
    if (!arena || n > ARENA_SIZE)
        return 0;
    uint32_t need = n ? (n + 15) & ~15u : 16;
    void *r = 0;
    pthread_mutex_lock(&heap_lock);
    uint8_t *b = arena;
    for (; b < arena_top; b += sizeof(struct block) + ((struct block *)b)->size) {
        struct block *h = (struct block *)b;
        if (h->used == BLOCK_USED)
            continue;
        join(h);
        if (b >= arena_top || h->size < need)
            continue;
        if (h->size >= need + 2 * sizeof(struct block)) {    /* split off the rest */
            struct block *rest = (struct block *)(b + sizeof(struct block) + need);
            rest->size = h->size - need - sizeof(struct block);
            rest->used = 0;
            h->size = need;
        }
        break;
    }
    if (b >= arena_top && (size_t)(arena_end - arena_top) >= sizeof(struct block) + need) {
        b = arena_top;
        ((struct block *)b)->size = need;
        arena_top += sizeof(struct block) + need;
    }
    if (b < arena_top) {
        ((struct block *)b)->used = BLOCK_USED;
        ((struct block *)b)->asked = n;
        r = b + sizeof(struct block);
        if (zero)
            memset(r, 0, need);
    }
    pthread_mutex_unlock(&heap_lock);
    return r;
}

static int heap_free(void *p)
{
    pthread_mutex_lock(&heap_lock);
    struct block *h = header(p);
    if (h) {
        h->used = 0;
        join(h);
    }
    pthread_mutex_unlock(&heap_lock);
    return h != 0;
}

static void *heap_realloc(void *p, uint32_t n, int zero, int move)
{
    pthread_mutex_lock(&heap_lock);
    struct block *h = header(p);
    uint32_t asked = h ? h->asked : 0;
    int in_place = h && n <= h->size;
    if (in_place) {
        if (zero && n > asked)
            memset((uint8_t *)p + asked, 0, n - asked);
        h->asked = n;
    }
    pthread_mutex_unlock(&heap_lock);
    if (!h || in_place || !move)
        return in_place ? p : 0;
    void *r = heap_alloc(n, zero);
    if (r) {
        memcpy(r, p, asked);
        heap_free(p);
    }
    return r;
}

/* coredll.dll: LocalAlloc, LocalFree, LocalReAlloc. A fixed block that cannot grow in place is
   moved only with LMEM_MOVEABLE; without it LocalReAlloc fails and the block stays. */
EXPORT void *LocalAlloc(uint32_t flags, int32_t n)
{
    return n < 0 ? 0 : heap_alloc((uint32_t)n, flags & LMEM_ZEROINIT);
}

EXPORT void *LocalFree(void *p)
{
    return heap_free(p) ? 0 : p;
}

EXPORT void *LocalReAlloc(void *p, int32_t n, int32_t flags)
{
    return n < 0 ? 0 : heap_realloc(p, (uint32_t)n, flags & LMEM_ZEROINIT, flags & LMEM_MOVEABLE);
}

/* CoTaskMemAlloc, CoTaskMemFree, CoTaskMemRealloc (imported from oleaut32.dll) */
EXPORT void *CoTaskMemAlloc(int32_t n)
{
    return n < 0 ? 0 : heap_alloc((uint32_t)n, 0);
}

EXPORT void CoTaskMemFree(void *p)
{
    if (p)
        heap_free(p);
}

EXPORT void *CoTaskMemRealloc(void *p, int32_t n)
{
    if (!p)
        return CoTaskMemAlloc(n);
    if (n <= 0) {
        heap_free(p);
        return 0;
    }
    return heap_realloc(p, (uint32_t)n, 0, 1);
}

/* ---- BSTR: a 32-bit byte count, the UTF-16 characters, a 16-bit NUL; the pointer is to the
   characters. The DllImport hands SysAllocString the string as UTF-8. ---- */

EXPORT uint16_t *SysAllocString(const char *utf8)
{
    if (!utf8)
        return 0;
    const unsigned char *s = (const unsigned char *)utf8;
    size_t len = strlen(utf8);
    /* at most one UTF-16 unit per input byte */
    uint8_t *b = heap_alloc((uint32_t)(4 + 2 * len + 2), 0);
    if (!b)
        return 0;
    uint16_t *out = (uint16_t *)(b + 4), *o = out;
    while (*s) {
        uint32_t c = *s++;
        int more = c >= 0xF0 ? 3 : c >= 0xE0 ? 2 : c >= 0xC0 ? 1 : 0;
        if (more)
            c &= 0x3F >> more;
        else if (c >= 0x80)
            c = 0xFFFD;                       /* stray continuation byte */
        for (; more && (*s & 0xC0) == 0x80; more--)
            c = (c << 6) | (*s++ & 0x3F);
        if (more)
            c = 0xFFFD;                       /* cut-off sequence */
        if (c >= 0x10000) {
            c -= 0x10000;
            *o++ = (uint16_t)(0xD800 | (c >> 10));
            *o++ = (uint16_t)(0xDC00 | (c & 0x3FF));
        } else
            *o++ = (uint16_t)c;
    }
    *o = 0;
    *(uint32_t *)b = (uint32_t)((o - out) * 2);
    return out;
}

EXPORT int32_t SysFreeString(uint16_t *bstr)
{
    if (bstr)
        heap_free((uint8_t *)bstr - 4);
    return 0;
}

EXPORT int32_t SysStringLen(uint16_t *bstr)
{
    return bstr ? (int32_t)(*(uint32_t *)((uint8_t *)bstr - 4) / 2) : 0;
}

/* ---- classes and objects ---- */

typedef struct { uint32_t d1; uint16_t d2, d3; uint8_t d4[8]; } GUID;

/* Every method has the one form DispCallFunc calls: the object, then the argument count, types
   and VARIANT pointers. A VARIANT's value is at offset 8. */
struct object;
typedef int32_t (*method)(struct object *self, int32_t n, const int32_t *vt, uint8_t *const *args);

#define OBJECT_MAGIC 0x0B1EC7u

struct object { const method *vtbl; uint32_t magic; int32_t refs; int32_t value; };

static const GUID IID_IUnknown = { 0x00000000, 0x0000, 0x0000, { 0xC0, 0, 0, 0, 0, 0, 0, 0x46 } };
static const GUID IID_IValue = { 0x6E1B2C3E, 0x4A5F, 0x4E60, { 0x8A, 0x71, 0x92, 0xB3, 0xC4, 0xD5, 0xE6, 0xF7 } };
static const GUID CLSID_Value = { 0x6E1B2C3D, 0x4A5F, 0x4E60, { 0x8A, 0x71, 0x92, 0xB3, 0xC4, 0xD5, 0xE6, 0xF7 } };

/* A pointer the library passed in a VT_I4 argument: 32 bits, zero-extended. */
static void *arg_pointer(uint8_t *const *args, int i)
{
    return (void *)(uintptr_t)*(const uint32_t *)(args[i] + 8);
}

static int32_t add_ref(struct object *self, int32_t n, const int32_t *vt, uint8_t *const *args)
{
    return __atomic_add_fetch(&self->refs, 1, __ATOMIC_SEQ_CST);
}

static int32_t release(struct object *self, int32_t n, const int32_t *vt, uint8_t *const *args)
{
    int32_t left = __atomic_sub_fetch(&self->refs, 1, __ATOMIC_SEQ_CST);
    if (left == 0) {
        self->magic = 0;
        heap_free(self);
    }
    return left;
}

static int supports(const GUID *iid)
{
    return !memcmp(iid, &IID_IUnknown, sizeof(GUID)) || !memcmp(iid, &IID_IValue, sizeof(GUID));
}

/* QueryInterface(IID *iid, 4-byte out slot) */
static int32_t query_interface(struct object *self, int32_t n, const int32_t *vt, uint8_t *const *args)
{
    if (n < 2)
        return DISP_E_BADPARAMCOUNT;
    uint32_t *out = arg_pointer(args, 1);
    if (!supports(arg_pointer(args, 0))) {
        *out = 0;
        return E_NOINTERFACE;
    }
    add_ref(self, 0, 0, 0);
    *out = (uint32_t)(uintptr_t)self;
    return S_OK;
}

/* get_Value(int *out) */
static int32_t get_value(struct object *self, int32_t n, const int32_t *vt, uint8_t *const *args)
{
    if (n < 1)
        return DISP_E_BADPARAMCOUNT;
    *(int32_t *)arg_pointer(args, 0) = self->value;
    return S_OK;
}

/* put_Value(int value) */
static int32_t put_value(struct object *self, int32_t n, const int32_t *vt, uint8_t *const *args)
{
    if (n < 1)
        return DISP_E_BADPARAMCOUNT;
    if (vt[0] != VT_I4)
        return DISP_E_TYPEMISMATCH;
    self->value = *(const int32_t *)(args[0] + 8);
    return S_OK;
}

/* IValue: IUnknown's three slots, then Value's getter (offset 12) and setter (offset 16). */
static const method value_vtbl[] = { query_interface, add_ref, release, get_value, put_value };

static const struct { const char *progid; const GUID *clsid; const method *vtbl; int slots; } classes[] = {
    { "CeStub.Value", &CLSID_Value, value_vtbl, sizeof value_vtbl / sizeof value_vtbl[0] },
};
#define CLASS_COUNT ((int)(sizeof classes / sizeof classes[0]))

static int class_slots(const method *vtbl)
{
    for (int i = 0; i < CLASS_COUNT; i++)
        if (classes[i].vtbl == vtbl)
            return classes[i].slots;
    return 0;
}

/* ole32.dll: CLSIDFromProgID takes the name as UTF-16. */
EXPORT int32_t CLSIDFromProgID(const uint16_t *progid, GUID *clsid)
{
    for (int i = 0; progid && i < CLASS_COUNT; i++) {
        const char *name = classes[i].progid;
        int k = 0;
        while (name[k] && progid[k] == (unsigned char)name[k])
            k++;
        if (!name[k] && !progid[k]) {
            *clsid = *classes[i].clsid;
            return S_OK;
        }
    }
    return CO_E_CLASSSTRING;
}

EXPORT int32_t CoCreateInstance(const GUID *clsid, void *outer, int32_t context, const GUID *iid, void **ppv)
{
    *ppv = 0;
    for (int i = 0; i < CLASS_COUNT; i++) {
        if (memcmp(clsid, classes[i].clsid, sizeof(GUID)) || !(context & CLSCTX_INPROC_SERVER))
            continue;
        if (!supports(iid))
            return E_NOINTERFACE;
        struct object *o = heap_alloc(sizeof(struct object), 1);
        if (!o)
            return (int32_t)0x8007000E;       /* E_OUTOFMEMORY */
        o->vtbl = classes[i].vtbl;
        o->magic = OBJECT_MAGIC;
        o->refs = 1;
        *ppv = o;
        return S_OK;
    }
    return REGDB_E_CLASSNOTREG;
}

/* oleaut32.dll: DispCallFunc calls slot oVft / 4 of an object made here and puts the slot's
   int result, as VT_I4, at offset 8 of the result VARIANT. */
EXPORT int32_t DispCallFunc(void *instance, int32_t oVft, int32_t callconv, int32_t vtReturn,
                            int32_t count, const int32_t *types, uint8_t *const *args, uint8_t *result)
{
    struct object *o = instance;
    pthread_mutex_lock(&heap_lock);
    int live = header(o) && o->magic == OBJECT_MAGIC;
    pthread_mutex_unlock(&heap_lock);
    if (!live)
        return E_POINTER;
    if (oVft < 0 || oVft % 4 || oVft / 4 >= class_slots(o->vtbl))
        return DISP_E_BADCALLEE;
    int32_t r = o->vtbl[oVft / 4](o, count, types, args);
    memset(result, 0, 16);
    *(int16_t *)result = (int16_t)vtReturn;
    *(int32_t *)(result + 8) = r;
    return S_OK;
}
