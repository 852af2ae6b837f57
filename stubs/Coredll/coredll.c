/*
 * Stand-in for Coredll, the Pocket PC's own system library: a part of the device, which the
 * desktop does not have. The build compiles it with gcc into libCoredll.so, and SynoNo.exe.config
 * maps both names the code uses, "Coredll" and "CoreDll.dll", to it. It holds only the functions
 * that SynoNo and the OpenNETCF.Win32 stand-in call; their strings arrive as 8-bit text.
 *
 * Registry: one folder, $COREDLL_REGISTRY, else $HOME/.coredll-registry. A key is a folder below
 * it (HKEY_LOCAL_MACHINE/software/...), a string value is a file in its key's folder that holds
 * the value's text. Names are kept in lower case, as the handheld's registry ignores case.
 */
#define _GNU_SOURCE
#include <ctype.h>
#include <errno.h>
#include <spawn.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>

#define ERROR_SUCCESS 0
#define ERROR_FILE_NOT_FOUND 2
#define ERROR_ACCESS_DENIED 5
#define ERROR_INVALID_HANDLE 6
#define ERROR_INVALID_PARAMETER 87
#define ERROR_MORE_DATA 234
#define REG_SZ 1
#define MAX_KEYS 256

extern char **environ;

/* The folder of each open key: handle n is keys[n - 1]. */
static char *keys[MAX_KEYS];

typedef struct {
    intptr_t hProcess;
    intptr_t hThread;
    int dwProcessId;
    int dwThreadId;
} PROCESS_INFORMATION;

static const char *root_name(int hkey)
{
    switch ((unsigned int)hkey) {
    case 0x80000000u: return "HKEY_CLASSES_ROOT";
    case 0x80000001u: return "HKEY_CURRENT_USER";
    case 0x80000002u: return "HKEY_LOCAL_MACHINE";
    case 0x80000003u: return "HKEY_USERS";
    }
    return NULL;
}

/* The folder of a root or open key, to be freed; NULL for any other handle. */
static char *key_folder(int hkey)
{
    const char *root = root_name(hkey);
    char *folder = NULL;
    if (root != NULL) {
        const char *store = getenv("COREDLL_REGISTRY");
        if (store != NULL && *store != '\0') {
            if (asprintf(&folder, "%s/%s", store, root) < 0) folder = NULL;
        } else if (asprintf(&folder, "%s/.coredll-registry/%s", getenv("HOME") ? getenv("HOME") : ".", root) < 0) {
            folder = NULL;
        }
    } else if (hkey > 0 && hkey <= MAX_KEYS && keys[hkey - 1] != NULL) {
        folder = strdup(keys[hkey - 1]);
    }
    return folder;
}

/* The folder of the key hkey, then '/' and name, with the '\' between key names made '/' and
   the names in lower case; to be freed. NULL for a handle that is neither a root nor open. */
static char *key_path(int hkey, const char *name)
{
    char *folder = key_folder(hkey), *path, *p;
    size_t len;
    if (folder == NULL) return NULL;
    len = strlen(folder);
    path = malloc(len + (name ? strlen(name) : 0) + 2);
    p = path + len;
    memcpy(path, folder, len);
    free(folder);
    *p++ = '/';
    for (; name && *name; name++) *p++ = *name == '\\' ? '/' : (char)tolower((unsigned char)*name);
    *p = '\0';
    return path;
}

static int make_folders(char *path)
{
    char *p;
    for (p = path + 1; *p; p++) {
        if (*p == '/') {
            *p = '\0';
            mkdir(path, 0755);
            *p = '/';
        }
    }
    return mkdir(path, 0755) == 0 || errno == EEXIST;
}

/* Takes over path and gives its new handle, or 0 when every handle is in use. */
static int open_handle(char *path)
{
    int i;
    for (i = 0; i < MAX_KEYS; i++) {
        if (keys[i] == NULL) {
            keys[i] = path;
            return i + 1;
        }
    }
    free(path);
    return 0;
}

