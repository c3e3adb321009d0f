/*
 * Base of a command-line program. A subclass registers its options in its constructor and
 * overrides Main. Enter reads the options (single letters, which may be grouped as in -cv; an
 * option with a value takes the rest of its group or the next argument), leaves the arguments
 * after them in m_opttail and runs Main. On an unknown option, a missing value or a missing
 * required option it writes the usage and returns 1.
 */
using System;
using System.Collections.Generic;
using System.IO;

namespace LR.App {
	public abstract class CmdLineApp {
		protected CmdLineApp() {
			StdOut = Console.Out;
		}

		protected void AddCmdLineOption(string name, char shortName, bool hasValue, bool required, string defaultValue, string usage, string description) {
			m_options.Add(new Option { Name = name, ShortName = shortName, HasValue = hasValue, Required = required, Value = defaultValue, Usage = usage, Description = description });
		}

		public int Enter(string[] args) {
			int i = 0;
			for (; i < args.Length && args[i].Length > 1 && args[i][0] == '-'; i++) {
				for (int k = 1; k < args[i].Length; k++) {
					char c = args[i][k];
					Option opt = m_options.Find(o => o.ShortName == c);
					if (opt == null) {
						return Usage("unknown option -" + c);
					}
					opt.Given = true;
					if (!opt.HasValue) {
						opt.Value = "true";
						continue;
					}
					if (k + 1 < args[i].Length) {
						opt.Value = args[i].Substring(k + 1);
					}
					else if (++i < args.Length) {
						opt.Value = args[i];
					}
					else {
						return Usage("missing value for -" + c);
					}
					break;
				}
			}
			Option missing = m_options.Find(o => o.Required && !o.Given);
			if (missing != null) {
				return Usage("missing option -" + missing.ShortName);
			}
			m_opttail = new string[args.Length - i];
			Array.Copy(args, i, m_opttail, 0, m_opttail.Length);
			return Main();
		}

		#region properties
		protected TextWriter StdOut { get; set; }

		protected virtual string[] UsageLines {
			get { return new string[0]; }
		}
		#endregion

		#region processing
		protected abstract int Main();

		// The option's value: the one given on the command line, "true" for a given option
		// without value, else its default value.
		protected string GetOptionValue(string name) {
			return m_options.Find(o => o.Name == name).Value;
		}
		#endregion

		#region private
		private int Usage(string error) {
			StdOut.WriteLine(error);
			foreach (string line in UsageLines) {
				StdOut.WriteLine(line);
			}
			foreach (Option opt in m_options) {
				StdOut.WriteLine("  {0,-10} {1}", opt.Usage, opt.Description);
			}
			return 1;
		}

		private class Option {
			public string Name, Value, Usage, Description;
			public char ShortName;
			public bool HasValue, Required, Given;
		}
		#endregion

		#region protected Data
		protected string[] m_opttail;
		private readonly List<Option> m_options = new List<Option>();
		#endregion
	}
}
