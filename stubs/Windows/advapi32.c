/* Stand-in for LogonUser of the Windows advapi32 library, which Mono cannot find on Linux. It checks
   the name and password against this machine's own accounts (the domain is ignored) and hands back
   the account's uid as the token, which Mono's WindowsIdentity takes as a uid. Under Mono an
   impersonation sets the effective uid of the whole host process, so a logon first returns to the
   host's own account: it is checked as the host, and the next Impersonate() starts from there. */
#include <crypt.h>
#include <pwd.h>
#include <shadow.h>
#include <stdint.h>
#include <string.h>
#include <unistd.h>

int LogonUser(const char *user, const char *domain, const char *password, int logonType, int provider,
              intptr_t *token)
{
    struct spwd *shadow;
    struct passwd *account;
    const char *hash;

    seteuid(getuid());
    shadow = getspnam(user);
    account = getpwnam(user);

    if (shadow == NULL || account == NULL || password == NULL)
        return 0;
    hash = crypt(password, shadow->sp_pwdp);
    if (hash == NULL || strcmp(hash, shadow->sp_pwdp) != 0)
        return 0;
    *token = (intptr_t)account->pw_uid;
    return 1;
}
