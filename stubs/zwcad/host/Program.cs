// Stand-in for the ZWCAD program (ZWCAD.exe / ZwHost.exe): a command-line CAD host around the stand-in library.
//
//   ZWCAD.exe --install                 writes the registry keys of a ZWCAD 2015 installation (this folder as its
//                                       location, a profile with support path and a menu file in the user's
//                                       application data folder) and ends
//   ZWCAD.exe [drawing.dwg] [--netload plugin.dll]... [--no-mnl]
//       opens the drawing (stand-in text format) or a new one, runs the profile's menu .mnl (its
//       (command "netload" "...") and (command "NAME") lines), loads the given plug-ins as NETLOAD does, then reads
//       command lines from stdin ("Command: " prompt) until the input ends or QUIT. Prompts of commands read their
//       answers from the same input (syntax: see the library's CommandLine.cs). Built-ins: NETLOAD, LIST, SAVE,
//       QSAVE, SAVEAS, -LAYER, VPLAYER, SETVAR, SCRIPT, -BOUNDARY, ZOOM, PSPACE, MSPACE. Palettes show as windows (needs a display, e.g. xvfb-run).
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using Microsoft.Win32;
using ZwcadStandin;

namespace ZwHost
{
    public static class Program
    {
        internal const string CurVer = "en-US";
        internal const string ProfileName = "Default";

        [STAThread]
        public static int Main(string[] args)
        {
            if (args.Any(a => a.Equals("--install", StringComparison.OrdinalIgnoreCase))) return Install();

            var netload = new List<string>();
            string drawing = null;
            bool runMnl = true;
            for (int i = 0; i < args.Length; i++)
            {
                string a = args[i];
                if ((a.Equals("--netload", StringComparison.OrdinalIgnoreCase) || a.Equals("/ld", StringComparison.OrdinalIgnoreCase)) && i + 1 < args.Length) netload.Add(args[++i]);
                else if (a.Equals("--no-mnl", StringComparison.OrdinalIgnoreCase)) runMnl = false;
                else if (a.StartsWith("/") && !File.Exists(a)) { /* host switches such as /p profile or /nologo */ if ((a == "/p" || a == "/b") && i + 1 < args.Length) i++; }
                else drawing = a;
            }

            var ui = new Control();
            ui.CreateControl();
            Host.MainThreadControl = ui;
            var stdout = new StreamWriter(Console.OpenStandardOutput()) { AutoFlush = true };
            Host.Output = stdout;
            Host.Input = new PumpingReader(Console.In);
            Host.EchoInput = Console.IsInputRedirected;
            Host.WriteLine("ZWCAD+ 2015 stand-in host (" + Path.GetDirectoryName(typeof(Program).Assembly.Location) + ")");

            try
            {
                if (drawing != null) Host.OpenDocument(drawing); else Host.NewDocument();
            }
            catch (Exception e)
            {
                Host.WriteLine("cannot open " + drawing + ": " + e.Message);
                Host.NewDocument();
            }

            if (runMnl) RunMenuLisp();
            foreach (var p in netload)
            {
                try { Host.LoadPlugin(p); }
                catch (Exception e) { Host.WriteLine("NETLOAD " + p + ": " + e.Message); }
            }

            Host.RunCommandLoop("\nCommand: ");
            Host.Shutdown();
            Host.WriteLine("");
            return Host.Errors.Count == 0 ? 0 : 1;
        }

        /// <summary>The profile's menu file with ".mnl" (a ".cui"/".cuix" extension replaced), run line by line.</summary>
        private static void RunMenuLisp()
        {
            string menu = ReadValue(Registry.CurrentUser, SupportPath.ProductKey + @"\Profiles\" + SupportPath.ProfileName + @"\CommonSettings", "MenuFile");
            if (string.IsNullOrEmpty(menu)) return;
            string ext = Path.GetExtension(menu);
            if (ext.StartsWith(".cui", StringComparison.OrdinalIgnoreCase)) menu = menu.Substring(0, menu.Length - ext.Length);
            string mnl = menu + ".mnl";
            string native = mnl.Replace('\\', Path.DirectorySeparatorChar);
            if (!File.Exists(native)) return;
            Host.WriteLine("loading " + native);
            foreach (var line in File.ReadAllLines(native))
            {
                string l = line.Trim();
                if (l.Length == 0 || l.StartsWith(";")) continue;
                Host.Execute(l);
            }
        }

        private static string ReadValue(RegistryKey root, string key, string name)
        {
            using (var k = root.OpenSubKey(key)) return k == null ? null : Convert.ToString(k.GetValue(name, ""));
        }

        /// <summary>The registry of a ZWCAD 2015 installation in this folder (what the launcher reads).</summary>
        private static int Install()
        {
            string dir = Path.GetDirectoryName(Path.GetFullPath(typeof(Program).Assembly.Location));
            // the user's own support folder (menu file and its .mnl), as the host keeps it under the user's profile
            string userSupport = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "ZWSoft", "ZWCAD", "2015", CurVer, "Support");
            Directory.CreateDirectory(userSupport);
            string product = SupportPath.VersionKey + "\\" + CurVer;
            using (var k = Registry.CurrentUser.CreateSubKey(SupportPath.VersionKey)) k.SetValue("CurVer", CurVer);
            using (var k = Registry.LocalMachine.CreateSubKey(@"SOFTWARE\ZWSOFT\ZWCAD\2015\" + CurVer))
            {
                k.SetValue("Location", dir);
                k.SetValue("ProductName", "ZWCAD+ 2015");
            }
            using (var k = Registry.CurrentUser.CreateSubKey(product + @"\Profiles")) k.SetValue("", ProfileName);
            using (var k = Registry.CurrentUser.CreateSubKey(product + @"\Profiles\" + ProfileName + @"\CommonSettings"))
                k.SetValue("MenuFile", Path.Combine(userSupport, "ZWCAD.cuix"));
            using (var k = Registry.CurrentUser.CreateSubKey(product + @"\Profiles\" + ProfileName + @"\Config"))
            {
                if (string.IsNullOrEmpty(Convert.ToString(k.GetValue("ZWCAD", "")))) k.SetValue("ZWCAD", userSupport + ";");
                k.SetValue("PLOTSTYLETABLEPATH", Path.Combine(dir, "PlotStyles"));
            }
            Console.WriteLine("ZWCAD+ 2015 stand-in installed: " + dir + " (CurVer " + CurVer + ", profile " + ProfileName + ")");
            return 0;
        }
    }

    /// <summary>Reads stdin on a background thread; ReadLine waits on the main thread while keeping the window
    /// messages (palettes, WinForms timers of the plug-in) going.</summary>
    internal sealed class PumpingReader : TextReader
    {
        private readonly BlockingCollection<string> lines = new BlockingCollection<string>();

        internal PumpingReader(TextReader source)
        {
            var t = new Thread(() =>
            {
                try
                {
                    string l;
                    while ((l = source.ReadLine()) != null) lines.Add(l);
                }
                catch (IOException) { }
                finally { lines.CompleteAdding(); }
            }) { IsBackground = true, Name = "stdin" };
            t.Start();
        }

        public override string ReadLine()
        {
            while (true)
            {
                string l;
                if (lines.TryTake(out l, 40)) return l;
                if (lines.IsCompleted) return null;
                Application.DoEvents();
            }
        }

        public override int Peek() { return -1; }
        public override int Read() { return -1; }
    }
}
