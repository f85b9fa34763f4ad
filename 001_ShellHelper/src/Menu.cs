/*
 * Registers a context-menu handler for every file type ("*") and gives it one popup with a single
 * command. Clicking the command writes the selected paths to a temporary file. It then starts a
 * program whose path is read from the registry, passing that file after -f.
 */
namespace ShellHelper
{
    using Microsoft.Win32;
    using System;
    using System.IO;
    using System.Runtime.InteropServices;
    using System.Text;

    [ComVisible(true), Guid("33b37c22-d345-401d-9392-de5ab9e18614")]
    public class Menu : BaseContextMenu
    {
        [ComRegisterFunction]
        public static void RegisterFunction(Type t)
        {
            // Called on COM registration; RegisterContextMenu writes the handler key under
            // HKEY_CLASSES_ROOT.
            RegisterContextMenu.Register("*", t.GUID);
        }

        private void PerformAct(string aAct)
        {
            string path = Path.GetTempFileName();
            FileStream stream = new FileStream(path, FileMode.Open, FileAccess.Write, FileShare.None);
            // One path per line, UTF-32 encoded, so the started program must read that encoding.
            StreamWriter writer = new StreamWriter(stream, Encoding.UTF32);
            for (int i = 0; i < base.Files.Length; i++)
            {
                writer.WriteLine(base.Files[i]);
            }
            writer.Close();
            stream.Close();
            stream.Dispose();
            string converterPath = "";
            RegistryKey key = Registry.LocalMachine.OpenSubKey(@"Software\BIPC\Paths", RegistryKeyPermissionCheck.ReadSubTree);
            if (key != null)
            {
                converterPath = (string) key.GetValue("BIP", "");
                key.Close();
            }
            // When the key or its value is absent nothing is started and the temporary file
            // remains.
            if (converterPath != "")
            {
                System.Diagnostics.Process.Start(converterPath, " -f \"" + path + "\"");
            }
        }

        private void mnu_Click(string aTag)
        {
            this.PerformAct(aTag);
        }

        [ComUnregisterFunction]
        public static void UnregisterFunction(Type t)
        {
            RegisterContextMenu.Unregister("*", t.GUID);
        }

        public override void AssembleMenu()
        {
            string caption = "Batch Convert";
            // Location 0 places the popup at the top of the shell menu. The child's Location 1
            // becomes its command offset, and its Tag "do" is what mnu_Click receives.
            MenuItems parentMenu = new MenuItems("&" + caption, 0, false, Icons.fx_main2, true, "");
            MenuItems childMenu = new MenuItems(" &" + caption + "...", 1, false, Icons.fx_main2, true, "do");
            childMenu.Click += new MenuItems.MenuClickHandler(this.mnu_Click);
            base.InsertMenu(parentMenu);
            base.AddMenu(parentMenu, childMenu);
        }
    }
}
