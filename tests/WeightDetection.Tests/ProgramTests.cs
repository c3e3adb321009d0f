/*
 * Covers the login form and the static helpers in Commons and DeviceStatusManager. Login is
 * checked against the test server. The helpers cover scale frame parsing for each configured scale
 * model, weight scaling by the configured ratio, rounding, summing today's cut CSV, reading serial
 * port settings, and the status transition table.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using RJCP.IO.Ports;
using Xunit;

namespace WeightDetection.Tests
{
    public class ProgramTests
    {
        private static frmLogin Login(string user, string password)
        {
            var login = new frmLogin();
            login.UserName = user;
            login.Password = password;
            // Calls the login button's handler directly, after setting the user and password
            // through the form's properties.
            Ui.Call(login, "FLogin_ButtonLoginClick", login, EventArgs.Empty);
            return login;
        }

        [Fact]
        public void LoginAcceptedOpensMainForm()
        {
            MesServer.Start();
            // Forms already open are excluded, so exactly one new frmMain must appear.
            var before = Application.OpenForms.OfType<frmMain>().ToList();
            var login = Login("admin", "admin123");
            Assert.True(login.IsLogin);
            var main = Application.OpenForms.OfType<frmMain>().Except(before).Single();
            Assert.Equal("admin", PublicClass.CurrentUsercode);
            main.Dispose();
            login.Dispose();
        }

        [Theory]
        [InlineData("admin", "wrong")]
        [InlineData("", "admin123")]
        public void LoginRefused(string user, string password)
        {
            MesServer.Start();
            Ui.Messages.Clear();
            var login = Login(user, password);
            Assert.False(login.IsLogin);
            Assert.Contains("用户名或者密码错误。", Ui.Messages);
            login.Dispose();
        }

        [Theory]
        [InlineData("上海耀华3190-A12", "wn0012.34kg", "12.34")]
        [InlineData("上海耀华3190-A12", "ST0012.34kg", "")]
        [InlineData("上海友生3100-B3", "gk43.2100nw", "12.34")]
        [InlineData("上海耀华3190-A2", "=43.2100", "12.34")]
        [InlineData("上海英展XK3150", "ST,GS,+0012.34kg", "12.34")]
        [InlineData("上海英展XK3150", "US,GS,+0012.34kg", "")]
        [InlineData("上海友声3100-B2", "02 00 34 12 00 03", "12.34")]
        [InlineData("上海耀华3190-A12", "wnERRkg", "")]
        public void ScaleReadings(string model, string reading, string weight)
        {
            // Each case sets dataEntity to just a scale model and a 1:1 ratio, so the model alone
            // decides how the frame is read. An empty result means the frame was rejected, for
            // example a prefix the model doesn't use or digits that don't parse.
            PublicClass.dataEntity = new PublicClass.data { CHENInputMode = model, biliA = 1, biliB = 1 };
            Assert.Equal(weight, Commons.getChenData(reading));
        }

        [Fact]
        public void ScaleRatioScalesWeight()
        {
            PublicClass.dataEntity = new PublicClass.data { CHENInputMode = "上海耀华3190-A12", biliA = 2, biliB = 4 };
            // With biliA = 2 and biliB = 4, the reading 12.34 becomes 12.34 × 2 / 4 = 6.17.
            Assert.Equal("6.17", Commons.getChenData("wn12.34kg"));
        }

        [Theory]
        [InlineData(12.3, 0.5, 12)]
        [InlineData(12.6, 0.5, 13)]
        [InlineData(12.36, 0.05, 12.4)]
        public void SimpleRound(double value, double precision, double expected)
        {
            // The last argument compares to six decimal places, which absorbs binary rounding in
            // double.
            Assert.Equal(expected, Commons.SimpleRound(value, precision), 6);
        }

        [Fact]
        public void CsvSumsCompletedCutsOfToday()
        {
            // The CSV folder comes from the csvHome key of the APP section.
            string dir = PublicClass.ReadIni("APP", "csvHome", "");
            Directory.CreateDirectory(dir);
            // Today's file is named with today's date as yyyyMMdd.
            File.WriteAllLines(Path.Combine(dir, "cuts_" + DateTime.Now.ToString("yyyyMMdd") + ".csv"), new[]
            {
                "MARKER,CUT STATE,CUT PERIMETER",
                "JOB77-A,Completed,12.5",
                "JOB77-B,Completed,2.5",
                "JOB77-C,Running,9",
                "JOB78,Completed,4",
            });
            File.WriteAllLines(Path.Combine(dir, "cuts_20000101.csv"), new[] { "MARKER,CUT STATE,CUT PERIMETER", "JOB77,Completed,100" });
            // Only the Completed rows JOB77-A and JOB77-B in today's file count: 12.5 + 2.5 = 15.
            // The Running row, JOB78 and the 100 in the old-dated file are left out.
            Assert.Equal(15, Commons.csvHasCutNo("JOB77"));
            Assert.Equal(0, Commons.csvHasCutNo("JOB79"));
        }

        [Fact]
        public void SerialConfigParsed()
        {
            // The setting is read as baud, parity, data bits, stop bits, with "e" meaning even
            // parity.
            var c = Commons.ParseSerialConfig("/tmp/ttyScale", "19200,e,7,2");
            Assert.Equal((19200, 7, Parity.Even, StopBits.Two), (c.BaudRate, c.DataBits, c.Parity, c.StopBits));
            // Fields that don't parse fall back to 9600 baud, 8 data bits, no parity and one stop
            // bit.
            c = Commons.ParseSerialConfig("/tmp/ttyScale", "fast,x");
            Assert.Equal((9600, 8, Parity.None, StopBits.One), (c.BaudRate, c.DataBits, c.Parity, c.StopBits));
            // A null setting still keeps the given port name.
            c = Commons.ParseSerialConfig("/tmp/ttyScale", null);
            Assert.Equal(("/tmp/ttyScale", 9600), (c.PortName, c.BaudRate));
        }

        [Fact]
        public void DeviceStatusTransitions()
        {
            PublicClass.getDataEntity();
            DeviceStatusManager.Initialize();
            // Settings are read before the rules are initialized, in the same order as OpenAndon.
            Assert.True(DeviceStatusManager.IsValidTransition("空闲", "生产开始"));
            Assert.True(DeviceStatusManager.IsValidTransition("生产开始", "生产结束"));
            Assert.False(DeviceStatusManager.IsValidTransition("生产开始", "休息开始"));
            Assert.False(DeviceStatusManager.IsValidTransition("空闲", "生产结束"));
            Assert.True(DeviceStatusManager.IsValidTransition("停机", "维修开始"));
            Assert.Contains("生产结束", DeviceStatusManager.GetTransitionTip("生产开始"));
        }
    }
}
