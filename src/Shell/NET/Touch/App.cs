/*
 * Connects a command-line front end to a TouchEngine. The constructor registers the create, date,
 * time and verbose options. The overridden Main attaches handlers to the engine's created and
 * touched events, then passes the trailing arguments to the engine. With the create option each
 * argument is touched on its own; otherwise all of them go into the engine's include list for a
 * single pass. The handlers write one line per file, and only when reporting is on.
 */
using System;
using System.Collections.Generic;
using LR.App;
using LR.IO;
using Shell.NET.Core.Engines;

namespace Shell.NET.Touch {
	public class App : CmdLineApp {
		protected App() {
			// create
			AddCmdLineOption("create", 'c', false, false, "false", "-c", "create file if it doesn't exit.");
            // date 
            AddCmdLineOption("date", 'd', true , false, "", "-d date", "set date YYYYMMDD.");
            // time
            AddCmdLineOption("time", 't', true, false, "", "-t time", "set time HHMMSS.");
            // report
            AddCmdLineOption("verbose", 'v', false, false, "false", "-v", "report touched files.");
        }

        [STAThread]
        static void Main(string[] args) {
			App theApp = new App();
			Environment.Exit(theApp.Enter(args));
		}


		#region properties
		protected override string[] UsageLines {
			get {
				return new string[] { "usage: Touch [-cv][-d YYYYMMDD][-t HHMMSS] [filename*|filepattern*]" };
			}
		}
		#endregion

		#region processing

		protected override int Main() {
			m_optReport = bool.Parse(GetOptionValue("verbose"));
			m_engine.OptCreate = bool.Parse(GetOptionValue("create"));
			string d = GetOptionValue("date"), t = GetOptionValue("time");
			DateTime now = m_engine.TouchTime;
			m_engine.TouchTime = new DateTime(ParseValue(d, 0, 4, now.Year), ParseValue(d, 4, 2, now.Month), ParseValue(d, 6, 2, now.Day),
				ParseValue(t, 0, 2, now.Hour), ParseValue(t, 2, 2, now.Minute), ParseValue(t, 4, 2, now.Second));

			// Handlers are attached before any DoTouch call, so events raised while touching are
			// reported.
			m_engine.OnFileCreated += new TouchEngine.FileCreated(OnFileCreated);
			m_engine.OnFileTouched += new TouchEngine.FileTouched(OnFileTouched);

			if (m_opttail != null && m_opttail.Length > 0) {
				if (m_engine.OptCreate) {
					foreach (string entry in m_opttail) {
						m_engine.DoTouch(entry);
					}
				}
				else {
					m_engine.Includes.AddRange(m_opttail);
					m_engine.DoTouch();
				}
			}


			// Returns 0 whenever it completes, however many files matched.
			return 0;
		}
		#endregion

		#region private

		void OnFileCreated(string fname) {
			if (m_optReport) {
				StdOut.WriteLine( "{0} created", FileUtil.RelativeName(fname) );
			}
		}
		void OnFileTouched(string fname, DateTime from, DateTime to) {
			if (m_optReport) {
				// The format puts the from value ahead of the relative file name.
				StdOut.WriteLine("touching {1} {0}", FileUtil.RelativeName(fname), from);
			}
		}
		private int ParseValue(String src, int from, int len, int dflt) {
			try {
				return int.Parse(src.Substring(from, len));
			}
			catch (Exception) {
				return dflt;
			}
		}
		#endregion

		#region private Data
		private bool  m_optReport = false;
		private TouchEngine m_engine = new TouchEngine();
		#endregion
	}
}
