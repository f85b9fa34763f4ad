/*
 * Implements a shell context-menu handler. The shell calls Initialize with the selected items, and
 * the CF_HDROP handle and the file paths are kept. It then calls QueryContextMenu, which turns the
 * MenuItems tree into native menus, and InvokeCommand with the offset of the clicked item. A
 * subclass fills the tree in AssembleMenu, which runs during construction: InsertMenu adds
 * top-level items and AddMenu adds nested ones. BuildMenus gives each leaf the ID idCmdFirst plus
 * its Location and records it in hsIDCommand, which InvokeCommand uses to find the item whose
 * Click to raise. GDI bitmaps made for icons are collected here and deleted by the finalizer.
 */
namespace ShellHelper
{
    using System;
    using System.Collections;
    using System.Drawing;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Text;

    public abstract class BaseContextMenu : Win32.IContextMenu, Win32.IShellExtInit
    {
        private bool allowMultiSelect = true;
        /// <summary>
        /// Set from idCmdFirst in QueryContextMenu; every command ID handed to the shell is this
        /// value plus the item's Location.
        /// </summary>
        private int basePosition;
        private ArrayList bitmaps = new ArrayList();
        /// <summary>
        /// Counts each tree item BuildMenus visits, nested ones included, and is what
        /// QueryContextMenu returns.
        /// </summary>
        private int currentPosition;
        private Win32.IDataObject dataObject;
        /// <summary>
        /// The HDROP handle value read in Initialize and queried again in QueryContextMenu for the
        /// file count.
        /// </summary>
        private uint drop;
        private string[] _files;
        /// <summary>
        /// Maps a leaf's Location, which is also the offset the shell reports back on a click, to
        /// that leaf.
        /// </summary>
        private Hashtable hsIDCommand = new Hashtable();
        private MenuItems menus = new MenuItems();
        /// <summary>
        /// The menu handle the shell passed to QueryContextMenu; BuildMenus compares against it to
        /// tell items placed directly on the shell's menu from nested ones.
        /// </summary>
        private IntPtr rootMenuHandle;

        public BaseContextMenu()
        {
            this.drop = 0;
            // AssembleMenu is dispatched virtually from the base constructor, so a subclass's
            // override runs before that subclass's constructor body and must not depend on state
            // that body sets.
            this.AssembleMenu();
        }

        ~BaseContextMenu()
        {
            // A menu does not delete its items' bitmaps; they are deleted once the shell has
            // released the handler, and with it the menu.
            foreach (IntPtr bitmap in this.bitmaps)
            {
                Win32.DeleteObject(bitmap);
            }
        }

        /// <summary>
        /// Attaches childMenu under parentMenu, which must already be somewhere in the tree and is
        /// matched by reference. Returns false if it is not found or anything throws.
        /// </summary>
        public bool AddMenu(MenuItems parentMenu, MenuItems childMenu)
        {
            bool added = false;
            try
            {
                MenuItems foundMenu = null;
                // If parentMenu occurs more than once in the tree, the last match in traversal
                // order wins.
                this.GetParentMenu(this.menus, parentMenu, ref foundMenu);
                if (foundMenu != null)
                {
                    childMenu.Parent = foundMenu;
                    foundMenu.Add(childMenu);
                    added = true;
                }
            }
            catch (Exception)
            {
            }
            return added;
        }

