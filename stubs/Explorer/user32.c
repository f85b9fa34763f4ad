/* Stand-in for the Windows shell's user32: the menu calls that the context-menu handler makes
 * (CreatePopupMenu, AppendMenu, InsertMenu, SetMenuItemBitmaps, with the entry points and
 * arguments that ShellHelper's Win32.cs declares) and the few that the shell's stand-in uses to
 * read a menu back. Menus live in memory; a menu handle is its number, counted from 1. */
#include <stdint.h>
#include <stdlib.h>
#include <string.h>

#define MF_BYPOSITION 0x400u
#define MF_POPUP 0x10u
#define MF_SEPARATOR 0x800u
#define MIIM_ID 0x2u
#define MIIM_SUBMENU 0x4u
#define MIIM_CHECKMARKS 0x8u

typedef struct {
    char *text;
    unsigned flags;
    uintptr_t id;          /* command ID, or the submenu's handle with MF_POPUP */
    void *unchecked, *checked;
} Item;

typedef struct {
    Item *items;
    int count;
} Menu;

static Menu *menus;
static int menu_count;

static Menu *menu_of(intptr_t handle)
{
    return handle >= 1 && handle <= menu_count ? &menus[handle - 1] : NULL;
}

intptr_t CreatePopupMenu(void)
{
    menus = realloc(menus, sizeof(Menu) * (menu_count + 1));
    menus[menu_count].items = NULL;
    menus[menu_count].count = 0;
    return ++menu_count;
}

/* The item that position names: a place in the menu, or a command ID searched for in its
 * submenus too, as Windows does. */
static Item *find(Menu *menu, unsigned position, unsigned flags)
{
    if (!menu)
        return NULL;
    if (flags & MF_BYPOSITION)
        return position < (unsigned) menu->count ? &menu->items[position] : NULL;
    for (int i = 0; i < menu->count; i++) {
        Item *item = &menu->items[i];
        if (item->flags & MF_POPUP) {
            Item *inner = find(menu_of(item->id), position, flags);
            if (inner)
                return inner;
        } else if (!(item->flags & MF_SEPARATOR) && item->id == position) {
            return item;
        }
    }
    return NULL;
}

int InsertMenu(intptr_t handle, int position, unsigned flags, uintptr_t id_or_submenu, const char *text)
{
    Menu *menu = menu_of(handle);
    if (!menu)
        return 0;
    int at = menu->count;
    if (flags & MF_BYPOSITION) {
        if (position >= 0 && position < menu->count)
            at = position;
    } else {
        for (int i = 0; i < menu->count; i++)
            if (!(menu->items[i].flags & (MF_POPUP | MF_SEPARATOR)) && menu->items[i].id == (uintptr_t) position)
                at = i;
    }
    menu->items = realloc(menu->items, sizeof(Item) * (menu->count + 1));
    memmove(&menu->items[at + 1], &menu->items[at], sizeof(Item) * (menu->count - at));
    Item *item = &menu->items[at];
    item->text = strdup(text && !(flags & MF_SEPARATOR) ? text : "");
    item->flags = flags & ~MF_BYPOSITION;
    item->id = id_or_submenu;
    item->unchecked = item->checked = NULL;
    menu->count++;
    return 1;
}

int AppendMenu(intptr_t handle, unsigned flags, uintptr_t id_or_submenu, const char *text)
{
    return InsertMenu(handle, -1, flags | MF_BYPOSITION, id_or_submenu, text);
}

int SetMenuItemBitmaps(intptr_t handle, int position, unsigned flags, void *unchecked, void *checked)
{
    Item *item = find(menu_of(handle), (unsigned) position, flags);
    if (!item)
        return 0;
    item->unchecked = unchecked;
    item->checked = checked;
    return 1;
}

int GetMenuItemCount(intptr_t handle)
{
    Menu *menu = menu_of(handle);
    return menu ? menu->count : -1;
}

intptr_t GetSubMenu(intptr_t handle, int position)
{
    Item *item = find(menu_of(handle), (unsigned) position, MF_BYPOSITION);
    return item && (item->flags & MF_POPUP) ? (intptr_t) item->id : 0;
}

unsigned GetMenuItemID(intptr_t handle, int position)
{
    Item *item = find(menu_of(handle), (unsigned) position, MF_BYPOSITION);
    return item && !(item->flags & MF_POPUP) ? (unsigned) item->id : 0xFFFFFFFFu;
}

unsigned GetMenuState(intptr_t handle, unsigned position, unsigned flags)
{
    Item *item = find(menu_of(handle), position, flags);
    return item ? item->flags : 0xFFFFFFFFu;
}

/* Copies the item's text into buffer (at most max - 1 characters) and returns its length. */
int GetMenuString(intptr_t handle, unsigned position, char *buffer, int max, unsigned flags)
{
    Item *item = find(menu_of(handle), position, flags);
    if (!item)
        return 0;
    int length = (int) strlen(item->text);
    if (!buffer || max <= 0)
        return length;
    if (length > max - 1)
        length = max - 1;
    memcpy(buffer, item->text, length);
    buffer[length] = 0;
    return length;
}

/* MENUITEMINFO with the members this stand-in keeps. */
typedef struct {
    unsigned cbSize, fMask, fType, fState, wID;
    intptr_t hSubMenu;
    void *hbmpChecked, *hbmpUnchecked;
} MenuItemInfo;

int GetMenuItemInfo(intptr_t handle, unsigned position, int by_position, MenuItemInfo *info)
{
    Item *item = find(menu_of(handle), position, by_position ? MF_BYPOSITION : 0);
    if (!item || !info)
        return 0;
    if (info->fMask & MIIM_ID)
        info->wID = item->flags & MF_POPUP ? 0 : (unsigned) item->id;
    if (info->fMask & MIIM_SUBMENU)
        info->hSubMenu = item->flags & MF_POPUP ? (intptr_t) item->id : 0;
    if (info->fMask & MIIM_CHECKMARKS) {
        info->hbmpChecked = item->checked;
        info->hbmpUnchecked = item->unchecked;
    }
    return 1;
}
