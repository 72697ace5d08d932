/* Stand-in for the Windows API calls the program makes (advapi32 LogonUserA, DuplicateToken; kernel32 CloseHandle; user32 DestroyIcon): signs nobody in, frees nothing. */
#include <unistd.h>
#include <stdint.h>

/* The token is the uid the program already runs under, which is what Mono's WindowsIdentity takes a token for. */
int LogonUserA(const char *user, const char *domain, const char *password, int type, int provider, intptr_t *token)
{
    *token = (intptr_t)getuid();
    return user != 0 && *user != 0;
}

int DuplicateToken(intptr_t existing, int level, intptr_t *duplicate)
{
    *duplicate = existing;
    return 1;
}

int CloseHandle(intptr_t handle)
{
    return 1;
}

/* Mono's icons hold no Windows icon handle, so there is nothing to free. */
int DestroyIcon(intptr_t icon)
{
    return 1;
}
