/*
 * Starts the application under a named global mutex and logs any unhandled exception to
 * touch_error.txt next to the executable. The first command-line argument, compared
 * case-insensitively, chooses which form runs. The "andon" path prepares device-status data before
 * showing frmDevStatus. The finally block releases and disposes the mutex when Run returns.
 */
using Sunny.UI;
using System;
using System.Windows.Forms;

namespace WeightDetection
{
    internal static class Program
    {
        /// <summary>
        /// Kept in a static field so the mutex stays alive for the whole message loop.
        /// </summary>
        static System.Threading.Mutex mutex;

        [STAThread]
        static void Main(string[] args)
        {
            bool createNew = true;
            // Passing true requests ownership at creation, and owned reports whether it was
            // granted; the "Global\" prefix makes the name visible across sessions.
            mutex = new System.Threading.Mutex(true, "Global\\WeightDetection", out bool owned);
            try
            {
                createNew = true;

                if (createNew)
                {
                    Application.EnableVisualStyles();
                    Application.SetCompatibleTextRenderingDefault(false);
                    // Both handlers overwrite the same file, so it keeps only the latest
                    // exception.
                    Application.ThreadException += (s, ex) =>
                    {
                        System.IO.File.WriteAllText(System.IO.Path.Combine(Application.StartupPath, "touch_error.txt"), ex.Exception.ToString());
                    };
                    AppDomain.CurrentDomain.UnhandledException += (s, ex) =>
                    {
                        System.IO.File.WriteAllText(System.IO.Path.Combine(Application.StartupPath, "touch_error.txt"), ex.ExceptionObject.ToString());
                    };
                    if (args.Length > 0 && args[0].Equals("pojuan", StringComparison.OrdinalIgnoreCase))
                    {
                        Application.Run(new frmCheck());
                    }
                    else if (args.Length > 0 && args[0].Equals("test", StringComparison.OrdinalIgnoreCase))
                    {
                        Application.Run(new frmReport("2002"));
                    }
                    else if (args.Length > 0 && args[0].Equals("task", StringComparison.OrdinalIgnoreCase))
                    {
                        Application.Run(new frmBindShelf("task"));
                    }
                    else if (args.Length > 0 && args[0].Equals("bangdin", StringComparison.OrdinalIgnoreCase))
                    {
                        Application.Run(new frmBindShelf("bangdin"));
                    }
                    else if (args.Length > 0 && args[0].Equals("tuiliao", StringComparison.OrdinalIgnoreCase))
                    {
                        Application.Run(new frmBindShelf("tuiliao"));
                    }
                    else if (args.Length > 0 && args[0].Equals("andon", StringComparison.OrdinalIgnoreCase))
                    {
                        // Initialize reads PublicClass.dataEntity, so getDataEntity runs first.
                        // The server status is then fetched so the form opens on the current
                        // state.
                        PublicClass.getDataEntity();
                        DeviceStatusManager.Initialize();
                        DeviceStatusManager.RefreshCurrentStatusFromServer();
                        Application.Run(new frmDevStatus(true, null));
                    }
                    else
                    {
                        // Any other argument is passed to frmLogin as is; with no arguments the
                        // login form is given "frmMain".
                        if (args.Length > 0)
                        {
                            Application.Run(new frmLogin(args[0])); 
                        }
                        else
                        {
                            Application.Run(new frmLogin("frmMain"));
                        }    
                    }
                }
                else
                {

                    System.Windows.Forms.MessageBox.Show("另一个实例已经在运行。", "应用程序错误",
                    System.Windows.Forms.MessageBoxButtons.OK,
                    System.Windows.Forms.MessageBoxIcon.Hand);
                }
            }
            finally
            {
                if (mutex != null)
                {
                    // ReleaseMutex is called only when ownership was granted, since releasing a
                    // mutex the thread does not own throws.
                    if (createNew && owned)
                        mutex.ReleaseMutex();
                    mutex.Dispose();
                }
            }
        }
    }
}
