// Stand-in for WeightDetection's update program (a host program that can't be had here). The MES server
// stand-in serves this exe as check/检验终端3_update_<version>.exe, which PublicClass.checkUpdate downloads
// and starts. It installs nothing: it prints the version that its file name stands for and exits.
using System;
using System.IO;
using System.Reflection;

namespace Updater
{
    internal static class Program
    {
        private static void Main()
        {
            string name = Path.GetFileNameWithoutExtension(Assembly.GetEntryAssembly().Location);
            int at = name.LastIndexOf("_update_", StringComparison.Ordinal);
            Console.WriteLine("更新程序替身：版本 " + (at < 0 ? "未知" : name.Substring(at + "_update_".Length)) + "（不安装任何文件）");
        }
    }
}
