/*
 * Static helpers for a serial-port weighing setup. A "baud,parity,databits,stopbits" string
 * becomes a SerialPortConfig, which OpenSerialPort applies to an RJCP SerialPortStream along with
 * a caller-supplied DataReceived handler; CloseSerialPort must get that same handler back to
 * detach it. getChenData turns a raw scale reading into a scaled weight string, choosing its
 * parsing by the model name in the shared PublicClass.dataEntity and using Reverse, strToHexByte
 * or ParseBCD as that model needs. The remaining helpers format dates as yyyyMMdd, snap a value to
 * a precision step, and total cut perimeters from today's CSV files.
 */
using System;
using System.IO;
using System.Data.OleDb;  //调用OLEDB类所需引用的命名空间
using System.Data.SqlClient;
using System.Windows.Forms;
using System.Text;
using System.Text.RegularExpressions;
using static System.Windows.Forms.VisualStyles.VisualStyleElement;
using RJCP.IO.Ports;

namespace WeightDetection
{
    public static class Commons
    {
        /// <summary>
        /// Fields are read by position as baud,parity,databits,stopbits; for example "19200,e,7,2"
        /// gives 19200 baud, Even, 7 data bits and Two stop bits, and any field that is absent or
        /// unparsable falls back to 9600, None, 8 or One.
        /// </summary>
        public static SerialPortConfig ParseSerialConfig(string portName, string configString, string defaultConfig = "9600,n,8,1")
        {
            var config = configString ?? defaultConfig;
            // Split always returns at least one element, so parts[0] exists even for an empty
            // string, which then fails TryParse and yields 9600.
            var parts = config.Split(',');

            int baudRate = int.TryParse(parts[0], out int br) ? br : 9600;
            int dataBits = parts.Length > 2 && int.TryParse(parts[2], out int db) ? db : 8;

            Parity parity = Parity.None;
            // Upper-casing lets both "n" and "N" match; an unknown letter falls to None.
            switch ((parts.Length > 1 ? parts[1].ToUpper() : "N"))
            {
                case "N": parity = Parity.None; break;
                case "M": parity = Parity.Mark; break;
                case "O": parity = Parity.Odd; break;
                case "E": parity = Parity.Even; break;
                case "S": parity = Parity.Space; break;
                default: parity = Parity.None; break;
            }

            StopBits stopBits = StopBits.One;
            // Only "1" and "2" are recognised, so a value such as "1.5" ends up as One.
            switch ((parts.Length > 3 ? parts[3].ToUpper() : "1"))
            {
                case "1": stopBits = StopBits.One; break;
                case "2": stopBits = StopBits.Two; break;
                default: stopBits = StopBits.One; break;
            }

            return new SerialPortConfig
            {
                PortName = portName,
                BaudRate = baudRate,
                DataBits = dataBits,
                Parity = parity,
                StopBits = stopBits
            };
        }

        /// <summary>
        /// Returns an open port, or null with the exception message in error; the caller keeps the
        /// port and later passes it, with the same handler, to CloseSerialPort.
        /// </summary>
        public static SerialPortStream OpenSerialPort(SerialPortConfig config, EventHandler<SerialDataReceivedEventArgs> dataReceivedHandler, out string error)
        {
            error = null;
            SerialPortStream serialPort = null;
            try
            {
                serialPort = new SerialPortStream
                {
                    PortName = config.PortName,
                    BaudRate = config.BaudRate,
                    DataBits = config.DataBits,
                    Parity = config.Parity,
                    StopBits = config.StopBits
                };
                // The handler is attached before Open so it is in place as soon as the port starts
                // receiving.
                serialPort.DataReceived += dataReceivedHandler;
                serialPort.Open();
                return serialPort;
            }
            catch (Exception ex)
            {
                // Disposes a port that was built but failed to open, so nothing is left behind for
                // the caller, who only gets null.
                serialPort?.Dispose();
                error = ex.Message;
                return null;
            }
        }

