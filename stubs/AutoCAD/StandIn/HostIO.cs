// Part of the AutoCAD stand-in: the command line's input and output. The host reads standard input and
// writes standard output; tests put their own reader and writer here.
using System;
using System.Collections.Generic;
using System.IO;
namespace Autodesk.AutoCAD.StandIn
{
    public static partial class HostIO
    {
        public static TextReader In { get; set; } = Console.In;
        public static TextWriter Out { get; set; } = Console.Out;
        /// <summary>Prints each line read after its prompt (for a transcript when the input is a file or a pipe).</summary>
        public static bool Echo { get; set; }
        private static readonly LinkedList<string> pending = new LinkedList<string>();
        /// <summary>Lines that are read before the input (what SendStringToExecute queued).</summary>
        internal static void Prepend(IEnumerable<string> lines)
        {
            var node = pending.First;
            foreach (var l in lines) { if (node == null) pending.AddLast(l); else pending.AddBefore(node, l); }
        }
        /// <summary>The next line that was put before the input, or null.</summary>
        internal static string TakePending()
        {
            if (pending.Count == 0) return null;
            var line = pending.First.Value; pending.RemoveFirst();
            return line;
        }
        public static string ReadLine()
        {
            string line;
            if (pending.Count > 0) { line = pending.First.Value; pending.RemoveFirst(); }
            else line = In.ReadLine();
            if (Echo && line != null) Out.WriteLine(line);
            Out.Flush();
            return line;
        }
        public static void Write(string s) { Out.Write(s); Out.Flush(); }
        public static void WriteLine(string s) { Out.WriteLine(s); Out.Flush(); }
    }
}
