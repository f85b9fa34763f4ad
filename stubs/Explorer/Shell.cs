// Stand-in for the Windows shell (Explorer) on the side of a context-menu handler: it registers a
// handler assembly as regasm does, and right-clicks and clicks files as Explorer does, printing
// the menu that the handler built. The menus and the data object live in the native stand-ins
// libuser32.so and libshell32.so beside it.
//
//   Explorer <handler.dll> -register | -unregister
//   Explorer <handler.dll> <file>... [-click "<item text>"]
namespace Explorer
{
    using Microsoft.Win32;
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;
    using System.Reflection;
    using System.Runtime.InteropServices;
    using System.Text;
    using System.Threading;

    public static class Shell
    {
        /// <summary>The first command ID that the shell gives a handler.</summary>
        public const uint FirstCommand = 100;

        private const uint MF_BYPOSITION = 0x400, MF_SEPARATOR = 0x800, MIIM_CHECKMARKS = 8;
        private static readonly Guid IShellExtInit = new Guid("000214e8-0000-0000-c000-000000000046");
        private static readonly Guid IContextMenu = new Guid("000214e4-0000-0000-c000-000000000046");

        [StructLayout(LayoutKind.Sequential)]
        private struct MenuItemInfo
        {
            public uint cbSize, fMask, fType, fState, wID;
            public IntPtr hSubMenu, hbmpChecked, hbmpUnchecked;
        }

        /// <summary>CMINVOKECOMMANDINFO as the handler reads it: the command offset in the verb.</summary>
        [StructLayout(LayoutKind.Sequential)]
        private struct InvokeCommandInfo
        {
            public int cbSize;
            public uint fMask, hwnd;
            public int verb;
            public IntPtr parameters, directory;
            public int show;
            public uint hotKey, hIcon;
        }

        [DllImport("user32")] private static extern IntPtr CreatePopupMenu();
        [DllImport("user32")] private static extern int GetMenuItemCount(IntPtr menu);
        [DllImport("user32")] private static extern int GetMenuString(IntPtr menu, uint position, StringBuilder text, int max, uint flags);
        [DllImport("user32")] private static extern IntPtr GetSubMenu(IntPtr menu, int position);
        [DllImport("user32")] private static extern uint GetMenuItemID(IntPtr menu, int position);
        [DllImport("user32")] private static extern uint GetMenuState(IntPtr menu, uint position, uint flags);
        [DllImport("user32")] private static extern int GetMenuItemInfo(IntPtr menu, uint position, int byPosition, ref MenuItemInfo info);
        [DllImport("shell32")] private static extern IntPtr ExplorerCreateDataObject(uint count, string[] paths);

        /// <summary>Calls each class's ComRegisterFunction (or ComUnregisterFunction), as regasm does.</summary>
        public static void Register(Assembly handlers, bool register)
        {
            Type attribute = register ? typeof(ComRegisterFunctionAttribute) : typeof(ComUnregisterFunctionAttribute);
            foreach (Type type in handlers.GetExportedTypes().Where(t => t.IsClass && !t.IsAbstract))
            {
                foreach (MethodInfo method in type.GetMethods(BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Static | BindingFlags.FlattenHierarchy))
                {
                    if (method.IsDefined(attribute, false))
                    {
                        // Only the marked functions run here; regasm also writes each COM-visible
                        // class's CLSID registry entries itself, which this stub does not, so the
                        // handler's own register function is all that reaches the registry.
                        method.Invoke(null, new object[] { type });
                    }
                }
            }
        }

        /// <summary>The classes of the assembly whose GUID stands under HKCR\*\shellex\ContextMenuHandlers.</summary>
        public static IEnumerable<Type> Handlers(Assembly handlers)
        {
            using (RegistryKey key = Registry.ClassesRoot.OpenSubKey(@"*\shellex\ContextMenuHandlers"))
            {
                string[] names = key == null ? new string[0] : key.GetSubKeyNames();
                return handlers.GetExportedTypes().Where(t => t.IsClass && !t.IsAbstract && names.Contains("{" + t.GUID + "}", StringComparer.OrdinalIgnoreCase)).ToList();
            }
        }

        /// <summary>
        /// A right-click on the files: Initialize with a data object that holds them, then
        /// QueryContextMenu on a new popup menu, which is returned.
        /// </summary>
        public static IntPtr RightClick(object handler, params string[] files)
        {
            IntPtr dataObject = ExplorerCreateDataObject((uint) files.Length, files);
            // Explorer passes the ID list of the folder holding the files and the registry key of
            // their file type to Initialize; this stub passes null for the ID list and 0 for the
            // key.
            Call(handler, IShellExtInit, "Initialize", IntPtr.Zero, dataObject, 0u);
            IntPtr menu = CreatePopupMenu();
            MethodInfo query = Method(handler, IContextMenu, "QueryContextMenu");
            ParameterInfo[] parameters = query.GetParameters();
            query.Invoke(handler, new object[] {
                Activator.CreateInstance(parameters[0].ParameterType, menu), 0u, FirstCommand, 0x7FFF,
                Enum.ToObject(parameters[4].ParameterType, 0u) });
            return menu;
        }