        /// <summary>
        /// The port is passed by ref so the caller's variable is set to null; a second call then
        /// finds null and does nothing.
        /// </summary>
        public static void CloseSerialPort(ref SerialPortStream port, EventHandler<SerialDataReceivedEventArgs> dataReceivedHandler)
        {
            if (port != null)
            {
                port.DataReceived -= dataReceivedHandler;
                if (port.IsOpen) port.Close();
                port.Dispose();
                port = null;
            }
        }




        //电子称信息获取
        public static string getChenData(string s)
        {
            // Model name and the biliA/biliB ratio come from shared state, so they must be set
            // before readings are parsed.
            string scaleModel = PublicClass.dataEntity.CHENInputMode ?? "";
            double biliA = PublicClass.dataEntity.biliA;
            double biliB = PublicClass.dataEntity.biliB;

            double data1 = 0;
            // Empty input returns "" straight away; a null input would throw at StartsWith or
            // Reverse and be turned into "" by the catch.
            if (s == "") return "";
            try
            {
                // Each model string picks a parsing branch; a model matching none leaves data1 at
                // 0, so the result is "0" after scaling.
                if ("上海耀华3190-A12".Equals(scaleModel))
                {
                    if (s.StartsWith("wn"))
                    {
                        // For "wn12.50kg" the cut gives "wn12.50" and then 12.5; with no "kg",
                        // IndexOf is -1, Substring throws and the catch returns "".
                        int i1 = s.IndexOf("kg");
                        s = s.Substring(0, i1);
                        data1 = Convert.ToDouble(s.Replace("wn", "").Replace("kg", ""));
                    }
                    else
                    {
                        return "";
                    }
                }
                else if ("上海友生3100-B3".Equals(scaleModel))
                {
                    // This model sends its digits in reverse order, so the text is flipped before
                    // the unit markers are stripped.
                    s = Reverse(s);
                    data1 = Convert.ToDouble(s.Replace("wn", "").Replace("kg", ""));
                }
                else if ("上海耀华3190-A2".Equals(scaleModel))
                {
                    s = Reverse(s);
                    // For example "=00.5210" reversed is "0125.00=", and cutting before '=' gives
                    // "0125.00", i.e. 125; with no '=' Substring throws and "" is returned.
                    s = s.Substring(0, s.IndexOf("="));
                    data1 = Convert.ToDouble(s.Replace("wn", "").Replace("kg", ""));
                }
                else if ("上海英展XK3150".Equals(scaleModel))
                {
                    if (s.StartsWith("ST"))
                    {
                        // Takes the seven characters starting at index 7; a frame shorter than 14
                        // characters throws and yields "".
                        s = s.Substring(7, 7);
                        data1 = Convert.ToDouble(s.Replace("wn", "").Replace("kg", ""));
                    }
                    else
                    {
                        return "";
                    }
                }
                else if ("上海友声3100-B2".Equals(scaleModel))
                {
                    byte[] dt = strToHexByte(s);
                    // Frames of 5 bytes or fewer leave data1 at 0.
                    if (dt.Length > 5)
                    {
                        byte b1 = dt[1]; // 最高位字节（通常为符号位）
                        byte b2 = dt[2]; // 中间字节
                        byte b3 = dt[3]; // 中间字节
                        byte b4 = dt[4]; // 最低位字节

                        // b4 is passed as the highest pair; bytes 0x50, 0x12, 0x00 give 1250, and
                        // dividing by 100 gives 12.5.
                        data1 = ParseBCD(b2, b3, b4);
                        data1 = data1 / 100;
                    }



                }

                // Scales by the configured ratio; with biliA 2 and biliB 1, a reading of 12.5
                // returns "25".
                data1 = data1 * biliA / biliB;
                return data1.ToString();
            }
            catch
            {
                return "";
            }
        }

        /// <summary>
        /// Each byte holds two decimal digits (high nibble tens, low nibble units) and bcd3 is the
        /// most significant pair: 0x12, 0x34, 0x56 give 12 + 34*100 + 56*10000 = 563412.
        /// </summary>
        public static int ParseBCD(byte bcd1, byte bcd2, byte bcd3)
        {
            int first = (bcd1 >> 4) * 10 + (bcd1 & 0x0F);  // 解析第一个字节（最低两位）
            int second = (bcd2 >> 4) * 10 + (bcd2 & 0x0F);  // 解析第二个字节（中间两位）
            int third = (bcd3 >> 4) * 10 + (bcd3 & 0x0F);  // 解析第三个字节（最高两位）

            // 按照BCD编码的规则进行组合（最高位为 third，最低位为 first）
            int result = third * 10000 + second * 100 + first;

            return result;
        }


