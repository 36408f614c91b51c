// The AutoCAD stand-in's host program: mono Host.exe [--drawing FILE] PLUGIN.dll...
// Opens a drawing (new, or the file), NETLOADs the plug-ins, then reads command lines from standard input.
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Autodesk.AutoCAD.StandIn;

namespace AutoCADHost
{
    internal static class Program
    {
        [STAThread]
        private static int Main(string[] args)
        {
            string drawing = null;
            var plugins = new List<string>();
            for (int i = 0; i < args.Length; i++)
            {
                if (args[i] == "--drawing" && i + 1 < args.Length) drawing = args[++i];
                else plugins.Add(args[i]);
            }
            Application.EnableVisualStyles();
            HostIO.Echo = Console.IsInputRedirected;
            HostIO.In = new PumpingReader();
            Host.BuiltIns["RCLICK"] = RightClick.Run;
            Host.Open(drawing);
            foreach (var p in plugins) Host.Load(p);
            HostIO.WriteLine("AutoCAD stand-in: " + plugins.Count + " plug-in(s) loaded. Type a command, LIST, SAVE file or QUIT.");
            Host.Loop();
            return 0;
        }

        /// <summary>Standard input, read while the windows that stay open (a palette) go on taking their input, as
        /// AutoCAD's do while its command line waits.</summary>
        private sealed class PumpingReader : System.IO.TextReader
        {
            public override string ReadLine()
            {
                var line = System.Threading.Tasks.Task.Run(() => Console.In.ReadLine());
                if (line.Wait(20)) return line.Result;
                var loop = new ApplicationContext();
                using (var timer = new Timer { Interval = 20 })
                {
                    timer.Tick += (s, e) => { if (line.IsCompleted) loop.ExitThread(); };
                    timer.Start();
                    Application.Run(loop);
                }
                return line.Result;
            }
        }
    }
}
