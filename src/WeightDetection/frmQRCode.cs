/*
 * Shows a QR code of a cutting program number with the number beneath it, and prints the same pair
 * on a page. The constructor builds the bitmap once and keeps it in qrImage, which both the
 * picture box and DrawLabel use, so the printout shows the same image as the screen. Any exception
 * while printing is logged and shown in an error dialog rather than thrown on.
 */
using QRCoder;
using Sunny.UI;
using System;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Windows.Forms;

namespace WeightDetection
{
    /// <summary>
    /// 切割程序号二维码标签
    /// </summary>
    public partial class frmQRCode : UIForm
    {
        private readonly string cutNo;
        private readonly Bitmap qrImage;

        public frmQRCode(string cutNo)
        {
            InitializeComponent();
            this.cutNo = cutNo;
            qrImage = CreateQRCode(cutNo);
            picQRCode.Image = qrImage;
            lblCutNo.Text = cutNo;
        }

        private static Bitmap CreateQRCode(string text)
        {
            using (var generator = new QRCodeGenerator())
            using (var data = generator.CreateQrCode(text, QRCodeGenerator.ECCLevel.Q))
            {
                // GetGraphic(10) draws each QR module as 10 by 10 pixels, and ECC level Q lets the
                // code still read with about a quarter of it damaged.
                byte[] png = new PngByteQRCode(data).GetGraphic(10);
                using (var stream = new MemoryStream(png))
                {
                    return new Bitmap(stream);
                }
            }
        }

        private void btnPrint_Click(object sender, EventArgs e)
        {
            try
            {
                using (var document = new PrintDocument())
                {
                    document.DocumentName = "切割程序号 " + cutNo;
                    // No handler sets HasMorePages, so only one page is printed, drawn from the
                    // top-left corner of the page margins.
                    document.PrintPage += (s, args) => DrawLabel(args.Graphics, args.MarginBounds.Location);
                    document.Print();
                }
            }
            catch (Exception ex)
            {
                PublicClass.WriteLog("ERROR", "打印二维码失败: " + ex.Message);
                this.ShowErrorDialog2("打印二维码失败：" + ex.Message);
            }
        }

        private void DrawLabel(Graphics g, Point origin)
        {
            // PrintPage graphics measure in hundredths of an inch by default, so the code is about
            // 2 inches square and the number sits 0.1 inch below it.
            int size = 200;
            g.DrawImage(qrImage, origin.X, origin.Y, size, size);
            using (var font = new Font("宋体", 14F))
            {
                g.DrawString(cutNo, font, Brushes.Black, origin.X, origin.Y + size + 10);
            }
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            Close();
        }
    }
}
