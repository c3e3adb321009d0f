// Stand-in for the Grid++Report print engine (gregn6Lib, a Windows COM component): no renderer
// and no printer. LoadFromFile reads the detail query (QuerySQL) from the .grf template; printing
// raises FetchRecord so the program fills the records, then writes the filled parameters and
// records to print-output.txt beside the program and to the console.
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Text.RegularExpressions;

namespace gregn6Lib
{
    public delegate void FetchRecordEventHandler();

    public class GridppReport
    {
        public event FetchRecordEventHandler FetchRecord;

        private string fileName;
        public ParameterCollection Parameters { get; } = new ParameterCollection();
        public Printer Printer { get; } = new Printer();
        public DetailGrid DetailGrid { get; } = new DetailGrid();

        public bool LoadFromFile(string fileName)
        {
            string text = File.ReadAllText(fileName);
            this.fileName = fileName;
            DetailGrid.Recordset.Clear();
            Match m = Regex.Match(text, "QuerySQL\\s*=\\s*'((?:[^']|'')*)'");
            if (m.Success)
                DetailGrid.Recordset.QuerySQL = m.Groups[1].Value.Replace("''", "'");
            else
            {
                m = Regex.Match(text, "\"QuerySQL\"\\s*:\\s*\"((?:[^\"\\\\]|\\\\.)*)\"");
                DetailGrid.Recordset.QuerySQL = m.Success ? Regex.Unescape(m.Groups[1].Value) : "";
            }
            return true;
        }

        public IGRField FieldByName(string name) => DetailGrid.Recordset.Fields.Field(name);

        /// <summary>
        /// modal and showPrintDialog are ignored. Unlike Grid++Report, no preview window or printer
        /// dialog appears, and both calls only write the text record.
        /// </summary>
        public void PrintPreview(bool modal) => Output("preview");

        public void Print(bool showPrintDialog) => Output("print");

        private void Output(string mode)
        {
            DetailGrid.Recordset.Clear();
            FetchRecord?.Invoke();
            var sb = new StringBuilder();
            sb.AppendLine($"[{mode}] {Path.GetFileName(fileName)} copies={Printer.Copies} {DateTime.Now:yyyy-MM-dd HH:mm:ss}");
            foreach (var p in Parameters.All) sb.AppendLine($"  {p.Name}={p.AsString}");
            foreach (var record in DetailGrid.Recordset.Records)
            {
                var cells = new List<string>();
                foreach (var kv in record) cells.Add(kv.Key + "=" + kv.Value);
                sb.AppendLine("  record: " + string.Join("; ", cells));
            }
            Console.Write(sb.ToString());
            File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "print-output.txt"), sb.ToString(), new UTF8Encoding(false));
        }
    }

    public class Printer
    {
        public int Copies { get; set; } = 1;
    }

    public class IGRParameter
    {
        public string Name { get; internal set; }
        public string AsString { get; set; }
    }

    public class ParameterCollection
    {
        private readonly Dictionary<string, IGRParameter> items = new Dictionary<string, IGRParameter>();
        internal IEnumerable<IGRParameter> All => items.Values;

        public IGRParameter this[string name]
        {
            get
            {
                if (!items.TryGetValue(name, out var p)) items[name] = p = new IGRParameter { Name = name };
                return p;
            }
        }
    }

    public class DetailGrid
    {
        public Recordset Recordset { get; } = new Recordset();
    }

    public class IGRField
    {
        internal Recordset Owner;
        public string Name { get; internal set; }
        public string AsString
        {
            get => Owner.Current != null && Owner.Current.TryGetValue(Name, out var v) ? v : null;
            set { if (Owner.Current != null) Owner.Current[Name] = value; }
        }
    }

    public class FieldCollection
    {
        private readonly Recordset owner;
        private readonly Dictionary<string, IGRField> items = new Dictionary<string, IGRField>();
        internal FieldCollection(Recordset owner) { this.owner = owner; }

        public IGRField Field(string name)
        {
            if (!items.TryGetValue(name, out var f)) items[name] = f = new IGRField { Name = name, Owner = owner };
            return f;
        }
    }

    public class Recordset
    {
        internal readonly List<Dictionary<string, string>> Records = new List<Dictionary<string, string>>();
        internal Dictionary<string, string> Current;

        public Recordset() { Fields = new FieldCollection(this); }

        public string QuerySQL { get; set; } = "";
        public FieldCollection Fields { get; }

        public void Append() { Current = new Dictionary<string, string>(); }

        public void Post()
        {
            if (Current != null) Records.Add(Current);
            Current = null;
        }

        internal void Clear() { Records.Clear(); Current = null; }
    }
}
