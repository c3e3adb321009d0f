/*
 * Sets the last-write time of files to TouchTime (now, unless set). DoTouch() touches every
 * existing file that an entry of Includes (a file name or a wildcard pattern such as dir/*.txt)
 * matches; DoTouch(name) touches one file and, with OptCreate, creates it empty when it is
 * missing. Each file raises OnFileCreated or OnFileTouched.
 */
using System;
using System.Collections.Generic;
using System.IO;

namespace Shell.NET.Core.Engines {
	public class TouchEngine {
		public delegate void FileCreated(string fname);
		public delegate void FileTouched(string fname, DateTime from, DateTime to);

		public event FileCreated OnFileCreated;
		public event FileTouched OnFileTouched;

		#region properties
		public bool OptCreate { get; set; }
		public DateTime TouchTime { get; set; } = DateTime.Now;
		public List<string> Includes { get; } = new List<string>();
		#endregion

		#region processing
		public void DoTouch() {
			foreach (string include in Includes) {
				string dir = Path.GetDirectoryName(include);
				dir = string.IsNullOrEmpty(dir) ? "." : dir;
				if (Directory.Exists(dir)) {
					foreach (string fname in Directory.GetFiles(dir, Path.GetFileName(include))) {
						DoTouch(fname);
					}
				}
			}
		}

		public void DoTouch(string name) {
			if (!File.Exists(name)) {
				if (OptCreate) {
					File.Create(name).Dispose();
					File.SetLastWriteTime(name, TouchTime);
					if (OnFileCreated != null) OnFileCreated(name);
				}
				return;
			}
			DateTime from = File.GetLastWriteTime(name);
			File.SetLastWriteTime(name, TouchTime);
			if (OnFileTouched != null) OnFileTouched(name, from, TouchTime);
		}
		#endregion
	}
}
