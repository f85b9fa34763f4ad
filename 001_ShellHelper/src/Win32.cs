/*
 * Declares the user32, shell32 and gdi32 functions and the COM interfaces, structures and
 * constants the handler uses to talk to the shell. The layouts and value numbers follow the native
 * Windows definitions.
 */
namespace ShellHelper
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Text;

    internal class Win32
    {
        /// <summary>
        /// CMF_* values the shell passes to QueryContextMenu; the upper 16 bits are reserved.
        /// </summary>
        [Flags]
        internal enum ContextMenuFlag : uint
        {
            CMF_NORMAL = 0,
            CMF_DEFAULTONLY = 1,
            CMF_VERBSONLY = 2,
            CMF_EXPLORE = 4,
            CMF_NOVERBS = 8,
            CMF_CANRENAME = 0x10,
            CMF_NODEFAULT = 0x20,
            CMF_INCLUDESTATIC = 0x40,
            CMF_RESERVED = 0xffff0000
        }

        [Flags]
        internal enum DVASPECT
        {
            DVASPECT_CONTENT = 1,
            DVASPECT_DOCPRINT = 8,
            DVASPECT_ICON = 4,
            DVASPECT_THUMBNAIL = 2
        }

        /// <summary>
        /// OR-ing GCS_UNICODE (4) into an ANSI value gives its wide form: HELPTEXTA 1 becomes 5,
        /// VALIDATEA 2 becomes 6, VERBA 0 becomes 4.
        /// </summary>
        [Flags]
        internal enum GCSFlags
        {
            GCS_HELPTEXTA = 1,
            GCS_HELPTEXTW = 5,
            GCS_UNICODE = 4,
            GCS_VALIDATEA = 2,
            GCS_VALIDATEW = 6,
            GCS_VERBA = 0,
            GCS_VERBW = 4
        }

        /// <summary>
        /// Several members are 0, so MF_BYCOMMAND, MF_STRING, MF_ENABLED and MF_UNCHECKED are
        /// defaults that change nothing when OR-ed in.
        /// </summary>
        [Flags]
        internal enum MenuFlags : uint
        {
            MF_BYCOMMAND = 0,
            MF_BYPOSITION = 0x400,
            MF_CHECKED = 8,
            MF_DISABLED = 2,
            MF_ENABLED = 0,
            MF_GRAYED = 1,
            MF_HILITE = 0x80,
            MF_POPUP = 0x10,
            MF_SEPARATOR = 0x800,
            MF_STRING = 0,
            MF_UNCHECKED = 0
        }

        [Flags]
        internal enum TYMED
        {
            TYMED_ENHMF = 0x40,
            TYMED_FILE = 2,
            TYMED_GDI = 0x10,
            TYMED_HGLOBAL = 1,
            TYMED_ISTORAGE = 8,
            TYMED_ISTREAM = 4,
            TYMED_MFPICT = 0x20,
            TYMED_NULL = 0
        }

        [DllImport("user32", EntryPoint="CreatePopupMenu")]
        internal static extern HMenu CreatePopupMenu();

        /// <summary>
        /// With no CharSet given, text is marshaled as ANSI and the A-suffixed export is bound.
        /// </summary>
        [DllImport("user32", EntryPoint="AppendMenu")]
        internal static extern bool AppendMenu(HMenu hmenu, MenuFlags uflags, IntPtr uIDNewItemOrSubmenu, string text);

        /// <summary>
        /// position is an index when MF_BYPOSITION is set and a command ID otherwise; with
        /// MF_POPUP, uIDNewItemOrSubmenu holds the submenu handle.
        /// </summary>
        [DllImport("user32", EntryPoint="InsertMenu")]
        internal static extern bool InsertMenu(HMenu hmenu, int position, MenuFlags uflags, IntPtr uIDNewItemOrSubmenu, string text);

        /// <summary>
        /// An iFile of 0xFFFFFFFF returns the file count. Otherwise the name is copied into
        /// lpszFile, up to cch characters, and its length without the terminator is returned.
        /// </summary>
        [DllImport("shell32", EntryPoint="DragQueryFile")]
        internal static extern uint DragQueryFile(IntPtr hDrop, uint iFile, [Out] StringBuilder lpszFile, uint cch);

        /// <summary>
        /// The first bitmap is shown when the item is unchecked, the second when it is checked.
        /// </summary>
        [DllImport("user32", EntryPoint="SetMenuItemBitmaps")]
        internal static extern bool SetMenuItemBitmaps(HMenu hmenu, int position, MenuFlags uflags, IntPtr hBitmapUnchecked, IntPtr hBitmapChecked);

        /// <summary>
        /// Frees a GDI object, such as a bitmap returned by Bitmap.GetHbitmap.
        /// </summary>
        [DllImport("gdi32", EntryPoint="DeleteObject")]
        internal static extern bool DeleteObject(IntPtr hObject);

        /// <summary>
        /// CF_HDROP (15) is the format requested for the selected files.
        /// </summary>
        internal enum CLIPFORMAT : uint
        {
            CF_BITMAP = 2,
            CF_DIB = 8,
            CF_DIF = 5,
            CF_DSPBITMAP = 130,
            CF_DSPENHMETAFILE = 0x8e,
            CF_DSPMETAFILEPICT = 0x83,
            CF_DSPTEXT = 0x81,
            CF_ENHMETAFILE = 14,
            CF_GDIOBJFIRST = 0x300,
            CF_GDIOBJLAST = 0x3ff,
            CF_HDROP = 15,
            CF_LOCALE = 0x10,
            CF_MAX = 0x11,
            CF_METAFILEPICT = 3,
            CF_OEMTEXT = 7,
            CF_OWNERDISPLAY = 0x80,
            CF_PALETTE = 9,
            CF_PENDATA = 10,
            CF_PRIVATEFIRST = 0x200,
            CF_PRIVATELAST = 0x2ff,
            CF_RIFF = 11,
            CF_SYLK = 4,
            CF_TEXT = 1,
            CF_TIFF = 6,
            CF_UNICODETEXT = 13,
            CF_WAVE = 12
        }

        [StructLayout(LayoutKind.Sequential, CharSet=CharSet.Unicode)]
        internal struct CMINVOKECOMMANDINFO
        {
            public int cbSize;
            public uint fMask;
            public uint wnd;
            /// <summary>
            /// When the command is invoked by ID rather than by a verb string, this holds the
            /// command offset.
            /// </summary>
            public int verb;
            [MarshalAs(UnmanagedType.LPStr)]
            public string parameters;
            [MarshalAs(UnmanagedType.LPStr)]
            public string directory;
            public int Show;
            public uint HotKey;
            public uint hIcon;
        }

        /// <summary>
        /// Describes the data requested: lindex -1 asks for all of it, and ptd 0 means no target
        /// device.
        /// </summary>
        internal struct FORMATETC
        {
            public Win32.CLIPFORMAT cfFormat;
            public uint ptd;
            public Win32.DVASPECT dwAspect;
            public int lindex;
            public Win32.TYMED tymed;
        }

        /// <summary>
        /// Methods are listed in vtable order after IUnknown's; a different order would call the
        /// wrong slot.
        /// </summary>
        [ComImport, InterfaceType(ComInterfaceType.InterfaceIsIUnknown), Guid("000214e4-0000-0000-c000-000000000046")]
        internal interface IContextMenu
        {
            [PreserveSig]
            int QueryContextMenu(Win32.HMenu hmenu, uint iMenu, uint idCmdFirst, int idCmdLast, Win32.ContextMenuFlag uFlags);
            [PreserveSig]
            void InvokeCommand(IntPtr pici);
            [PreserveSig]
            void GetCommandString(uint idCmd, uint uFlags, IntPtr pwReserved, IntPtr pszName, uint cchMax);
        }

        /// <summary>
        /// Declared in vtable order so that GetData occupies its slot; BaseContextMenu calls only
        /// GetData.
        /// </summary>
        [ComImport, Guid("0000010e-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
        internal interface IDataObject
        {
            [PreserveSig]
            int GetData(ref Win32.FORMATETC format, ref Win32.STGMEDIUM medium);
            [PreserveSig]
            void GetDataHere(int a, ref Win32.STGMEDIUM b);
            [PreserveSig]
            int QueryGetData(int a);
            [PreserveSig]
            int GetCanonicalFormatEtc(int a, ref int b);
            [PreserveSig]
            int SetData(int a, int b, int c);
            [PreserveSig]
            int EnumFormatEtc(uint a, ref object b);
            [PreserveSig]
            int DAdvise(int a, uint b, object c, ref uint d);
            [PreserveSig]
            int DUnadvise(uint a);
            [PreserveSig]
            int EnumDAdvise(ref object a);
        }

        [ComImport, Guid("000214e8-0000-0000-c000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
        internal interface IShellExtInit
        {
            [PreserveSig]
            int Initialize(IntPtr pidlFolder, IntPtr lpdobj, uint hKeyProgID);
        }

        /// <summary>
        /// Wrapping a single IntPtr keeps the marshaled layout the same as a raw menu handle.
        /// </summary>
        internal struct HMenu
        {
            public IntPtr handle;
            public HMenu(IntPtr x)
            {
                this.handle = x;
            }
        }

        /// <summary>
        /// Field order follows the native STGMEDIUM: the storage type, then the handle
        /// BaseContextMenu reads after GetData, then the release pointer.
        /// </summary>
        internal struct STGMEDIUM
        {
            public uint tymed;
            public uint hGlobal;
            public uint pUnkForRelease;
        }
    }
}
