/*
 * Drives the ShellHelper context-menu handler through the Explorer shell class: registering and
 * unregistering it, right-clicking one, several or no files and comparing the printed menu text,
 * and clicking items by their text. Each test instance works in its own temporary folder, named
 * with a fresh GUID, and remembers the converter path value under HKLM\Software\BIPC\Paths,
 * writing it back on Dispose because several tests overwrite it. A click's effect is observed
 * through a shell script set as the converter, which writes its arguments to a file beside itself
 * that the tests then poll for.
 */
namespace ShellHelperTests
{
    using Explorer;
    using Microsoft.Win32;
    using ShellHelper;
    using System;
    using System.IO;
    using System.Linq;
    using System.Text;
    using System.Threading;
    using Xunit;

    /// <summary>The shell entry, as the shell's stand-in loads, right-clicks and clicks it.</summary>
    public class ShellHelperTests : IDisposable
    {
        /// <summary>
        /// Handlers looks for the braced, case-insensitive GUID under this same parent key, so this
        /// key decides whether the class counts as a handler.
        /// </summary>
        private const string HandlerKey = @"*\shellex\ContextMenuHandlers\{33b37c22-d345-401d-9392-de5ab9e18614}";
        private readonly object savedConverter;
        private readonly string folder = Path.Combine(Path.GetTempPath(), "shell tests", Guid.NewGuid().ToString("N"));

        public ShellHelperTests()
        {
            Directory.CreateDirectory(this.folder);
            // GetValue gives null when the key or the value is absent; Dispose then passes that
            // null on, and SetConverter deletes the value.
            this.savedConverter = Registry.GetValue(@"HKEY_LOCAL_MACHINE\Software\BIPC\Paths", "BIP", null);
        }

        public void Dispose()
        {
            SetConverter((string) this.savedConverter);
        }

        private string[] Files(int count)
        {
            // Only paths are built, with a space in each name and numbered from 1 ("picture
            // 1.png", ...); no file is created, and a count of 0 gives an empty array.
            return Enumerable.Range(1, count).Select(i => Path.Combine(this.folder, "picture " + i + ".png")).ToArray();
        }

        private static void SetConverter(string path)
        {
            using (RegistryKey key = Registry.LocalMachine.CreateSubKey(@"Software\BIPC\Paths"))
            {
                if (path == null)
                {
                    // With false, DeleteValue does not throw when the value is already absent.
                    key.DeleteValue("BIP", false);
                }
                else
                {
                    key.SetValue("BIP", path);
                }
            }
        }

        /// <summary>A script, at a path with a space, that records the arguments it was started with.</summary>
        private string RecordingConverter()
        {
            string script = Path.Combine(this.folder, "record args.sh");
            // $0 is the script's own path, so each argument lands on its own line in "record
            // args.sh.txt"; the space in that path means the converter must be started with its
            // path quoted.
            File.WriteAllText(script, "#!/bin/sh\nprintf '%s\\n' \"$@\" > \"$0.txt\"\n");
            System.Diagnostics.Process.Start("chmod", "+x \"" + script + "\"").WaitForExit();
            return script;
        }

        private static string[] WaitForLines(string path, int seconds)
        {
            for (int i = 0; i < seconds * 10 && !File.Exists(path); i++)
            {
                Thread.Sleep(100);
            }
            // The extra 200 ms lets the script finish writing after the file appears; with seconds
            // = 20 the loop polls up to 200 times, and null means the file never showed.
            Thread.Sleep(200);
            return File.Exists(path) ? File.ReadAllLines(path) : null;
        }

        [Fact]
        public void RegisterAddsTheHandlersKeyAndUnregisterRemovesIt()
        {
            bool wasRegistered = Registry.ClassesRoot.OpenSubKey(HandlerKey) != null;
            try
            {
                Shell.Register(typeof(Menu).Assembly, true);
                Assert.NotNull(Registry.ClassesRoot.OpenSubKey(HandlerKey));
                Assert.Contains(typeof(Menu), Shell.Handlers(typeof(Menu).Assembly));
                Shell.Register(typeof(Menu).Assembly, false);
                Assert.Null(Registry.ClassesRoot.OpenSubKey(HandlerKey));
            }
            finally
            {
                // If the key existed before the test, the handler's own register function is
                // called to restore it.
                if (wasRegistered)
                {
                    Menu.RegisterFunction(typeof(Menu));
                }
            }
        }

