/*
 * Stand-in for the Windows OLE Automation library (oleaut32.dll) on Linux/Mono.
 * Only OleSavePictureFile is provided, the one export the copy program calls
 * (thumbnail preview): it asks the picture for IPicture and lets IPicture::SaveAsFile
 * write into a small IStream over the file. Built as liboleaut32.so beside the program,
 * where Mono finds it for DllImport("oleaut32.dll").
 */
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

typedef int32_t HRESULT;
typedef uint32_t ULONG;
typedef uint16_t WCHAR;
typedef WCHAR *BSTR;

typedef struct { uint32_t d1; uint16_t d2; uint16_t d3; uint8_t d4[8]; } GUID;

#define S_OK ((HRESULT)0)
#define E_NOTIMPL ((HRESULT)0x80004001)
#define E_NOINTERFACE ((HRESULT)0x80004002)
#define E_POINTER ((HRESULT)0x80004003)
#define E_INVALIDARG ((HRESULT)0x80070057)
#define E_OUTOFMEMORY ((HRESULT)0x8007000E)
#define STG_E_REVERTED ((HRESULT)0x80030102)
#define STG_E_WRITEFAULT ((HRESULT)0x8003001D)
#define STG_E_SEEKERROR ((HRESULT)0x80030019)
#define CTL_E_PATHFILEACCESSERROR ((HRESULT)0x800A004B)

static const GUID IID_IUnknown = {0x00000000, 0x0000, 0x0000, {0xC0, 0, 0, 0, 0, 0, 0, 0x46}};
static const GUID IID_ISequentialStream = {0x0C733A30, 0x2A1C, 0x11CE, {0xAD, 0xE5, 0x00, 0xAA, 0x00, 0x44, 0x77, 0x3D}};
static const GUID IID_IStream = {0x0000000C, 0x0000, 0x0000, {0xC0, 0, 0, 0, 0, 0, 0, 0x46}};
static const GUID IID_IPicture = {0x7BF80980, 0xBF32, 0x101A, {0x8B, 0xBB, 0x00, 0xAA, 0x00, 0x30, 0x0C, 0xAB}};

/* IUnknown part of any COM object: the first word is the vtable. */
typedef struct IUnknownVtbl {
    HRESULT (*QueryInterface)(void *self, const GUID *riid, void **ppv);
    ULONG (*AddRef)(void *self);
    ULONG (*Release)(void *self);
} IUnknownVtbl;

/* IPicture vtable up to SaveAsFile (the slots before it are not called here). */
typedef struct IPictureVtbl {
    IUnknownVtbl unk;
    void *get_Handle, *get_hPal, *get_Type, *get_Width, *get_Height, *Render, *set_hPal,
         *get_CurDC, *SelectPicture, *get_KeepOriginalFormat, *put_KeepOriginalFormat,
         *PictureChanged;
    HRESULT (*SaveAsFile)(void *self, void *stream, int32_t fSaveMemCopy, int32_t *pcbSize);
} IPictureVtbl;

/* The file stream handed to SaveAsFile: IUnknown, ISequentialStream, IStream. */
typedef struct FileStream FileStream;
typedef struct IStreamVtbl {
    HRESULT (*QueryInterface)(FileStream *self, const GUID *riid, void **ppv);
    ULONG (*AddRef)(FileStream *self);
    ULONG (*Release)(FileStream *self);
    HRESULT (*Read)(FileStream *self, void *pv, ULONG cb, ULONG *pcbRead);
    HRESULT (*Write)(FileStream *self, const void *pv, ULONG cb, ULONG *pcbWritten);
    HRESULT (*Seek)(FileStream *self, int64_t move, uint32_t origin, uint64_t *newPos);
    HRESULT (*SetSize)(FileStream *self, uint64_t size);
    HRESULT (*CopyTo)(FileStream *self, void *pstm, uint64_t cb, uint64_t *pcbRead, uint64_t *pcbWritten);
    HRESULT (*Commit)(FileStream *self, uint32_t flags);
    HRESULT (*Revert)(FileStream *self);
    HRESULT (*LockRegion)(FileStream *self, uint64_t offset, uint64_t cb, uint32_t type);
    HRESULT (*UnlockRegion)(FileStream *self, uint64_t offset, uint64_t cb, uint32_t type);
    HRESULT (*Stat)(FileStream *self, void *statstg, uint32_t flags);
    HRESULT (*Clone)(FileStream *self, void **ppstm);
} IStreamVtbl;