        /// <summary>
        /// Depth-first: a popup's children are built into its new submenu before the popup itself
        /// is inserted, so the submenu is complete when attached. Menu's tree is a popup at
        /// Location 0 holding a leaf at Location 1. currentPosition reaches 2, the leaf gets ID
        /// idCmdFirst+1 under key 1, and the popup goes to position 0 of the shell menu.
        /// </summary>
        private void BuildMenus(Win32.HMenu parentMenu, MenuItems menuItems)
        {
            foreach (MenuItems items in menuItems)
            {
                this.currentPosition++;
                if (items.Count > 0)
                {
                    Win32.HMenu newMenu = Win32.CreatePopupMenu();
                    items.Container = newMenu;
                    this.BuildMenus(newMenu, items);
                    // Popups are inserted by position, their Location being an index in parentMenu
                    // rather than a command, so they are not put in hsIDCommand.
                    Win32.InsertMenu(parentMenu, items.Location, Win32.MenuFlags.MF_POPUP | Win32.MenuFlags.MF_BYPOSITION, newMenu.handle, items.Text);
                    if (items.Icon != null)
                    {
                        // SetMenuItemBitmaps is given one bitmap for both the checked and the
                        // unchecked state.
                        IntPtr hbitmap = this.MenuBitmap(items.Icon);
                        Win32.SetMenuItemBitmaps(parentMenu, items.Location, Win32.MenuFlags.MF_BYPOSITION, hbitmap, hbitmap);
                    }
                    continue;
                }
                // A leaf placed straight on the shell's own menu is inserted as a command at its
                // Location, its ID registered in hsIDCommand so that clicking it runs its Click.
                if (this.rootMenuHandle == parentMenu.handle)
                {
                    this.hsIDCommand.Add(items.Location, items);
                    Win32.InsertMenu(parentMenu, items.Location, Win32.MenuFlags.MF_BYPOSITION, (IntPtr) (items.Location + this.basePosition), items.Text);
                    items.Container = parentMenu;
                    if (items.Icon != null)
                    {
                        IntPtr hbitmap = this.MenuBitmap(items.Icon);
                        Win32.SetMenuItemBitmaps(parentMenu, items.Location, Win32.MenuFlags.MF_BYPOSITION, hbitmap, hbitmap);
                    }
                    continue;
                }
                // A separator carries no command and is not registered; one built with bSeperator
                // true keeps Location 0.
                if (items.IsSeperator)
                {
                    Win32.AppendMenu(parentMenu, Win32.MenuFlags.MF_SEPARATOR, new IntPtr(items.Location), items.Text);
                    continue;
                }
                items.Container = parentMenu;
                // Location must be unique across the tree, or Hashtable.Add throws on the
                // duplicate key.
                Win32.AppendMenu(parentMenu, Win32.MenuFlags.MF_BYCOMMAND, (IntPtr) (items.Location + this.basePosition), items.Text);
                this.hsIDCommand.Add(items.Location, items);
                if (items.Icon != null)
                {
                    IntPtr hbitmap = this.MenuBitmap(items.Icon);
                    // Nested leaves are addressed by command ID rather than by position, since
                    // AppendMenu placed them at the end of the submenu.
                    Win32.SetMenuItemBitmaps(parentMenu, items.Location + this.basePosition, Win32.MenuFlags.MF_BYCOMMAND, hbitmap, hbitmap);
                }
            }
        }

        /// <summary>
        /// A new GDI bitmap of the icon. The menu does not own it, so it is kept in bitmaps for the
        /// finalizer to delete.
        /// </summary>
        private IntPtr MenuBitmap(Bitmap icon)
        {
            IntPtr hbitmap = icon.GetHbitmap();
            this.bitmaps.Add(hbitmap);
            return hbitmap;
        }

        public abstract void AssembleMenu();
        /// <summary>
        /// Returns the count of visited items. For Menu's two-item tree that is 2, one above the
        /// leaf's offset 1.
        /// </summary>
        int Win32.IContextMenu.QueryContextMenu(Win32.HMenu hMenu, uint indexMenu, uint idCmdFirst, int idCmdLast, Win32.ContextMenuFlag uFlags)
        {
            this.basePosition = (int) idCmdFirst;
            // A second call on the same handler builds the menu afresh.
            this.currentPosition = 0;
            this.hsIDCommand.Clear();
            // Items are added for a normal menu, where none of NOVERBS, VERBSONLY or DEFAULTONLY
            // is set, and whenever EXPLORE is set.
            if (((uFlags & (Win32.ContextMenuFlag.CMF_NOVERBS | Win32.ContextMenuFlag.CMF_VERBSONLY | Win32.ContextMenuFlag.CMF_DEFAULTONLY)) == 0) || ((uFlags & Win32.ContextMenuFlag.CMF_EXPLORE) != 0))
            {
                // Passing 0xFFFFFFFF as the index makes DragQueryFile return the number of files
                // instead of copying a name.
                uint fileCount = Win32.DragQueryFile(new IntPtr(this.drop), uint.MaxValue, null, 0);
                this.rootMenuHandle = hMenu.handle;
                // With AllowMultiSelect off the menu appears only for exactly one file; with it
                // on, for one or more. With no files nothing is built and 0 is returned.
                if ((!this.AllowMultiSelect && (fileCount == 1)) || ((fileCount > 0) && this.AllowMultiSelect))
                {
                    this.BuildMenus(hMenu, this.menus);
                }
            }
            return this.currentPosition;
        }

