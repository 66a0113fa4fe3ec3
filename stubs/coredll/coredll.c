/* Stand-in for Windows CE's coredll.dll: RegisterHotKey and UnregisterHotKey keep the hot key table
   for real. FindHotKey is the stand-in's one extra export: the stand-in keyboard (MessageWindow in
   stubs/Microsoft.WindowsCE.Forms) asks it which window holds a key. */
#include <stdint.h>

#define MOD_KEYUP 0x1000
#define MAX_HOTKEYS 256

typedef struct { intptr_t hWnd; int id, modifiers, vk; } HotKey;

static HotKey hotkeys[MAX_HOTKEYS];
static int count;

static int find(int modifiers, int vk)
{
    for (int i = 0; i < count; i++)
        if (hotkeys[i].vk == vk && (hotkeys[i].modifiers & ~MOD_KEYUP) == (modifiers & ~MOD_KEYUP))
            return i;
    return -1;
}

/* Fails when the same key with the same modifiers is already registered. */
int RegisterHotKey(intptr_t hWnd, int id, int modifiers, int vk)
{
    if (find(modifiers, vk) >= 0 || count == MAX_HOTKEYS)
        return 0;
    hotkeys[count++] = (HotKey){ hWnd, id, modifiers, vk };
    return 1;
}

/* Fails when that window has no hot key of that id. */
int UnregisterHotKey(intptr_t hWnd, int id)
{
    for (int i = 0; i < count; i++)
        if (hotkeys[i].hWnd == hWnd && hotkeys[i].id == id) {
            hotkeys[i] = hotkeys[--count];
            return 1;
        }
    return 0;
}

/* Returns the registered modifiers (MOD_KEYUP included) of the hot key for these held modifiers
   and key, with its window and id, or -1 when no window holds it. */
int FindHotKey(int modifiers, int vk, intptr_t *hWnd, int *id)
{
    int i = find(modifiers, vk);
    if (i < 0)
        return -1;
    *hWnd = hotkeys[i].hWnd;
    *id = hotkeys[i].id;
    return hotkeys[i].modifiers;
}