        /// <summary>
        /// Non-hex characters are dropped and an odd-length string gets a leading "0": "A 1 B"
        /// becomes "0A1B", giving bytes 0x0A and 0x1B.
        /// </summary>
        public static Byte[] strToHexByte(String hexString)
        {
            //clear all characters that is not in 0-9,a-f,A-F
            hexString = Regex.Replace(hexString, @"[^0-9A-Fa-f]", "");
            //if hexString has an odd length, pad a "0"
            if (hexString.Length % 2 != 0) hexString = "0" + hexString;
            Byte[] returnBytes = new Byte[hexString.Length / 2];
            for (int i = 0; i < returnBytes.Length; i++)
            {
                //get every two bytes in string of hex
                String byteString = hexString.Substring(i * 2, 2);
                //convert this to byte
                returnBytes[i] = Convert.ToByte(byteString, 16);
            }
            return returnBytes;
        }



        /// <summary>
        /// 字符反转
        /// </summary>
        /// <param name="ReverseString"></param>
        /// <returns></returns>
        public static string Reverse(string ReverseString)
        {
            // Builds the result one character at a time from the end; "abc" gives "cba" and an
            // empty string gives "".
            string ReturnValue = string.Empty;
            for (int i = ReverseString.Length; i > 0; i--)
            {
                ReturnValue += ReverseString.Substring(i - 1, 1);
            }
            return ReturnValue;
        }

        /// <summary>
        /// 获取当前日期字符串
        /// </summary>
        /// <returns>当前日期字符串</returns>
        public static string GetCurrentDate()
        {
            return DateTime.Now.ToString("yyyyMMdd");
        }
        /// <summary>
        /// 获取指定日期字符串
        /// </summary>
        /// <returns>指定日期字符串</returns>
        public static string GetDateString(DateTime date)
        {
            return date.ToString("yyyyMMdd");
        }

        /// <summary>
        ///  获取数字精度
        /// </summary>
        /// <param name="number"></param>
        /// <returns></returns>
        /// 
        private static int GetDecimalPlaces(double number)
        {
            // Counts digits after '.' in the default ToString text, so 0.05 gives 2 and 1 gives 0.
            string numberStr = number.ToString();
            int decimalIndex = numberStr.IndexOf('.');

            if (decimalIndex == -1)
            {
                return 0;
            }
            return numberStr.Length - decimalIndex - 1;
        }

        /// <summary>
        /// Rounds value to precision's decimal places, then rounds it to one place fewer, going up
        /// only when the next digit reaches the tenths of the scaled precision; with precision 0.5,
        /// 12.34 becomes 12 and 12.57 becomes 13.
        /// </summary>
        public static double SimpleRound(double value, double precision)
        {
            int decimalPlaces = GetDecimalPlaces(precision);
            value = Math.Round(value, decimalPlaces);
            // With precision 0.05 the exponent is 1, so both value and precision are multiplied by
            // 10; 12.36 gives pow3 123.6 and num 6.
            double pow = Math.Pow(10, decimalPlaces - 1);
            precision = precision * pow;
            double pow3 = value * pow;
            long zhengShu = (long)pow3;
            double xiaoShu = pow3 - zhengShu;
            int num = (int)Math.Round(xiaoShu * 10);
            // For precision 0.05, tag is 5; num 6 is not below it, so the ceiling path turns 12.36
            // into 12.4, while 12.34 (num 4) floors to 12.3.
            int tag = (int)Math.Round(precision * 10);
            double d;
            if (num < tag)
            {
                d = Math.Floor(value * Math.Pow(10, decimalPlaces - 1)) / Math.Pow(10, decimalPlaces - 1);
            }
            else
            {
                d = Math.Ceiling(value * Math.Pow(10, decimalPlaces - 1)) / Math.Pow(10, decimalPlaces - 1);
            }
            return d;
        }

