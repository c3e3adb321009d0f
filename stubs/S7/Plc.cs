// Stand-in for the Siemens S7 communication library (not served by any registry; the PLC is a
// device). Only the connection the program uses: open, close, is-connected, read an address.
// It opens no socket and contacts no network address: the IP address only names the PLC. The
// PLC's memory is a small text file that a run edits while the program runs: plc.txt beside
// the exe, or the file named by the environment variable S7_PLC_FILE. One "address = value" a
// line (a line starting with '#' is a comment); an address with DBX is a bit (0/1), DBW/DBD a
// number, anything else a string. Open creates a missing file; an address read that the file
// lacks is added to it empty, so the file lists what the program reads.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace S7.Net
{
    public class PlcException : Exception
    {
        public PlcException(string message) : base(message) { }
    }

    public class Plc : IDisposable
    {
        public string IP { get; }
        public bool IsConnected { get; private set; }
        public static string MemoryFile =>
            Environment.GetEnvironmentVariable("S7_PLC_FILE") is string f && f.Length > 0
                ? f : Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "plc.txt");

        public Plc(string ip)
        {
            if (string.IsNullOrWhiteSpace(ip)) throw new ArgumentException("PLC address missing", nameof(ip));
            IP = ip.Trim();
        }

        public void Open()
        {
            Write(FileMode.CreateNew, "# PLC memory of " + IP + " (S7 stand-in): address = value\n");
            IsConnected = true;
        }

        public void Close() => IsConnected = false;

        public void Dispose() => Close();

        /// <summary>Reads one address: bool for a bit (DBX), int for DBW/DBD, else the string.</summary>
        public object Read(string address)
        {
            if (!IsConnected) throw new PlcException("PLC " + IP + " not connected");
            var memory = Memory();
            if (!memory.TryGetValue(address, out string text))
            {
                Write(FileMode.Append, address + " = \n");
                text = "";
            }
            if (address.Contains(".DBX")) return text == "1" || text.Equals("true", StringComparison.OrdinalIgnoreCase);
            if (address.Contains(".DBW") || address.Contains(".DBD")) return int.TryParse(text, out int n) ? n : 0;
            return text;
        }

        // shared like the reads, so that a run rewriting the file meanwhile never collides with these writes
        private void Write(FileMode mode, string text)
        {
            try
            {
                using (var writer = new StreamWriter(new FileStream(MemoryFile, mode, FileAccess.Write, FileShare.ReadWrite | FileShare.Delete)))
                    writer.Write(text);
            }
            catch (IOException) when (mode == FileMode.CreateNew && File.Exists(MemoryFile)) { }   // the file is there already
        }

        private Dictionary<string, string> Memory()
        {
            if (!File.Exists(MemoryFile)) { IsConnected = false; throw new PlcException("PLC " + IP + " not reachable"); }
            var lines = new List<string>();
            // shared, so that a run may rewrite the file while the program reads it
            using (var reader = new StreamReader(new FileStream(MemoryFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite | FileShare.Delete)))
                for (string line; (line = reader.ReadLine()) != null;) lines.Add(line);
            return lines
                .Where(l => !l.TrimStart().StartsWith("#"))
                .Select(l => l.Split(new[] { '=' }, 2))
                .Where(p => p.Length == 2)
                .GroupBy(p => p[0].Trim())
                .ToDictionary(g => g.Key, g => g.First()[1].Trim());
        }
    }
}
