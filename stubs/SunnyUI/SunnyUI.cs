// Stand-in for the Sunny.UI control library (a WinForms UI kit that no registry serves here).
// Plain WinForms underneath, with only the types and members WeightDetection uses: the style
// properties are kept (fill colours map onto BackColor), dialogs are real modal forms that ask
// and answer, tips are small windows that close themselves.
using System;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;

namespace Sunny.UI
{
    /// <summary>
    /// UIDropDownStyle and UIMessageDialogButtons list only the values the program uses.
    /// </summary>
    public enum UIDropDownStyle { DropDown, DropDownList }

    public enum UIMessageDialogButtons { Ok, Cancel }

    public class UIForm : Form
    {
        public Rectangle ZoomScaleRect { get; set; }
    }

    public class UIButton : Button
    {
        private Color fillColor = SystemColors.Control;
        /// <summary>
        /// Only FillColor reaches the screen here, through BackColor. The other colours, Radius and
        /// TipsFont are only stored, while Sunny.UI paints its buttons itself, with rounded corners
        /// and hover, press and selected colours.
        /// </summary>
        public Color FillColor { get => fillColor; set { fillColor = value; BackColor = value; } }
        public Color FillColor2 { get; set; }
        public Color FillHoverColor { get; set; }
        public Color FillPressColor { get; set; }
        public Color FillSelectedColor { get; set; }
        public Color RectColor { get; set; }
        public Color RectHoverColor { get; set; }
        public Color RectPressColor { get; set; }
        public Color RectSelectedColor { get; set; }
        public int Radius { get; set; }
        public Font TipsFont { get; set; }
    }

    public class UISymbolButton : UIButton
    {
        public int Symbol { get; set; }
        public int SymbolSize { get; set; } = 24;
        public Color SymbolColor { get; set; }
        public Color SymbolHoverColor { get; set; }
        public Color SymbolPressColor { get; set; }
        public Color SymbolSelectedColor { get; set; }
    }

    public class UILabel : Label
    {
    }

    public class UITextBox : TextBox
    {
        public string TagString { get; set; }
        public string Watermark { get; set; }
        public bool ShowText { get; set; }
        public int Radius { get; set; }
        public Color RectColor { get; set; }
        public ContentAlignment TextAlignment
        {
            get => TextAlign == HorizontalAlignment.Center ? ContentAlignment.MiddleCenter : TextAlign == HorizontalAlignment.Right ? ContentAlignment.MiddleRight : ContentAlignment.MiddleLeft;
            set => TextAlign = value.ToString().EndsWith("Center") ? HorizontalAlignment.Center : value.ToString().EndsWith("Right") ? HorizontalAlignment.Right : HorizontalAlignment.Left;
        }
    }

    public class UIPanel : Panel
    {
        public Color FillColor { get => BackColor; set => BackColor = value; }
        public Color FillColor2 { get; set; }
        public Color RectColor { get; set; }
        public int Radius { get; set; }
        public ContentAlignment TextAlignment { get; set; }
        public bool ShowText { get; set; }
    }

    public class UIFlowLayoutPanel : FlowLayoutPanel
    {
        public ContentAlignment TextAlignment { get; set; }
        public bool ShowText { get; set; }
        public void Add(Control control) => Controls.Add(control);
        public void Clear() => Controls.Clear();
    }

    public class UISwitch : CheckBox
    {
        private string activeText = "Open", inActiveText = "Close";

        /// <summary>
        /// This is a CheckBox in button appearance whose caption swaps between ActiveText and
        /// InActiveText when checked. Sunny.UI draws a sliding switch instead.
        /// </summary>
        public UISwitch()
        {
            Appearance = Appearance.Button;
            TextAlign = ContentAlignment.MiddleCenter;
            Text = inActiveText;
            CheckedChanged += (s, e) => Text = Checked ? activeText : inActiveText;
        }

        public bool Active { get => Checked; set => Checked = value; }
        public string ActiveText { get => activeText; set { activeText = value; if (Checked) Text = value; } }
        public string InActiveText { get => inActiveText; set { inActiveText = value; if (!Checked) Text = value; } }
    }

    public class UIDatePicker : DateTimePicker
    {
        public UIDatePicker()
        {
            Format = DateTimePickerFormat.Custom;
            CustomFormat = "yyyy-MM-dd";
        }

        public string TagString { get; set; }
        public string Watermark { get; set; }
        public int MaxLength { get; set; }
        public int SymbolDropDown { get; set; }
        public int SymbolNormal { get; set; }
        public int SymbolSize { get; set; }
        public Color FillColor { get; set; }
        public Color RectColor { get; set; }
        public int Radius { get; set; }
        public ContentAlignment TextAlignment { get; set; }
    }

