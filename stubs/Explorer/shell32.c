/* Stand-in for the Windows shell's shell32 and the data object that the shell hands a
 * context-menu handler: DragQueryFile over a drop handle of the selected paths, and a COM data
 * object (IUnknown and IDataObject) whose GetData gives that handle for CF_HDROP in
 * TYMED_HGLOBAL. A drop handle is its number, counted from 1, so that it fits the 32-bit hGlobal
 * of ShellHelper's STGMEDIUM; FORMATETC and STGMEDIUM have the layout Win32.cs gives them. */
#include <stdint.h>
#include <stdlib.h>
#include <string.h>

#define S_OK 0
#define E_NOINTERFACE ((int32_t) 0x80004002u)
#define E_NOTIMPL ((int32_t) 0x80004001u)
#define DV_E_FORMATETC ((int32_t) 0x80040064u)
#define CF_HDROP 15u
#define TYMED_HGLOBAL 1u

typedef struct {
    char **paths;
    unsigned count;
} Drop;

static Drop *drops;
static unsigned drop_count;

/* With index 0xFFFFFFFF: the number of paths; else the path's length, the path copied into
 * buffer when there is one (at most size - 1 characters). */
unsigned DragQueryFile(intptr_t handle, unsigned index, char *buffer, unsigned size)
{
    if (handle < 1 || (uintptr_t) handle > drop_count)
        return 0;
    Drop *drop = &drops[handle - 1];
    if (index == 0xFFFFFFFFu)
        return drop->count;
    if (index >= drop->count)
        return 0;
    unsigned length = (unsigned) strlen(drop->paths[index]);
    if (!buffer || size == 0)
        return length;
    if (length > size - 1)
        length = size - 1;
    memcpy(buffer, drop->paths[index], length);
    buffer[length] = 0;
    return length;
}

typedef struct { uint32_t data1; uint16_t data2, data3; uint8_t data4[8]; } Guid;
typedef struct { uint32_t cfFormat, ptd, dwAspect; int32_t lindex; uint32_t tymed; } FormatEtc;
typedef struct { uint32_t tymed, hGlobal, pUnkForRelease; } StgMedium;

typedef struct DataObject {
    void **vtable;
    int references;
    uint32_t drop;
} DataObject;

static const uint8_t ole_tail[8] = {0xC0, 0, 0, 0, 0, 0, 0, 0x46};

static int32_t QueryInterface(DataObject *self, const Guid *iid, void **out)
{
    /* IUnknown {00000000-...} and IDataObject {0000010E-...}, both ending C000-000000000046. */
    if ((iid->data1 == 0 || iid->data1 == 0x10E) && iid->data2 == 0 && iid->data3 == 0 && !memcmp(iid->data4, ole_tail, 8)) {
        self->references++;
        *out = self;
        return S_OK;
    }
    *out = NULL;
    return E_NOINTERFACE;
}

static uint32_t AddRef(DataObject *self)
{
    return ++self->references;
}

static uint32_t Release(DataObject *self)
{
    return --self->references;
}

static int32_t GetData(DataObject *self, const FormatEtc *format, StgMedium *medium)
{
    if (format->cfFormat != CF_HDROP || !(format->tymed & TYMED_HGLOBAL))
        return DV_E_FORMATETC;
    medium->tymed = TYMED_HGLOBAL;
    medium->hGlobal = self->drop;
    medium->pUnkForRelease = 0;
    return S_OK;
}

static int32_t NotImplemented(void)
{
    return E_NOTIMPL;
}

/* QueryInterface, AddRef, Release, then IDataObject's nine methods in their order. */
static void *data_object_vtable[] = {
    (void *) QueryInterface, (void *) AddRef, (void *) Release, (void *) GetData,
    (void *) NotImplemented, (void *) NotImplemented, (void *) NotImplemented, (void *) NotImplemented,
    (void *) NotImplemented, (void *) NotImplemented, (void *) NotImplemented, (void *) NotImplemented,
};

/* The shell's side: a new data object holding a drop of the paths, as Explorer hands its
 * selection to a handler's IShellExtInit.Initialize. */
void *ExplorerCreateDataObject(unsigned count, const char **paths)
{
    drops = realloc(drops, sizeof(Drop) * (drop_count + 1));
    Drop *drop = &drops[drop_count++];
    drop->count = count;
    drop->paths = malloc(sizeof(char *) * (count ? count : 1));
    for (unsigned i = 0; i < count; i++)
        drop->paths[i] = strdup(paths[i]);
    DataObject *object = malloc(sizeof(DataObject));
    object->vtable = data_object_vtable;
    object->references = 1;
    object->drop = drop_count;
    return object;
}