struct FileStream {
    const IStreamVtbl *vtbl;
    volatile ULONG refs;
    FILE *file; /* NULL once OleSavePictureFile has closed the file */
};

static int same_guid(const GUID *a, const GUID *b) { return memcmp(a, b, sizeof(GUID)) == 0; }

static HRESULT fs_QueryInterface(FileStream *self, const GUID *riid, void **ppv)
{
    if (ppv == NULL) return E_POINTER;
    if (riid != NULL && (same_guid(riid, &IID_IUnknown) || same_guid(riid, &IID_ISequentialStream) ||
                         same_guid(riid, &IID_IStream))) {
        __atomic_add_fetch(&self->refs, 1, __ATOMIC_SEQ_CST);
        *ppv = self;
        return S_OK;
    }
    *ppv = NULL;
    return E_NOINTERFACE;
}

static ULONG fs_AddRef(FileStream *self) { return __atomic_add_fetch(&self->refs, 1, __ATOMIC_SEQ_CST); }

/* The object is freed at its last Release only: managed code may hold it longer than the call. */
static ULONG fs_Release(FileStream *self)
{
    ULONG left = __atomic_sub_fetch(&self->refs, 1, __ATOMIC_SEQ_CST);
    if (left == 0) {
        if (self->file != NULL) fclose(self->file);
        free(self);
    }
    return left;
}

static HRESULT fs_Read(FileStream *self, void *pv, ULONG cb, ULONG *pcbRead)
{
    (void)self; (void)pv; (void)cb; (void)pcbRead;
    return E_NOTIMPL;
}

static HRESULT fs_Write(FileStream *self, const void *pv, ULONG cb, ULONG *pcbWritten)
{
    size_t done;
    if (pcbWritten != NULL) *pcbWritten = 0;
    if (self->file == NULL) return STG_E_REVERTED;
    if (pv == NULL && cb > 0) return E_POINTER;
    done = cb > 0 ? fwrite(pv, 1, cb, self->file) : 0;
    if (pcbWritten != NULL) *pcbWritten = (ULONG)done;
    return done == cb ? S_OK : STG_E_WRITEFAULT;
}

static HRESULT fs_Seek(FileStream *self, int64_t move, uint32_t origin, uint64_t *newPos)
{
    int whence = origin == 0 ? SEEK_SET : origin == 1 ? SEEK_CUR : origin == 2 ? SEEK_END : -1;
    long pos;
    if (self->file == NULL) return STG_E_REVERTED;
    if (whence < 0) return E_INVALIDARG;
    if (fseek(self->file, (long)move, whence) != 0 || (pos = ftell(self->file)) < 0) return STG_E_SEEKERROR;
    if (newPos != NULL) *newPos = (uint64_t)pos;
    return S_OK;
}

static HRESULT fs_Commit(FileStream *self, uint32_t flags)
{
    (void)flags;
    if (self->file == NULL) return STG_E_REVERTED;
    return fflush(self->file) == 0 ? S_OK : STG_E_WRITEFAULT;
}

static HRESULT fs_SetSize(FileStream *self, uint64_t size) { (void)self; (void)size; return E_NOTIMPL; }
static HRESULT fs_CopyTo(FileStream *self, void *pstm, uint64_t cb, uint64_t *r, uint64_t *w)
{ (void)self; (void)pstm; (void)cb; (void)r; (void)w; return E_NOTIMPL; }
static HRESULT fs_Revert(FileStream *self) { (void)self; return E_NOTIMPL; }
static HRESULT fs_LockRegion(FileStream *self, uint64_t o, uint64_t cb, uint32_t t)
{ (void)self; (void)o; (void)cb; (void)t; return E_NOTIMPL; }
static HRESULT fs_UnlockRegion(FileStream *self, uint64_t o, uint64_t cb, uint32_t t)
{ (void)self; (void)o; (void)cb; (void)t; return E_NOTIMPL; }
static HRESULT fs_Stat(FileStream *self, void *statstg, uint32_t flags)
{ (void)self; (void)statstg; (void)flags; return E_NOTIMPL; }
static HRESULT fs_Clone(FileStream *self, void **ppstm)
{ (void)self; if (ppstm != NULL) *ppstm = NULL; return E_NOTIMPL; }