    public class UIComboBox : ComboBox
    {
        private object dataSource;
        public string TagString { get; set; }
        public string Watermark { get; set; }
        public int SymbolSize { get; set; }
        public int Radius { get; set; }
        public Color FillColor { get => BackColor; set => BackColor = value; }
        public Color RectColor { get; set; }
        public Color ItemHoverColor { get; set; }
        public Color ItemSelectForeColor { get; set; }
        public Color ItemSelectBackColor { get; set; }
        public ContentAlignment TextAlignment { get; set; }

        /// <summary>Fills the items at once (the list needs no binding context, so an index can be selected right away).</summary>
        public new object DataSource
        {
            get => dataSource;
            set
            {
                dataSource = value;
                if (!(value is System.Collections.IEnumerable list)) return;
                Items.Clear();
                foreach (object item in list) Items.Add(item);
            }
        }

        public new UIDropDownStyle DropDownStyle
        {
            get => base.DropDownStyle == ComboBoxStyle.DropDownList ? UIDropDownStyle.DropDownList : UIDropDownStyle.DropDown;
            set => base.DropDownStyle = value == UIDropDownStyle.DropDownList ? ComboBoxStyle.DropDownList : ComboBoxStyle.DropDown;
        }
    }

    public class UIDataGridView : DataGridView
    {
        public Color StripeOddColor { get => AlternatingRowsDefaultCellStyle.BackColor; set => AlternatingRowsDefaultCellStyle.BackColor = value; }

        public int SelectedIndex
        {
            get => CurrentRow?.Index ?? -1;
            set
            {
                ClearSelection();
                if (value >= 0 && value < Rows.Count)
                {
                    CurrentCell = Rows[value].Cells.Count > 0 ? Rows[value].Cells[0] : null;
                    Rows[value].Selected = true;
                }
            }
        }
    }

    public class UITabControl : TabControl
    {
        public string MainPage { get; set; }
        public Font TipsFont { get; set; }
    }

    /// <summary>Page buttons (previous, numbered pages, next); choosing a page raises PageChanged.</summary>
    public class UIPagination : UserControl
    {
        public delegate void OnPageChangeEventHandler(object sender, object pagingSource, int pageIndex, int count);

        public event OnPageChangeEventHandler PageChanged;

        private readonly FlowLayoutPanel buttons = new FlowLayoutPanel { Dock = DockStyle.Fill, WrapContents = false };
        private int totalCount, pageSize = 20, activePage = 1;

        public UIPagination()
        {
            Controls.Add(buttons);
            Rebuild();
        }

        public Color ButtonFillSelectedColor { get; set; } = Color.SteelBlue;
        public bool ButtonStyleInherited { get; set; }
        public ToolStripStatusLabelBorderSides RectSides { get; set; }
        public bool ShowText { get; set; }
        public ContentAlignment TextAlignment { get; set; }

        public int PageCount => Math.Max(1, (totalCount + pageSize - 1) / pageSize);

        public int TotalCount
        {
            get => totalCount;
            set { totalCount = Math.Max(0, value); if (activePage > PageCount) activePage = PageCount; Rebuild(); }
        }

        public int PageSize
        {
            get => pageSize;
            set { pageSize = Math.Max(1, value); if (activePage > PageCount) activePage = PageCount; Rebuild(); }
        }

        public int ActivePage
        {
            get => activePage;
            set
            {
                activePage = Math.Max(1, Math.Min(value, PageCount));
                Rebuild();
                PageChanged?.Invoke(this, null, activePage, pageSize);
            }
        }

        private void Rebuild()
        {
            buttons.SuspendLayout();
            foreach (Control c in buttons.Controls) c.Dispose();
            buttons.Controls.Clear();
            AddButton("<", activePage - 1, activePage > 1);
            int first = Math.Max(1, activePage - 3), last = Math.Min(PageCount, first + 6);
            for (int p = first; p <= last; p++) AddButton(p.ToString(), p, true);
            AddButton(">", activePage + 1, activePage < PageCount);
            buttons.Controls.Add(new Label { AutoSize = true, Text = $"共 {totalCount} 条", Margin = new Padding(8, 10, 0, 0) });
            buttons.ResumeLayout();
        }

        private void AddButton(string text, int page, bool enabled)
        {
            var b = new Button { Text = text, Enabled = enabled, Width = 40, Height = 32, Tag = page };
            if (page == activePage && text != "<" && text != ">") b.BackColor = ButtonFillSelectedColor;
            b.Click += (s, e) => ActivePage = (int)((Button)s).Tag;
            buttons.Controls.Add(b);
        }
    }

