/*
 * Stand-in for Windows' advapi32.dll, which this machine lacks: only RegLoadKey and RegUnLoadKey,
 * the two functions that DraleRio.Uninstaller's RegistryService calls. It works on Mono's own
 * registry, which keeps each key as a folder: the machine's store is the folder that
 * MONO_REGISTRY_PATH names, else /etc/mono/registry, and HKEY_USERS is its Users folder. A hive
 * is a folder in that layout. Loading one links it under Users by the key's name in lower case,
 * as Mono names its folders; unloading removes the link. Both return a Win32 error code.
 */
#include <ctype.h>
#include <errno.h>
#include <limits.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>
#include <unistd.h>

#define HKEY_USERS 0x80000003u
#define ERROR_SUCCESS 0
#define ERROR_FILE_NOT_FOUND 2
#define ERROR_ACCESS_DENIED 5
#define ERROR_INVALID_PARAMETER 87
#define ERROR_ALREADY_EXISTS 183

/* Writes the machine's store into store, its Users folder into users and the link for the key
 * name into link. */
static void users_paths(const char *name, char *store, char *users, char *link)
{
    const char *path = getenv("MONO_REGISTRY_PATH");
    size_t n;

    snprintf(store, PATH_MAX, "%s", path != NULL && *path != '\0' ? path : "/etc/mono/registry");
    snprintf(users, PATH_MAX, "%s/Users", store);
    n = (size_t)snprintf(link, PATH_MAX, "%s/", users);
    for (; *name != '\0' && n + 1 < PATH_MAX; name++)
        link[n++] = (char)tolower((unsigned char)*name);
    link[n] = '\0';
}

static int error_of(int err)
{
    if (err == ENOENT || err == ENOTDIR)
        return ERROR_FILE_NOT_FOUND;
    if (err == EEXIST)
        return ERROR_ALREADY_EXISTS;
    return ERROR_ACCESS_DENIED;
}

int RegLoadKey(unsigned int hKey, const char *subKey, const char *file)
{
    char store[PATH_MAX], users[PATH_MAX], link[PATH_MAX], path[PATH_MAX], hive[PATH_MAX];
    struct stat st;
    char *c;

    if (hKey != HKEY_USERS || subKey == NULL || file == NULL)
        return ERROR_INVALID_PARAMETER;
    snprintf(path, sizeof path, "%s", file);
    for (c = path; *c != '\0'; c++)
        if (*c == '\\')
            *c = '/';
    if (realpath(path, hive) == NULL)
        return error_of(errno);
    if (stat(hive, &st) != 0 || !S_ISDIR(st.st_mode))
        return ERROR_FILE_NOT_FOUND;
    users_paths(subKey, store, users, link);
    mkdir(store, 0755);
    mkdir(users, 0755);
    return symlink(hive, link) == 0 ? ERROR_SUCCESS : error_of(errno);
}

int RegUnLoadKey(unsigned int hKey, const char *subKey)
{
    char store[PATH_MAX], users[PATH_MAX], link[PATH_MAX];
    struct stat st;

    if (hKey != HKEY_USERS || subKey == NULL)
        return ERROR_INVALID_PARAMETER;
    users_paths(subKey, store, users, link);
    if (lstat(link, &st) != 0 || !S_ISLNK(st.st_mode))
        return ERROR_FILE_NOT_FOUND;
    return unlink(link) == 0 ? ERROR_SUCCESS : error_of(errno);
}
