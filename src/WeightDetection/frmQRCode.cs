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
                // 没有安装打印机时显示打印预览（打印预览对话框本身也需要打印机，这里直接画出标签页面）
                if (PrinterSettings.InstalledPrinters.Count == 0)
                {
                    ShowPreview();
                    return;
                }
                using (var document = new PrintDocument())
                {
                    document.DocumentName = "切割程序号 " + cutNo;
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

        private void ShowPreview()
        {
            using (var page = new Bitmap(300, 300))
            using (var preview = new Form { Text = "打印预览 - 未安装打印机", ClientSize = page.Size, StartPosition = FormStartPosition.CenterParent })
            {
                using (var g = Graphics.FromImage(page))
                {
                    g.Clear(Color.White);
                    DrawLabel(g, new Point(40, 20));
                }
                var picture = new PictureBox { Dock = DockStyle.Fill, Image = page };
                picture.Click += (s, e) => preview.Close();   // 点击关闭预览
                preview.Controls.Add(picture);
                preview.ShowDialog(this);
            }
        }

        private void DrawLabel(Graphics g, Point origin)
        {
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
