/* Stand-in for AutoCAD's accore.dll (not AutoCAD): the entry points the code P/Invokes.
   acedPostCommand / ads_queueexpr hand their text to the host's input queue (callback set by the host);
   acedGetEnv / acedSetEnv keep a plain name=value table; acedGet/SetCurrentColors(Ex2) keep the colour settings.
   The C++ names the code imports (?acedPostCommand@@..., ?acedGetCurrentColors@@...) contain "@@", which the ELF linker
   reads as a symbol version, so they are exported under their plain names and mapped by the Mono dllmap in accore.dllmap. */
#include <string.h>
#include <stdlib.h>

typedef void (*queue_fn)(const char *);
static queue_fn host_queue;
void standin_set_queue(queue_fn f) { host_queue = f; }

static int post(const char *s) { if (!host_queue || !s) return 0; host_queue(s); return 1; }
int acedPostCommand(const char *s) { return post(s); }
int ads_queueexpr(const char *s) { return post(s) ? 5100 : -5001; }
void acedPostCommandPrompt(void) {}

#define RTNORM 5100
#define RTERROR -5001
#define MAXENV 256
static char *env_names[MAXENV], *env_values[MAXENV];
static int env_count;
/* The caller passes a buffer of 1024 characters for the value. */
int acedGetEnv(const char *name, char *value) {
    for (int i = 0; i < env_count; i++)
        if (!strcmp(env_names[i], name)) { strncpy(value, env_values[i], 1023); value[1023] = 0; return RTNORM; }
    return RTERROR;
}
int acedSetEnv(const char *name, const char *value) {
    for (int i = 0; i < env_count; i++)
        if (!strcmp(env_names[i], name)) { free(env_values[i]); env_values[i] = strdup(value); return RTNORM; }
    if (env_count == MAXENV) return RTERROR;
    env_names[env_count] = strdup(name); env_values[env_count++] = strdup(value);
    return RTNORM;
}

/* AcColorSettings (110 ints), AcColorSettingsEx (24), AcColorSettingsEx2 (29), as the code declares them. */
static int colors[110], colorsEx[24], colorsEx2[29];
int acedGetCurrentColors(int *c) { memcpy(c, colors, sizeof colors); return 1; }
int acedSetCurrentColors(const int *c) { memcpy(colors, c, sizeof colors); return 1; }
int acedGetCurrentColorsEx2(int *c, int *x, int *x2) { memcpy(c, colors, sizeof colors); memcpy(x, colorsEx, sizeof colorsEx); memcpy(x2, colorsEx2, sizeof colorsEx2); return 1; }
int acedSetCurrentColorsEx2(const int *c, const int *x, const int *x2) { memcpy(colors, c, sizeof colors); memcpy(colorsEx, x, sizeof colorsEx); memcpy(colorsEx2, x2, sizeof colorsEx2); return 1; }