static const IStreamVtbl file_stream_vtbl = {
    fs_QueryInterface, fs_AddRef, fs_Release, fs_Read, fs_Write, fs_Seek, fs_SetSize, fs_CopyTo,
    fs_Commit, fs_Revert, fs_LockRegion, fs_UnlockRegion, fs_Stat, fs_Clone};

/*
 * BSTR as Mono hands it over: UTF-16 code units ending in a 0 unit (the byte length sits in
 * the four bytes before the pointer; a file name holds no 0 unit, so the end is found by
 * scanning). Converted to UTF-8 for fopen; '\' becomes '/', as on Windows a
 * backslash separates folders. Returns a malloc'd string or NULL.
 */
static char *bstr_to_path(BSTR s)
{
    size_t n = 0, i, o = 0;
    char *out;
    while (s[n] != 0) n++;
    out = malloc(n * 3 + 1);
    if (out == NULL) return NULL;
    for (i = 0; i < n; i++) {
        uint32_t c = s[i];
        if (c >= 0xD800 && c < 0xDC00 && i + 1 < n && s[i + 1] >= 0xDC00 && s[i + 1] < 0xE000) {
            c = 0x10000 + ((c - 0xD800) << 10) + (s[i + 1] - 0xDC00);
            i++;
        }
        if (c == '\\') c = '/';
        if (c < 0x80) {
            out[o++] = (char)c;
        } else if (c < 0x800) {
            out[o++] = (char)(0xC0 | (c >> 6));
            out[o++] = (char)(0x80 | (c & 0x3F));
        } else if (c < 0x10000) {
            out[o++] = (char)(0xE0 | (c >> 12));
            out[o++] = (char)(0x80 | ((c >> 6) & 0x3F));
            out[o++] = (char)(0x80 | (c & 0x3F));
        } else {
            out[o++] = (char)(0xF0 | (c >> 18));
            out[o++] = (char)(0x80 | ((c >> 12) & 0x3F));
            out[o++] = (char)(0x80 | ((c >> 6) & 0x3F));
            out[o++] = (char)(0x80 | (c & 0x3F));
        }
    }
    out[o] = '\0';
    return out;
}

__attribute__((visibility("default")))
HRESULT OleSavePictureFile(void *picture, BSTR filename)
{
    void *pic = NULL;
    FileStream *stream;
    char *path;
    int32_t size = 0;
    HRESULT hr;
    int closed;

    if (picture == NULL || filename == NULL) return E_POINTER;

    hr = (*(IUnknownVtbl **)picture)->QueryInterface(picture, &IID_IPicture, &pic);
    if (hr < 0) return hr;
    if (pic == NULL) return E_NOINTERFACE;

    path = bstr_to_path(filename);
    stream = calloc(1, sizeof(FileStream));
    if (path == NULL || stream == NULL) {
        free(path);
        free(stream);
        (*(IUnknownVtbl **)pic)->Release(pic);
        return E_OUTOFMEMORY;
    }
    stream->vtbl = &file_stream_vtbl;
    stream->refs = 1;
    stream->file = fopen(path, "wb");
    free(path);
    if (stream->file == NULL) {
        free(stream);
        (*(IUnknownVtbl **)pic)->Release(pic);
        return CTL_E_PATHFILEACCESSERROR;
    }

    hr = (*(IPictureVtbl **)pic)->SaveAsFile(pic, stream, 1, &size);
    (*(IUnknownVtbl **)pic)->Release(pic);

    /* The file is complete when this call returns, even if a reference is still held. */
    closed = fclose(stream->file);
    stream->file = NULL;
    fs_Release(stream);

    if (hr >= 0 && closed != 0) hr = STG_E_WRITEFAULT;
    return hr;
}