static int open_key(int hkey, const char *sub_key, int create, int *result)
{
    struct stat st;
    char *path = key_path(hkey, sub_key);
    *result = 0;
    if (path == NULL) return ERROR_INVALID_HANDLE;
    if (create ? !make_folders(path) : stat(path, &st) != 0 || !S_ISDIR(st.st_mode)) {
        free(path);
        return create ? ERROR_ACCESS_DENIED : ERROR_FILE_NOT_FOUND;
    }
    *result = open_handle(path);
    return *result ? ERROR_SUCCESS : ERROR_ACCESS_DENIED;
}

int RegCreateKeyExW(int hkey, const char *sub_key, int reserved, int key_class, int options,
                    int sam, int security, int *result, int disposition)
{
    return open_key(hkey, sub_key, 1, result);
}

int RegOpenKeyExW(int hkey, const char *sub_key, int options, int sam, int *result)
{
    return open_key(hkey, sub_key, 0, result);
}

/* Gives the type REG_SZ, the size of the text with its NUL, and, where data is given and large
   enough, the text and its NUL. */
int RegQueryValueExW(int hkey, const char *name, int reserved, int *type, char *data, int *size)
{
    char *path = key_path(hkey, name);
    FILE *file;
    long len;
    if (path == NULL) return ERROR_INVALID_HANDLE;
    file = fopen(path, "rb");
    free(path);
    if (file == NULL) return ERROR_FILE_NOT_FOUND;
    fseek(file, 0, SEEK_END);
    len = ftell(file);
    rewind(file);
    if (type != NULL) *type = REG_SZ;
    if (data != NULL) {
        if (size == NULL || *size < len + 1) {
            if (size != NULL) *size = (int)len + 1;
            fclose(file);
            return ERROR_MORE_DATA;
        }
        data[fread(data, 1, (size_t)len, file)] = '\0';
    }
    if (size != NULL) *size = (int)len + 1;
    fclose(file);
    return ERROR_SUCCESS;
}

/* Stores a REG_SZ value: the text up to its NUL. */
int RegSetValueExW(int hkey, const char *name, int reserved, int type, const char *data, int size)
{
    char *path = key_path(hkey, name);
    FILE *file;
    if (path == NULL) return ERROR_INVALID_HANDLE;
    if (type != REG_SZ || data == NULL) {
        free(path);
        return ERROR_INVALID_PARAMETER;
    }
    file = fopen(path, "wb");
    free(path);
    if (file == NULL) return ERROR_ACCESS_DENIED;
    fwrite(data, 1, strlen(data), file);
    fclose(file);
    return ERROR_SUCCESS;
}

int RegCloseKey(int hkey)
{
    if (root_name(hkey) != NULL) return ERROR_SUCCESS;
    if (hkey <= 0 || hkey > MAX_KEYS || keys[hkey - 1] == NULL) return ERROR_INVALID_HANDLE;
    free(keys[hkey - 1]);
    keys[hkey - 1] = NULL;
    return ERROR_SUCCESS;
}

/* Starts the program, found on PATH, with the command line as its one argument. Gives nonzero
   on success and 0 where this machine has no such program. */
int CreateProcess(const char *image, const char *cmd_line, void *process_attributes,
                  void *thread_attributes, int inherit_handles, int flags, void *environment,
                  void *current_dir, unsigned char *startup_info, PROCESS_INFORMATION *info)
{
    char *argv[3];
    pid_t pid;
    argv[0] = (char *)image;
    argv[1] = (char *)cmd_line;
    argv[2] = NULL;
    if (image == NULL || posix_spawnp(&pid, image, NULL, NULL, argv, environ) != 0) return 0;
    if (info != NULL) {
        info->hProcess = pid;
        info->dwProcessId = pid;
    }
    return 1;
}
