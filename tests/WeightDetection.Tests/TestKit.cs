using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net.Sockets;
using System.Reflection;
using System.Text.RegularExpressions;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using Sunny.UI;

namespace WeightDetection.Tests
{
    /// <summary>Runs the built MES server stand-in (stubs/MesServer) on the port of data.txt's MesApiUrl.</summary>
    public static class MesServer
    {
        private static Process process;
        private static string baseUrl, db;

        static MesServer() => System.Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(typeof(Ui).TypeHandle);

        public static string Root
        {
            get
            {
                var dir = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory);
                while (dir != null && !File.Exists(Path.Combine(dir.FullName, "All.sln"))) dir = dir.Parent;
                return dir?.FullName ?? throw new InvalidOperationException("All.sln not found above the test folder");
            }
        }

        /// <summary>
        /// Starts the server once per test run with a fresh database; returns its base URL. Also makes the
        /// calling test thread the UI thread, as Ui.UseUiThread does.
        /// </summary>
        public static string Start()
        {
            Ui.UseUiThread();
            lock (typeof(MesServer))
            {
                if (process != null && !process.HasExited) return baseUrl;
                string data = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data.txt"));
                baseUrl = Regex.Match(data, "\"MesApiUrl\"\\s*:\\s*\"([^\"]+)\"").Groups[1].Value.TrimEnd('/');
                var uri = new Uri(baseUrl);
                string dll = Path.Combine(Root, "stubs", "MesServer", "bin", "Debug", "net10.0", "MesServer.dll");
                if (!File.Exists(dll)) throw new FileNotFoundException("build stubs/MesServer first", dll);
                // a server left behind by a test run that crashed is ended through its pid file
                string pidFile = Path.Combine(Path.GetTempPath(), "mes-test-" + uri.Port + ".pid");
                if (File.Exists(pidFile))
                {
                    string pid = File.ReadAllText(pidFile).Trim();
                    string cmd = File.Exists("/proc/" + pid + "/cmdline") ? File.ReadAllText("/proc/" + pid + "/cmdline") : "";
                    if (cmd.Contains("MesServer.dll") && cmd.Contains("mes-test-")) { Process.GetProcessById(int.Parse(pid)).Kill(); Thread.Sleep(500); }
                }
                if (CanConnect(uri.Port)) throw new InvalidOperationException("port " + uri.Port + " is already in use");
                db = Path.Combine(Path.GetTempPath(), "mes-test-" + Guid.NewGuid().ToString("N") + ".db");
                var psi = new ProcessStartInfo("dotnet", $"\"{dll}\" --urls http://127.0.0.1:{uri.Port} --db \"{db}\"")
                {
                    UseShellExecute = false,
                    RedirectStandardOutput = true,
                    RedirectStandardError = true,
                };
                process = Process.Start(psi);
                File.WriteAllText(pidFile, process.Id.ToString());
                process.OutputDataReceived += (s, e) => { };
                process.ErrorDataReceived += (s, e) => { if (e.Data != null) Console.Error.WriteLine("[MesServer] " + e.Data); };
                process.BeginOutputReadLine();
                process.BeginErrorReadLine();
                AppDomain.CurrentDomain.ProcessExit += (s, e) => Stop();
                AppDomain.CurrentDomain.DomainUnload += (s, e) => Stop();
                var until = DateTime.Now.AddSeconds(30);
                while (!CanConnect(uri.Port))
                {
                    if (process.HasExited || DateTime.Now > until) throw new InvalidOperationException("MesServer did not start");
                    Thread.Sleep(100);
                }
                return baseUrl;
            }
        }

        public static void Stop()
        {
            try { if (process != null && !process.HasExited) { process.Kill(); process.WaitForExit(2000); } } catch (Exception) { }
            File.Delete(db);
            File.Delete(Path.Combine(Path.GetTempPath(), "mes-test-" + new Uri(baseUrl).Port + ".pid"));
        }

