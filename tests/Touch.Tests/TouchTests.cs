/*
 * Runs the Touch command through TestApp, whose output goes to a StringWriter instead of the
 * console. The constructor makes a fresh temporary directory the current directory, and Dispose
 * restores the old one and deletes the directory with its contents. Relative file names therefore
 * land in the temporary directory. Output from every Run in a test collects in the same writer.
 */
using System;
using System.IO;
using ExtensionMethods;
using Shell.NET.Touch;
using Xunit;

public class TouchTests : IDisposable {
	class TestApp : App {
		public TestApp(TextWriter o) { StdOut = o; }
	}

	readonly string dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());
	readonly string home = Environment.CurrentDirectory;
	readonly StringWriter output = new StringWriter();

	public TouchTests() {
		Directory.CreateDirectory(dir);
		Environment.CurrentDirectory = dir;
	}

	public void Dispose() {
		Environment.CurrentDirectory = home;
		Directory.Delete(dir, true);
	}

	int Run(params string[] args) { return new TestApp(output).Enter(args); }

	[Fact]
	public void CreateReportsNewFile() {
		Assert.Equal(0, Run("-cv", "new.txt"));
		Assert.True(File.Exists("new.txt"));
		Assert.Equal("new.txt created" + Environment.NewLine, output.ToString());
	}

	[Fact]
	public void PatternGetsDateAndTime() {
		File.WriteAllText("a.txt", "");
		File.WriteAllText("b.txt", "");
		File.WriteAllText("c.log", "");
		Assert.Equal(0, Run("-v", "-d", "20200131", "-t", "101500", "*.txt"));
		Assert.Equal(new DateTime(2020, 1, 31, 10, 15, 0), File.GetLastWriteTime("a.txt"));
		Assert.Equal(new DateTime(2020, 1, 31, 10, 15, 0), File.GetLastWriteTime("b.txt"));
		Assert.NotEqual(2020, File.GetLastWriteTime("c.log").Year);
		// Splitting on "touching " gives one more piece than there are matches, so 2 means exactly
		// the two .txt files were reported.
		Assert.Equal(2, output.ToString().Split(new[] { "touching " }, StringSplitOptions.None).Length - 1);
	}

	[Fact]
	public void BadOptionShowsUsage() {
		Assert.Equal(1, Run("-x", "a.txt"));
		Assert.Contains("usage: Touch", output.ToString());
		Assert.Contains("-t time", output.ToString());
	}

	[Fact]
	public void OptionRules() {
		// Runs without a file name, because -d takes "-v"? No: -d is last and has no value to
		// take, so Run returns 1 and the usage text is written.
		Assert.Equal(1, Run("-v", "-d"));                  // value missing
		Assert.Contains("usage: Touch", output.ToString());
		Assert.Equal(0, Run("new.txt", "-c"));             // options come first: -c is a file name here
		// Test 597 shows -c is what creates files. Here it is read as a second file name, so
		// new.txt is not created.
		Assert.False(File.Exists("new.txt"));
		Assert.Equal(0, Run("-ct031500", "new.txt"));      // value glued to a group, date defaults to today
		Assert.Equal(DateTime.Today.AddHours(3).AddMinutes(15), File.GetLastWriteTime("new.txt"));
	}

	[Fact]
	public void To4ketaAndEmptyTo00() {
		// A two-digit year up to 79 maps to 20xx and 80 or above to 19xx. Blank input gives the
		// current year, and three digits or letters throw ArgumentException.
		Assert.Equal("2079", "79".To4keta());
		Assert.Equal("1980", "80".To4keta());
		Assert.Equal(DateTime.Now.ToString("yyyy"), " ".To4keta());
		Assert.Throws<ArgumentException>(() => "100".To4keta());
		Assert.Throws<ArgumentException>(() => "ab".To4keta());
		Assert.Equal("00", "".emptyTo00());
		Assert.Equal("7", "7".emptyTo00());
	}
}