        [Fact]
        public void OneOrSeveralFilesGetTheBatchConvertSubmenu()
        {
            // The command gets 101, one above the shell's first ID of 100; the item text keeps its
            // leading space and '&' here, while Click compares text with both removed.
            string expected = "\"&Batch Convert\" (submenu, bitmap)\n    \" &Batch Convert...\" (command 101, bitmap)\n";
            Assert.Equal(expected, Shell.Describe(Shell.RightClick(new Menu(), this.Files(1))).Replace("\r", ""));
            Assert.Equal(expected, Shell.Describe(Shell.RightClick(new Menu(), this.Files(3))).Replace("\r", ""));
            // The shell may ask the same handler for its menu again.
            Menu again = new Menu();
            Shell.RightClick(again, this.Files(1));
            Assert.Equal(expected, Shell.Describe(Shell.RightClick(again, this.Files(1))).Replace("\r", ""));
        }

        [Fact]
        public void NoFileOrSeveralFilesWithoutMultiSelectGetNoMenu()
        {
            // No files gives a data object with a count of 0.
            Assert.Equal("", Shell.Describe(Shell.RightClick(new Menu(), this.Files(0))));
            Menu single = new Menu { AllowMultiSelect = false };
            Assert.Equal("", Shell.Describe(Shell.RightClick(single, this.Files(2))));
            Assert.NotEqual("", Shell.Describe(Shell.RightClick(new Menu { AllowMultiSelect = false }, this.Files(1))));
        }

        [Fact]
        public void BatchConvertWritesTheListAndStartsTheConverterWithIt()
        {
            string converter = this.RecordingConverter();
            SetConverter(converter);
            Menu menu = new Menu();
            string[] files = this.Files(2);
            // "Batch Convert..." matches " &Batch Convert..." because the shell strips '&' and
            // trims before comparing.
            Assert.True(Shell.Click(menu, Shell.RightClick(menu, files), "Batch Convert..."));
            string[] arguments = WaitForLines(converter + ".txt", 20);
            Assert.NotNull(arguments);
            Assert.Equal("-f", arguments[0]);
            Assert.Equal(files, File.ReadAllLines(arguments[1], Encoding.UTF32));
            // The list file must start with the UTF-32 little-endian byte order mark; ReadAllLines
            // with Encoding.UTF32 above also reads little-endian.
            Assert.Equal(new byte[] { 0xFF, 0xFE, 0, 0 }, File.ReadAllBytes(arguments[1]).Take(4).ToArray());
        }

        [Fact]
        public void NothingStartsWhenTheConverterIsMissingOrEmpty()
        {
            string converter = this.RecordingConverter();
            // null deletes the value and "" stores an empty string; in both cases the item is
            // still found and clicked, so Click returns true.
            foreach (string value in new[] { null, "" })
            {
                SetConverter(value);
                Menu menu = new Menu();
                Assert.True(Shell.Click(menu, Shell.RightClick(menu, this.Files(1)), "Batch Convert..."));
            }
            // The shorter 2-second wait suffices, as the file should never appear.
            Assert.Null(WaitForLines(converter + ".txt", 2));
        }

        private class TopLevelCommand : BaseContextMenu
        {
            public string Clicked;

            public override void AssembleMenu()
            {
                MenuItems item = new MenuItems("Top", 0, false, null, false, "top tag");
                item.Click += tag => this.Clicked = tag;
                this.InsertMenu(item);
            }
        }

        [Fact]
        public void ACommandStraightOnTheShellsMenuRunsItsClick()
        {
            TopLevelCommand handler = new TopLevelCommand();
            IntPtr menu = Shell.RightClick(handler, this.Files(1));
            // The single item sits straight on the shell's menu with ID 100, the first command ID,
            // so its offset is 0.
            Assert.Equal("\"Top\" (command 100)\n", Shell.Describe(menu).Replace("\r", ""));
            Assert.True(Shell.Click(handler, menu, "Top"));
            // The click handler receives the tag string passed to the MenuItems constructor.
            Assert.Equal("top tag", handler.Clicked);
        }
    }
}