        private static bool CanConnect(int port)
        {
            try { using (var c = new TcpClient()) { c.Connect("127.0.0.1", port); return true; } }
            catch (SocketException) { return false; }
        }
    }

    /// <summary>Drives forms the way a user does: private handlers, fields, waiting while the UI runs, dialog answers.</summary>
    public static class Ui
    {
        private const BindingFlags All = BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Static;

        /// <summary>Texts of the dialogs and tips shown so far.</summary>
        public static List<string> Messages { get; } = new List<string>();

        static Ui()
        {
            // the program reads data.txt from the current directory, as when started beside the exe
            Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory;
            UIMessageForm.MessageShown += (kind, text) => { lock (Messages) Messages.Add(text); };
            UIMessageForm.AutoAnswer = true;
            // Under Mono a blocking WebClient call waits for thread pool work of its own, and the forms make several
            // such calls at once from Task.Run; a pool that starts with one thread a core stalls them for seconds.
            ThreadPool.GetMinThreads(out int workers, out int ports);
            ThreadPool.SetMinThreads(Math.Max(workers, 32), ports);
        }

        /// <summary>
        /// Lets awaits in the forms' handlers continue on this thread, as in the program's message loop
        /// (xunit installs its own synchronization context, which would send them to other threads).
        /// </summary>
        public static void UseUiThread()
        {
            if (!(SynchronizationContext.Current is WindowsFormsSynchronizationContext))
                SynchronizationContext.SetSynchronizationContext(new WindowsFormsSynchronizationContext());
        }

        /// <summary>Modal dialogs shown from now on answer themselves with yes (OK) or no (Cancel).</summary>
        public static void Answer(bool yes) => UIMessageForm.AutoAnswer = yes;

        /// <summary>Calls a (private) method by name; a returned Task is awaited while the UI runs.</summary>
        public static object Call(object obj, string method, params object[] args)
        {
            UseUiThread();
            Type type = obj as Type ?? obj.GetType();
            MethodInfo m = null;
            for (Type t = type; t != null && m == null; t = t.BaseType)
                m = t.GetMethods(All | BindingFlags.DeclaredOnly).FirstOrDefault(x => x.Name == method && x.GetParameters().Length == args.Length);
            if (m == null) throw new MissingMethodException(type.Name, method);
            object result = m.Invoke(obj is Type ? null : obj, args);
            if (result is Task task)
            {
                WaitFor(() => task.IsCompleted, 30000);
                task.GetAwaiter().GetResult();
                var prop = task.GetType().GetProperty("Result");
                return prop != null && prop.PropertyType.Name != "VoidTaskResult" ? prop.GetValue(task) : null;
            }
            return result;
        }

        /// <summary>Reads a (private) field or property.</summary>
        public static T Get<T>(object obj, string name)
        {
            Type type = obj as Type ?? obj.GetType();
            object target = obj is Type ? null : obj;
            for (Type t = type; t != null; t = t.BaseType)
            {
                var f = t.GetField(name, All | BindingFlags.DeclaredOnly);
                if (f != null) return (T)f.GetValue(target);
                var p = t.GetProperty(name, All | BindingFlags.DeclaredOnly);
                if (p != null) return (T)p.GetValue(target);
            }
            throw new MissingMemberException(type.Name, name);
        }

        /// <summary>
        /// Runs an action that opens a modal form (a dialog or a WinForms MessageBox); once the form
        /// shows it is closed with the given result, and returned. whileShown runs first, while the form is up.
        /// </summary>
        public static Form Modal(Action open, DialogResult answer = DialogResult.Cancel, Action whileShown = null)
        {
            var before = new HashSet<Form>(Application.OpenForms.Cast<Form>());
            Form shown = null;
            Exception failed = null;
            var timer = new System.Windows.Forms.Timer { Interval = 100 };
            timer.Tick += (s, e) =>
            {
                var f = Application.OpenForms.Cast<Form>().FirstOrDefault(x => !before.Contains(x) && x.Visible && x.Modal);
                if (f == null) return;
                timer.Stop();
                try { whileShown?.Invoke(); } catch (Exception ex) { failed = ex; }
                shown = f;
                f.DialogResult = answer;
            };
            timer.Start();
            try { open(); } finally { timer.Dispose(); }
            if (failed != null) System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failed).Throw();
            return shown;
        }

        /// <summary>Runs the message loop until the condition holds; false when it times out.</summary>
        public static bool WaitFor(Func<bool> cond, int ms = 10000)
        {
            UseUiThread();
            var until = DateTime.Now.AddMilliseconds(ms);
            while (true)
            {
                Application.DoEvents();
                if (cond()) return true;
                if (DateTime.Now > until) return false;
                Thread.Sleep(10);
            }
        }
    }
}