    /// <summary>Login window: user name and password boxes with login and cancel buttons in uiPanel1.</summary>
    public class UILoginForm : UIForm
    {
        protected UILabel lblTitle;
        protected UILabel lblSubText;
        protected UIPanel uiPanel1;
        protected UITextBox edtUser;
        protected UITextBox edtPassword;
        protected UIButton btnLogin;
        protected UIButton btnCancel;

        public event EventHandler ButtonLoginClick;
        public event EventHandler ButtonCancelClick;

        public UILoginForm()
        {
            StartPosition = FormStartPosition.CenterScreen;
            FormBorderStyle = FormBorderStyle.FixedSingle;
            MaximizeBox = false;
            Font = new Font(FontFamily.GenericSansSerif, 12F);
            lblTitle = new UILabel { Name = "lblTitle", Font = new Font(FontFamily.GenericSansSerif, 22F, FontStyle.Bold), TextAlign = ContentAlignment.MiddleCenter, AutoSize = false };
            lblSubText = new UILabel { Name = "lblSubText", AutoSize = true };
            uiPanel1 = new UIPanel { Name = "uiPanel1", Size = new Size(320, 220), Location = new Point(400, 110), BorderStyle = BorderStyle.FixedSingle };
            var lblUser = new Label { Text = "用户名", Location = new Point(16, 24), AutoSize = true };
            edtUser = new UITextBox { Name = "edtUser", Location = new Point(100, 20), Width = 200 };
            var lblPassword = new Label { Text = "密码", Location = new Point(16, 74), AutoSize = true };
            edtPassword = new UITextBox { Name = "edtPassword", Location = new Point(100, 70), Width = 200, UseSystemPasswordChar = true };
            btnLogin = new UIButton { Name = "btnLogin", Text = "登录", Location = new Point(40, 140), Size = new Size(110, 40) };
            btnCancel = new UIButton { Name = "btnCancel", Text = "取消", Location = new Point(170, 140), Size = new Size(110, 40) };
            btnLogin.Click += (s, e) => ButtonLoginClick?.Invoke(this, e);
            btnCancel.Click += (s, e) => ButtonCancelClick?.Invoke(this, e);
            edtPassword.KeyDown += (s, e) => { if (e.KeyCode == Keys.Enter) btnLogin.PerformClick(); };
            uiPanel1.Controls.AddRange(new Control[] { lblUser, edtUser, lblPassword, edtPassword, btnLogin, btnCancel });
            Controls.Add(lblTitle);
            Controls.Add(lblSubText);
            Controls.Add(uiPanel1);
            AcceptButton = btnLogin;
        }

        public string UserName { get => edtUser.Text; set => edtUser.Text = value ?? ""; }
        public string Password { get => edtPassword.Text; set => edtPassword.Text = value ?? ""; }
        public bool IsLogin { get; set; }
        public string Title { get => lblTitle.Text; set => lblTitle.Text = value; }
        public string SubText { get => lblSubText.Text; set => lblSubText.Text = value; }
    }

    public static class UIMessageBox
    {
        /// <summary>
        /// showMask is ignored and a plain modal dialog titled 错误 opens. In Sunny.UI, showMask dims
        /// the screen behind the dialog.
        /// </summary>
        public static bool ShowError(string message, bool showMask = true) => UIMessageForm.Show(null, "错误", message, false);
    }

    /// <summary>The modal message dialog behind UIMessageBox and the FormEx dialogs.</summary>
    public class UIMessageForm : Form
    {
        /// <summary>Raised with the kind and the text of every dialog and tip shown.</summary>
        public static event Action<string, string> MessageShown;

        /// <summary>When set, each dialog answers itself with this value as soon as it shows.</summary>
        public static bool? AutoAnswer { get; set; }

        internal static void Notify(string kind, string text) => MessageShown?.Invoke(kind, text);

        public static bool Show(IWin32Window owner, string title, string message, bool ask, UIMessageDialogButtons defaultButton = UIMessageDialogButtons.Ok)
        {
            Notify(title, message);
            using (var form = new UIMessageForm(title, message, ask, defaultButton))
            {
                return form.ShowDialog(owner) == DialogResult.OK;
            }
        }

