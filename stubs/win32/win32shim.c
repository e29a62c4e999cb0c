/* Stand-in for the Windows API under Mono (USER32 SendMessage, kernel32 RtlMoveMemory/GetVersionEx, dsheng4 _EngSetS1F1_OPTION@4). */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <pthread.h>
#include <stdint.h>
#include <stdio.h>
#include <string.h>
#include <sys/utsname.h>

/* The few Mono embedding functions used; the running mono process provides them. */
typedef struct MonoDomain MonoDomain;
typedef struct MonoAssembly MonoAssembly;
typedef struct MonoImage MonoImage;
typedef struct MonoClass MonoClass;
typedef struct MonoMethod MonoMethod;
typedef struct MonoObject MonoObject;
extern MonoDomain *mono_domain_get(void);
extern MonoDomain *mono_get_root_domain(void);
extern void *mono_thread_attach(MonoDomain *domain);
extern MonoAssembly *mono_domain_assembly_open(MonoDomain *domain, const char *name);
extern MonoImage *mono_assembly_get_image(MonoAssembly *assembly);
extern MonoClass *mono_class_from_name(MonoImage *image, const char *name_space, const char *name);
extern MonoMethod *mono_class_get_method_from_name(MonoClass *klass, const char *name, int param_count);
extern MonoObject *mono_runtime_invoke(MonoMethod *method, void *obj, void **params, MonoObject **exc);
extern void *mono_object_unbox(MonoObject *obj);

static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;
static MonoMethod *m_send, *m_s1f1;

/* Finds Win32Shim.Shim.<name> in Win32Shim.dll beside this library. */
static MonoMethod *shim_method(MonoMethod **cache, const char *name, int argc)
{
    MonoMethod *m;
    if (!mono_domain_get())
        mono_thread_attach(mono_get_root_domain());
    pthread_mutex_lock(&lock);
    if (!*cache) {
        Dl_info info;
        char path[4096];
        const char *slash;
        MonoAssembly *a;
        MonoClass *k;
        if (dladdr((void *)shim_method, &info) && (slash = strrchr(info.dli_fname, '/')))
            snprintf(path, sizeof path, "%.*sWin32Shim.dll", (int)(slash - info.dli_fname + 1), info.dli_fname);
        else
            snprintf(path, sizeof path, "Win32Shim.dll");
        a = mono_domain_assembly_open(mono_domain_get(), path);
        k = a ? mono_class_from_name(mono_assembly_get_image(a), "Win32Shim", "Shim") : NULL;
        *cache = k ? mono_class_get_method_from_name(k, name, argc) : NULL;
        if (!*cache)
            fprintf(stderr, "win32shim: Win32Shim.Shim.%s not found in %s\n", name, path);
    }
    m = *cache;
    pthread_mutex_unlock(&lock);
    return m;
}

intptr_t SendMessage(intptr_t hWnd, intptr_t msg, intptr_t wParam, intptr_t lParam)
{
    int64_t h = hWnd, w = wParam, l = lParam;
    int32_t id = (int32_t)msg;
    void *args[4] = { &h, &id, &w, &l };
    MonoObject *exc = NULL, *r;
    MonoMethod *m = shim_method(&m_send, "SendMessage", 4);
    if (!m)
        return 0;
    r = mono_runtime_invoke(m, NULL, args, &exc);
    return (exc || !r) ? 0 : (intptr_t)*(int64_t *)mono_object_unbox(r);
}

intptr_t SendMessageA(intptr_t hWnd, intptr_t msg, intptr_t wParam, intptr_t lParam)
{
    return SendMessage(hWnd, msg, wParam, lParam);
}

intptr_t SendMessageW(intptr_t hWnd, intptr_t msg, intptr_t wParam, intptr_t lParam)
{
    return SendMessage(hWnd, msg, wParam, lParam);
}

void RtlMoveMemory(void *dst, const void *src, size_t n)
{
    memmove(dst, src, n);
}

/* OSVERSIONINFO(EX)A/W: size, major, minor, build, platform id, CSD text, then 8 bytes of EX fields. */
static int get_version(uint32_t *o, size_t csd_bytes)
{
    struct utsname u;
    unsigned v[3] = { 0, 0, 0 };
    size_t size = o[0], full = 20 + csd_bytes + 8;
    if (size < 20)
        return 0;
    memset((char *)o + 4, 0, (size < full ? size : full) - 4);
    if (uname(&u) == 0)
        sscanf(u.release, "%u.%u.%u", &v[0], &v[1], &v[2]);
    o[1] = v[0];
    o[2] = v[1];
    o[3] = v[2];
    o[4] = 4; /* PlatformID.Unix, as Environment.OSVersion.Platform says under Mono */
    return 1;
}

int GetVersionExA(void *info) { return get_version(info, 128); }
int GetVersionExW(void *info) { return get_version(info, 256); }
int GetVersionEx(void *info) { return get_version(info, 128); }

/* dsheng4.dll _EngSetS1F1_OPTION@4: ELF names cannot hold the @, so the dllmap maps that entry here. */
void EngSetS1F1_OPTION(int32_t flag)
{
    void *args[1] = { &flag };
    MonoObject *exc = NULL;
    MonoMethod *m = shim_method(&m_s1f1, "SetS1F1Option", 1);
    if (m)
        mono_runtime_invoke(m, NULL, args, &exc);
}
