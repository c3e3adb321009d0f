/*
 * File name helpers.
 */
using System;
using System.IO;

namespace LR.IO {
	public static class FileUtil {
		// The path relative to the current directory; a path outside it stays full.
		public static string RelativeName(string path) {
			string full = Path.GetFullPath(path);
			string cur = Directory.GetCurrentDirectory().TrimEnd(Path.DirectorySeparatorChar) + Path.DirectorySeparatorChar;
			return full.StartsWith(cur, StringComparison.OrdinalIgnoreCase) ? full.Substring(cur.Length) : full;
		}
	}
}