        /// <summary>A click on the item of that text (its '&amp;' and outer spaces aside): InvokeCommand with its offset.</summary>
        public static bool Click(object handler, IntPtr menu, string text)
        {
            uint id = FindCommand(menu, text);
            if (id == uint.MaxValue)
            {
                return false;
            }
            // Only cbSize and the verb offset are set; Explorer also fills in its window handle
            // and a show command such as SW_SHOWNORMAL, whereas here hwnd is 0 and show is 0
            // (SW_HIDE).
            InvokeCommandInfo info = new InvokeCommandInfo { verb = (int) (id - FirstCommand) };
            info.cbSize = Marshal.SizeOf(info);
            IntPtr pointer = Marshal.AllocHGlobal(info.cbSize);
            Marshal.StructureToPtr(info, pointer, false);
            Call(handler, IContextMenu, "InvokeCommand", pointer);
            Marshal.FreeHGlobal(pointer);
            return true;
        }

        /// <summary>The command ID of the item of that text, in the menu or its submenus; uint.MaxValue when none.</summary>
        public static uint FindCommand(IntPtr menu, string text)
        {
            for (int i = 0; i < GetMenuItemCount(menu); i++)
            {
                IntPtr submenu = GetSubMenu(menu, i);
                uint id = submenu != IntPtr.Zero ? FindCommand(submenu, text) : (Plain(Text(menu, i)) == Plain(text) ? GetMenuItemID(menu, i) : uint.MaxValue);
                if (id != uint.MaxValue)
                {
                    return id;
                }
            }
            return uint.MaxValue;
        }

        /// <summary>The menu, an item a line: its text, then its submenu, command ID and bitmap.</summary>
        public static string Describe(IntPtr menu, string indent = "")
        {
            StringBuilder result = new StringBuilder();
            for (int i = 0; i < GetMenuItemCount(menu); i++)
            {
                MenuItemInfo info = new MenuItemInfo { fMask = MIIM_CHECKMARKS };
                info.cbSize = (uint) Marshal.SizeOf(info);
                GetMenuItemInfo(menu, (uint) i, 1, ref info);
                string bitmap = info.hbmpChecked != IntPtr.Zero || info.hbmpUnchecked != IntPtr.Zero ? ", bitmap" : "";
                IntPtr submenu = GetSubMenu(menu, i);
                if ((GetMenuState(menu, (uint) i, MF_BYPOSITION) & MF_SEPARATOR) != 0)
                {
                    result.AppendLine(indent + "----");
                }
                else if (submenu != IntPtr.Zero)
                {
                    result.AppendLine(string.Format("{0}\"{1}\" (submenu{2})", indent, Text(menu, i), bitmap));
                    result.Append(Describe(submenu, indent + "    "));
                }
                else
                {
                    result.AppendLine(string.Format("{0}\"{1}\" (command {2}{3})", indent, Text(menu, i), GetMenuItemID(menu, i), bitmap));
                }
            }
            return result.ToString();
        }

        private static string Text(IntPtr menu, int position)
        {
            StringBuilder text = new StringBuilder(1024);
            GetMenuString(menu, (uint) position, text, text.Capacity, MF_BYPOSITION);
            return text.ToString();
        }

        private static string Plain(string text)
        {
            return text.Replace("&", "").Trim();
        }

        private static MethodInfo Method(object handler, Guid iid, string name)
        {
            Type contract = handler.GetType().GetInterfaces().Single(i => i.GUID == iid);
            return contract.GetMethod(name);
        }

        private static object Call(object handler, Guid iid, string name, params object[] arguments)
        {
            return Method(handler, iid, name).Invoke(handler, arguments);
        }

        /// <summary>Waits, up to a minute, until the programs that this process started have ended.</summary>
        private static void WaitForChildren()
        {
            string self = System.Diagnostics.Process.GetCurrentProcess().Id.ToString();
            for (int i = 0; i < 600 && Directory.GetDirectories("/proc").Any(d => IsChildOf(d, self)); i++)
            {
                Thread.Sleep(100);
            }
        }

        private static bool IsChildOf(string process, string parent)
        {
            try
            {
                string stat = File.ReadAllText(Path.Combine(process, "stat"));
                return stat.Substring(stat.LastIndexOf(')') + 2).Split(' ')[1] == parent;
            }
            catch (Exception)
            {
                return false;
            }
        }

        public static int Main(string[] args)
        {
            if (args.Length < 2)
            {
                Console.Error.WriteLine("usage: Explorer <handler.dll> -register | -unregister | <file>... [-click \"<item text>\"]");
                return 2;
            }
            Assembly handlers = Assembly.LoadFrom(args[0]);
            if (args[1] == "-register" || args[1] == "-unregister")
            {
                Register(handlers, args[1] == "-register");
                Console.WriteLine("{0} {1}", args[1] == "-register" ? "Registered" : "Unregistered", args[0]);
                return 0;
            }
            int clickAt = Array.IndexOf(args, "-click");
            string[] files = args.Skip(1).Take((clickAt < 0 ? args.Length : clickAt) - 1).Select(Path.GetFullPath).ToArray();
            foreach (Type type in Handlers(handlers))
            {
                object handler = Activator.CreateInstance(type);
                IntPtr menu = RightClick(handler, files);
                Console.WriteLine("{0} {{{1}}}:", type.FullName, type.GUID);
                Console.Write(Describe(menu, "    "));
                if (clickAt >= 0 && clickAt + 1 < args.Length)
                {
                    Console.WriteLine(Click(handler, menu, args[clickAt + 1]) ? "Clicked \"{0}\"" : "No item \"{0}\"", args[clickAt + 1]);
                    WaitForChildren();
                }
            }
            return 0;
        }
    }
}