        void Win32.IContextMenu.GetCommandString(uint idCmd, uint uFlags, IntPtr pwReserved, IntPtr pszName, uint cchMax)
        {
        }

        void Win32.IContextMenu.InvokeCommand(IntPtr pici)
        {
            // When a command is invoked by ID, the shell puts its offset from idCmdFirst in verb.
            // That offset equals the item's Location, so the boxed int matches the Hashtable key.
            // An unknown offset finds nothing and is ignored.
            Win32.CMINVOKECOMMANDINFO structure = (Win32.CMINVOKECOMMANDINFO) Marshal.PtrToStructure(pici, typeof(Win32.CMINVOKECOMMANDINFO));
            MenuItems items = this.hsIDCommand[structure.verb] as MenuItems;
            if (items != null)
            {
                items.DoAction();
            }
        }

        /// <summary>
        /// Always returns 0 (S_OK), even if reading the selection fails; an exception is swallowed
        /// and leaves whatever was read so far.
        /// </summary>
        int Win32.IShellExtInit.Initialize(IntPtr pidlFolder, IntPtr lpdobj, uint hkeyProgID)
        {
            try
            {
                this.dataObject = null;
                if (lpdobj != IntPtr.Zero)
                {
                    this.dataObject = Marshal.GetObjectForIUnknown(lpdobj) as Win32.IDataObject;
                    // Requests the selection as an HDROP in global memory, the format the shell
                    // uses for selected files.
                    Win32.FORMATETC format = new Win32.FORMATETC {
                        cfFormat = Win32.CLIPFORMAT.CF_HDROP,
                        ptd = 0,
                        dwAspect = Win32.DVASPECT.DVASPECT_CONTENT,
                        lindex = -1,
                        tymed = Win32.TYMED.TYMED_HGLOBAL
                    };
                    Win32.STGMEDIUM medium = new Win32.STGMEDIUM();
                    this.dataObject.GetData(ref format, ref medium);
                    this.drop = medium.hGlobal;
                    uint fileCount = Win32.DragQueryFile(new IntPtr(medium.hGlobal), uint.MaxValue, null, 0);
                    this._files = new string[fileCount];
                    for (int i = 0; i < fileCount; i++)
                    {
                        // Each path gets a 0x800 (2048) character buffer. DragQueryFile returns
                        // the characters copied without the terminating null, and Substring trims
                        // to that. A zero length leaves the entry null.
                        StringBuilder lpszFile = new StringBuilder(0x800);
                        uint length = Win32.DragQueryFile(new IntPtr(medium.hGlobal), (uint) i, lpszFile, 0x800);
                        if (length > 0)
                        {
                            this._files[i] = lpszFile.ToString().Substring(0, (int) length);
                        }
                    }
                }
            }
            catch (Exception)
            {
            }
            return 0;
        }

        public bool AllowMultiSelect
        {
            set
            {
                this.allowMultiSelect = value;
            }
            get
            {
                return this.allowMultiSelect;
            }
        }

        public string[] Files
        {
            set
            {
                this._files = value;
            }
            get
            {
                return this._files;
            }
        }

        /// <summary>
        /// Recursive search by reference; once a node matches, its own children are not searched.
        /// </summary>
        private void GetParentMenu(MenuItems menuContainer, MenuItems parentMenu, ref MenuItems foundMenu)
        {
            foreach (MenuItems items in menuContainer)
            {
                if (items == parentMenu)
                {
                    foundMenu = items;
                    continue;
                }
                if ((items != null) && (items.Count > 0))
                {
                    this.GetParentMenu(items, parentMenu, ref foundMenu);
                }
            }
        }

        /// <summary>
        /// Adds a top-level item under the root collection and marks that root as its Parent;
        /// always returns false.
        /// </summary>
        public bool InsertMenu(MenuItems menus)
        {
            this.menus.Add(menus);
            menus.Parent = this.menus;
            return false;
        }
    }
}