        /// <summary>
        /// 汇总CSV目录中当日日期命名的CSV文件里，包含指定裁床编号且已完成切割的行的切割周长
        /// </summary>
        /// <param name="cutNo">要查找的裁床编号</param>
        /// <returns>匹配行的切割周长之和，未找到或出错时返回0</returns>
        public static double csvHasCutNo(string cutNo)
        {
            // The outer try covers reading the folder setting and listing files, and any failure
            // there returns 0.
            try
            {
                // 获取CSV家目录
                string csvHome = PublicClass.ReadIni("APP", "csvHome", @"C:\ProgramData\Lectra\Manuf\EventsManager\Data\MarkerStore");

                // 获取当前日期
                string currentDate = GetCurrentDate();
                // 检查目录是否存在
                if (!Directory.Exists(csvHome))
                {
                    return 0;
                }

                // 获取目录中所有CSV文件
                string[] csvFiles = Directory.GetFiles(csvHome, "*" + currentDate + "*.csv", SearchOption.TopDirectoryOnly);
                if (csvFiles.Length == 0)
                {
                    return 0;
                }

                double result = 0;

                // 读取每个CSV文件，检查是否包含匹配的裁床编号
                foreach (string csvFile in csvFiles)
                {
                    try
                    {
                        // 读取CSV文件内容
                        string[] lines = File.ReadAllLines(csvFile, System.Text.Encoding.Default);

                        // 跳过空文件
                        if (lines.Length == 0) continue;

                        // 解析标题行，找到MARKER、CUT STATE和CUT PERIMETER的列索引
                        string headerLine = lines[0];
                        string[] headers = headerLine.Split(',');
                        int markerIndex = -1;
                        int cutStateIndex = -1;
                        int cutPerimeterIndex = -1;

                        // Headers are trimmed and matched case-insensitively; if a name appears
                        // twice, the later column wins.
                        for (int i = 0; i < headers.Length; i++)
                        {
                            string header = headers[i].Trim();
                            if (header.Equals("MARKER", StringComparison.OrdinalIgnoreCase))
                                markerIndex = i;
                            else if (header.Equals("CUT STATE", StringComparison.OrdinalIgnoreCase))
                                cutStateIndex = i;
                            else if (header.Equals("CUT PERIMETER", StringComparison.OrdinalIgnoreCase))
                                cutPerimeterIndex = i;
                        }

                        // 如果文件没有必要的列，跳过此文件
                        if (markerIndex == -1 || cutStateIndex == -1 || cutPerimeterIndex == -1)
                            continue;

                        // 检查每一行数据
                        for (int i = 1; i < lines.Length; i++)
                        {
                            if (string.IsNullOrWhiteSpace(lines[i]))
                                continue;

                            string[] values = lines[i].Split(',');

                            // 确保行包含所有必要的列
                            if (values.Length <= Math.Max(markerIndex, Math.Max(cutStateIndex, cutPerimeterIndex)))
                                continue;

                            // 获取标记和切割状态
                            string markerCell = values[markerIndex].Trim();
                            string cutStateCell = values[cutStateIndex].Trim();

                            // 检查裁床编号是否匹配且切割状态为"Completed"
                            if (markerCell.Contains(cutNo) && cutStateCell.Equals("Completed", StringComparison.OrdinalIgnoreCase))
                            {
                                string cutPerimete = values[cutPerimeterIndex].Trim();
                                if (!string.IsNullOrWhiteSpace(cutPerimete))
                                {
                                    double p;
                                    // Perimeters that do not parse in the current culture are
                                    // skipped rather than added.
                                    if (double.TryParse(cutPerimete, out p))
                                    {
                                        result = result + p;
                                    }
                                }
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        // 记录错误但继续处理其他文件
                        System.Diagnostics.Debug.WriteLine($"处理CSV文件 {csvFile} 时出错: {ex.Message}");
                    }
                }

                return result;
            }
            catch (Exception ex)
            {
                System.Diagnostics.Debug.WriteLine($"csvHasCutNo方法出错: {ex.Message}");
                return 0;
            }
        }
    }
}