        private UIMessageForm(string title, string message, bool ask, UIMessageDialogButtons defaultButton)
        {
            Text = title;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterScreen;
            MinimizeBox = MaximizeBox = false;
            ShowInTaskbar = false;
            ClientSize = new Size(420, 180);
            Font = new Font(FontFamily.GenericSansSerif, 11F);
            Controls.Add(new Label { Text = message, Location = new Point(20, 20), Size = new Size(380, 100), Name = "lblMessage" });
            var ok = new Button { Text = "确定", DialogResult = DialogResult.OK, Location = new Point(ask ? 200 : 300, 130), Size = new Size(100, 36), Name = "btnOK" };
            Controls.Add(ok);
            AcceptButton = ok;
            if (ask)
            {
                var cancel = new Button { Text = "取消", DialogResult = DialogResult.Cancel, Location = new Point(310, 130), Size = new Size(100, 36), Name = "btnCancel" };
                Controls.Add(cancel);
                CancelButton = cancel;
                if (defaultButton == UIMessageDialogButtons.Cancel) ActiveControl = cancel;
            }
            // Unlike Sunny.UI, whose dialogs wait for the user, a set AutoAnswer closes the dialog
            // by itself. The answer is posted with BeginInvoke from Shown, so it lands once the
            // modal loop runs. A dialog without Cancel always ends with OK, so Show returns true
            // even when AutoAnswer is false.
            if (AutoAnswer.HasValue)
            {
                bool answer = AutoAnswer.Value;
                Shown += (s, e) => BeginInvoke(new Action(() => DialogResult = answer || !ask ? DialogResult.OK : DialogResult.Cancel));
            }
        }
    }

    /// <summary>A small window over its owner that closes itself after the delay.</summary>
    public class UITipForm : Form
    {
        internal static void Show(Form owner, string kind, string message, int delay, Color color)
        {
            if (owner != null && owner.IsHandleCreated && owner.InvokeRequired)
            {
                owner.BeginInvoke(new Action(() => Show(owner, kind, message, delay, color)));
                return;
            }
            UIMessageForm.Notify(kind, message);
            var tip = new UITipForm(message, color);
            var timer = new Timer { Interval = Math.Max(delay, 100) };
            timer.Tick += (s, e) => { timer.Dispose(); tip.Close(); tip.Dispose(); };
            if (owner != null && owner.Visible)
            {
                var center = owner.PointToScreen(new Point(owner.ClientSize.Width / 2, owner.ClientSize.Height / 2));
                tip.StartPosition = FormStartPosition.Manual;
                tip.Location = new Point(center.X - tip.Width / 2, center.Y - tip.Height / 2);
            }
            tip.Show();
            timer.Start();
        }

        private UITipForm(string message, Color color)
        {
            FormBorderStyle = FormBorderStyle.None;
            StartPosition = FormStartPosition.CenterScreen;
            ShowInTaskbar = false;
            TopMost = true;
            BackColor = color;
            ForeColor = Color.White;
            Font = new Font(FontFamily.GenericSansSerif, 12F);
            var label = new Label { Text = message, AutoSize = true, Padding = new Padding(16), Name = "lblMessage" };
            Controls.Add(label);
            ClientSize = new Size(Math.Max(200, label.PreferredWidth), label.PreferredHeight);
        }
    }

    public static class FormEx
    {
        /// <summary>
        /// delay is ignored here, so the dialog stays until it is answered. In Sunny.UI, a positive
        /// delay closes the dialog by itself after that many milliseconds.
        /// </summary>
        public static bool ShowErrorDialog2(this Form form, string message, bool showMask = false, int delay = 0) => UIMessageForm.Show(form, "错误", message, false);
        public static bool ShowWarningDialog2(this Form form, string message, bool showMask = false, int delay = 0) => UIMessageForm.Show(form, "警告", message, false);
        public static bool ShowInfoDialog(this Form form, string message, bool showMask = false) => UIMessageForm.Show(form, "提示", message, false);
        public static bool ShowAskDialog2(this Form form, string message, bool showMask = false, UIMessageDialogButtons defaultButton = UIMessageDialogButtons.Ok) => UIMessageForm.Show(form, "询问", message, true, defaultButton);

        public static void ShowSuccessTip(this Form form, string message, int delay = 1000, bool floating = true) => UITipForm.Show(form, "成功", message, delay, Color.SeaGreen);
        public static void ShowInfoTip(this Form form, string message, int delay = 1000, bool floating = true) => UITipForm.Show(form, "提示", message, delay, Color.SteelBlue);
        public static void ShowWarningTip(this Form form, string message, int delay = 1000, bool floating = true) => UITipForm.Show(form, "警告", message, delay, Color.DarkOrange);
        public static void ShowErrorTip(this Form form, string message, int delay = 1000, bool floating = true) => UITipForm.Show(form, "错误", message, delay, Color.Firebrick);
    }

    public static class StringEx
    {
        public static bool IsNumber(this string s) => double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, out _);
        public static bool IsNullOrEmpty(this string s) => string.IsNullOrEmpty(s);
        public static bool IsNullOrWhiteSpace(this string s) => string.IsNullOrWhiteSpace(s);
    }
}
