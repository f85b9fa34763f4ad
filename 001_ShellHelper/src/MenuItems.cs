/*
 * Models a menu tree in which each MenuItems is an item and also the collection of its children,
 * making it a popup when non-empty. An item carries text and a Location, which is a position for
 * popups and top-level items and a command offset for nested leaves. It may also carry an icon and
 * a Tag that DoAction passes to the Click handlers. BaseContextMenu sets Parent when attaching an
 * item and Container when building native menus.
 */
namespace ShellHelper
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Drawing;
    using System.Runtime.CompilerServices;

    public class MenuItems : CollectionBase
    {
        private Win32.HMenu container;
        private Bitmap imgIcon;
        private bool isIconTransparent;
        private int iLocation;
        private string _Tag;
        private MenuClickHandler clickHandler;
        private bool bSeperator;
        private MenuItems parent;
        private string sText;

        /// <summary>
        /// The accessors are synchronized on the instance, so concurrent subscribe and unsubscribe
        /// calls do not lose handlers.
        /// </summary>
        public event MenuClickHandler Click
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.clickHandler += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.clickHandler -= value;
            }
        }

        /// <summary>
        /// A separator ignores every other argument and keeps null Text, Location 0 and no icon.
        /// </summary>
        public MenuItems(string strText, int iLocation, bool bSeperator, Bitmap imgIcon, bool isIconTransparent, string aTag)
        {
            if (!bSeperator)
            {
                this.Text = strText;
                this.Location = iLocation;
                this.Icon = imgIcon;
                this.IsIconTransparent = isIconTransparent;
                this.Tag = aTag;
            }
            else
            {
                this.IsSeperator = bSeperator;
            }
        }

        public MenuItems(string strText, int iLocation, bool bSeperator, Bitmap imgIcon, bool isIconTransparent)
        {
            if (!bSeperator)
            {
                this.Text = strText;
                this.Location = iLocation;
                this.Icon = imgIcon;
                this.IsIconTransparent = isIconTransparent;
            }
            else
            {
                this.IsSeperator = bSeperator;
            }
        }

        public MenuItems(string strText, int iLocation, bool bSeperator)
        {
            if (!bSeperator)
            {
                this.Text = strText;
                this.Location = iLocation;
            }
            else
            {
                this.IsSeperator = bSeperator;
            }
        }

        /// <summary>
        /// Used for the root collection that BaseContextMenu builds its tree under.
        /// </summary>
        internal MenuItems()
        {
        }

        /// <summary>
        /// Null is rejected with a plain Exception; the same item may be added twice.
        /// </summary>
        public void Add(MenuItems menus)
        {
            if (menus == null)
            {
                throw new Exception("MenuItems Object is null");
            }
            base.List.Add(menus);
        }

        /// <summary>
        /// Raises Click with this item's Tag; with no subscribers nothing happens.
        /// </summary>
        internal void DoAction()
        {
            if (this.clickHandler != null)
            {
                this.clickHandler(this.Tag);
            }
        }

        /// <summary>
        /// Sets isExist if any item anywhere in mItems's subtree has Location iLoc; it never resets
        /// the flag to false.
        /// </summary>
        private void IsLocationExist(int iLoc, MenuItems mItems, ref bool isExist)
        {
            foreach (MenuItems items in mItems)
            {
                if (items.Location == iLoc)
                {
                    isExist = true;
                }
                if (items.Count > 0)
                {
                    this.IsLocationExist(iLoc, items, ref isExist);
                }
            }
        }

        public void Remove(MenuItems menus)
        {
            if (menus == null)
            {
                throw new Exception("MenuItems Object is null");
            }
            base.List.Remove(menus);
        }

        public Bitmap Icon
        {
            set
            {
                this.imgIcon = value;
            }
            get
            {
                return this.imgIcon;
            }
        }

        public bool IsIconTransparent
        {
            set
            {
                this.isIconTransparent = value;
            }
            get
            {
                return this.isIconTransparent;
            }
        }

        public bool IsSeperator
        {
            set
            {
                this.bSeperator = value;
            }
            get
            {
                return this.bSeperator;
            }
        }

        public int Location
        {
            get
            {
                return this.iLocation;
            }
            // A value already used by an item below this one is ignored without error. For
            // example, an item holding a child at Location 1 keeps its old Location when set to 1.
            // In the constructors the collection is still empty, so the value always takes.
            set
            {
                bool isExist = false;
                this.IsLocationExist(value, this, ref isExist);
                if (!isExist)
                {
                    this.iLocation = value;
                }
            }
        }

        public string Tag
        {
            set
            {
                this._Tag = value;
            }
            get
            {
                return this._Tag;
            }
        }

        public string Text
        {
            set
            {
                this.sText = value;
            }
            get
            {
                return this.sText;
            }
        }

        public MenuItems this[int index]
        {
            get
            {
                return (MenuItems) base.List[index];
            }
            set
            {
                base.List[index] = value;
            }
        }

        /// <summary>
        /// The native menu this item was placed in; for a popup it is the item's own submenu.
        /// </summary>
        internal Win32.HMenu Container
        {
            get
            {
                return this.container;
            }
            set
            {
                this.container = value;
            }
        }

        internal MenuItems Parent
        {
            set
            {
                this.parent = value;
            }
            get
            {
                return this.parent;
            }
        }

        /// <summary>
        /// Receives the clicked item's Tag.
        /// </summary>
        public delegate void MenuClickHandler(string aTag);
    }
}
