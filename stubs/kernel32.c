/*
 * Stand-in for the one kernel32.dll function the program calls that Mono does not provide:
 * GetUserDefaultLCID (PublicModule.GetUserLCID). Built as libkernel32.dll.so beside the exe.
 * It derives the user's locale id from LC_ALL / LC_MESSAGES / LANG (e.g. "ja_JP.UTF-8"
 * gives 0x0411); anything not in the small table gives en-US (0x0409).
 */
#include <stdlib.h>
#include <string.h>

static const struct { const char *prefix; int lcid; } table[] = {
    { "ja", 0x0411 }, { "ko", 0x0412 }, { "zh_CN", 0x0804 }, { "zh_TW", 0x0404 },
    { "en_GB", 0x0809 }, { "de", 0x0407 }, { "fr", 0x040C },
};

int GetUserDefaultLCID(void)
{
    const char *names[] = { "LC_ALL", "LC_MESSAGES", "LANG" };
    for (int n = 0; n < 3; n++) {
        const char *v = getenv(names[n]);
        if (v == NULL || *v == '\0') continue;
        for (size_t i = 0; i < sizeof table / sizeof table[0]; i++)
            if (strncmp(v, table[i].prefix, strlen(table[i].prefix)) == 0) return table[i].lcid;
        return 0x0409;
    }
    return 0x0409;
}
