/* Stand-in for ole32.dll's CoCreateInstance, the one call Mono makes into ole32 when a [ComImport]
 * class is created (System.__ComObject). The vendor's COM servers are Windows DLLs; here the class
 * id goes to the managed factory MelissaInterop.StandIns.Create(Guid), which makes the stand-in
 * object and returns its IUnknown. The factory is found in the loaded assemblies through the Mono
 * runtime's exported embedding calls. Mono asks for IUnknown, which is what the factory gives;
 * aggregation and the class context play no part. It is the only ole32 entry Mono's corlib imports
 * (its BSTR and CoTaskMem calls stay inside the runtime). Built into bin/libole32.so by
 * MelissaInterop.csproj; Mono finds it through LD_LIBRARY_PATH. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <stdint.h>
#include <string.h>

typedef void *(*class_from_name_t)(void *image, const char *ns, const char *name);
static class_from_name_t class_from_name;
static void *(*get_image)(void *assembly);
static const char *(*image_name)(void *image);
static void *factory;

static void find_factory(void *assembly, void *user_data)
{
    void *image = get_image(assembly);
    if (!factory && strcmp(image_name(image), "Interop.MelissaData") == 0)
        factory = class_from_name(image, "MelissaInterop", "StandIns");
}

int32_t CoCreateInstance(const void *clsid, void *outer, uint32_t context, const void *iid, void **unknown)
{
    static void *create;
    void *exception = 0, *args[] = { (void *)clsid }, *result;
    void *(*invoke)(void *, void *, void **, void **) = dlsym(RTLD_DEFAULT, "mono_runtime_invoke");
    void *(*unbox)(void *) = dlsym(RTLD_DEFAULT, "mono_object_unbox");

    *unknown = 0;
    if (!create) {
        void (*assembly_foreach)(void (*)(void *, void *), void *) = dlsym(RTLD_DEFAULT, "mono_assembly_foreach");
        void *(*method_from_name)(void *, const char *, int) = dlsym(RTLD_DEFAULT, "mono_class_get_method_from_name");
        class_from_name = (class_from_name_t)dlsym(RTLD_DEFAULT, "mono_class_from_name");
        get_image = dlsym(RTLD_DEFAULT, "mono_assembly_get_image");
        image_name = dlsym(RTLD_DEFAULT, "mono_image_get_name");
        assembly_foreach(find_factory, 0);
        if (!factory)
            return (int32_t)0x80040154; /* REGDB_E_CLASSNOTREG */
        create = method_from_name(factory, "Create", 1);
    }
    result = invoke(create, 0, args, &exception);
    if (exception || !result)
        return (int32_t)0x80004005; /* E_FAIL */
    *unknown = *(void **)unbox(result);
    return *unknown ? 0 : (int32_t)0x80040154;
}
