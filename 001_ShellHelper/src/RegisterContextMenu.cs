/*
 * Creates and removes the registry key through which the shell loads a context-menu handler for a
 * file type.
 */
namespace ShellHelper
{
    using Microsoft.Win32;
    using System;
    using System.Runtime.InteropServices;

    public class RegisterContextMenu
    {
        public static void Register(string type, Guid classGuid)
        {
            try
            {
                // Yields the braced GUID. For type "*" the key becomes
                // *\shellex\ContextMenuHandlers\{33b37c22-d345-401d-9392-de5ab9e18614}, whose
                // default value repeats the braced GUID.
                string name = string.Format("{{{0}}}", classGuid.ToString());
                string subkey = string.Format(@"{0}\shellex\ContextMenuHandlers\{1}", type, name);
                using (RegistryKey key = Registry.ClassesRoot.CreateSubKey(subkey))
                {
                    key.SetValue("", name);
                }
            }
            catch
            {
                // Nothing was registered: the caller (regasm) reports the failure.
                throw;
            }
        }

        public static void Unregister(string type, Guid classGuid)
        {
            try
            {
                string subKeyName = string.Format("{{{0}}}", classGuid.ToString());
                string name = string.Format(@"{0}\shellex\ContextMenuHandlers", type);
                using (RegistryKey key = Registry.ClassesRoot.OpenSubKey(name, true))
                {
                    // Passing false makes a missing handler key no error; other failures, an
                    // absent ContextMenuHandlers key among them, are swallowed.
                    key.DeleteSubKey(subKeyName, false);
                }
            }
            catch
            {
            }
        }
    }
}
