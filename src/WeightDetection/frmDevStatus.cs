/*
 * Device status (andon) window. One button per status of DeviceStatusManager's groups (each
 * group's start and end), the current status marked, and one button per person to call. The
 * rules (allowed transitions, colours, tips, the server calls) all live in DeviceStatusManager;
 * a successful change also recolours frmReport's status button through SetLocalStatus.
 */
using Sunny.UI;
using System;
using System.Drawing;
using System.Windows.Forms;

namespace WeightDetection
{
    public partial class frmDevStatus : Form
    {
        private const int TipDurationMs = 3000;

        /// <summary>
        /// standalone is true for the own window (the "andon" start, frmReport's right click) and
        /// false for the popup under frmReport's status button; owner, when given, owns the window.
        /// </summary>
        public frmDevStatus(bool standalone, Form owner)
        {
            InitializeComponent();
            if (owner != null)
                Owner = owner;
            if (!standalone)
            {
                FormBorderStyle = FormBorderStyle.FixedToolWindow;
                ShowInTaskbar = false;
                StartPosition = FormStartPosition.Manual;
            }

            foreach (var g in DeviceStatusManager.Groups)
            {
                AddButton(flpStatus, g.Start, DeviceStatusManager.GetButtonColors(g.Start), StatusButton_Click);
                AddButton(flpStatus, g.End, DeviceStatusManager.GetButtonColors(g.End), StatusButton_Click);
                if (flpStatus.Controls.Count > 0)
                    flpStatus.SetFlowBreak(flpStatus.Controls[flpStatus.Controls.Count - 1], true);
            }
            foreach (var person in DeviceStatusManager.GetCallPersons())
            {
                AddButton(flpCall, person.Name, DeviceStatusManager.GetCallButtonColors(person), CallButton_Click).Tag = person;
            }
            bool hasCalls = flpCall.Controls.Count > 0;
            lblCall.Visible = flpCall.Visible = hasCalls;
            PerformLayout();
            ClientSize = new Size(ClientSize.Width, (hasCalls ? flpCall.Bottom : flpStatus.Bottom) + Padding.Bottom);
            RefreshButtons();
        }

        /// <summary>
        /// Shows the window as a small tool window just under the anchor (frmReport's status button).
        /// </summary>
        public static void ShowAsPopup(Control anchor, Form owner)
        {
            var frm = new frmDevStatus(false, owner);
            frm.Location = anchor.PointToScreen(new Point(0, anchor.Height));
            frm.Show();
        }

        private UISymbolButton AddButton(FlowLayoutPanel panel, string text, (Color back, Color hover) colors, EventHandler click)
        {
            if (string.IsNullOrEmpty(text))
                return null;
            var btn = new UISymbolButton
            {
                Text = text,
                Tag = text,
                Size = new Size(130, 50),
                Margin = new Padding(5),
                Radius = 10,
                Cursor = Cursors.Hand,
                FillColor = colors.back,
                FillColor2 = colors.back,
                RectColor = colors.back,
                FillHoverColor = colors.hover,
                FillPressColor = colors.hover,
                FillSelectedColor = colors.hover,
                RectHoverColor = colors.hover,
                RectPressColor = colors.hover,
                RectSelectedColor = colors.hover,
                ForeColor = Color.White,
                SymbolColor = Color.White
            };
            btn.Click += click;
            panel.Controls.Add(btn);
            return btn;
        }

        // 标出当前状态
        private void RefreshButtons()
        {
            var current = DeviceStatusManager.CurrentStatus;
            lblStatus.Text = "当前状态：" + current;
            foreach (Control c in flpStatus.Controls)
            {
                var btn = (UISymbolButton)c;
                var status = (string)btn.Tag;
                btn.Text = status == current ? "● " + status : status;
                btn.RectColor = status == current ? Color.Black : btn.FillColor;
            }
        }

        private void StatusButton_Click(object sender, EventArgs e)
        {
            var status = (string)((Control)sender).Tag;
            var current = DeviceStatusManager.CurrentStatus;
            if (!DeviceStatusManager.IsValidTransition(current, status))
            {
                FormEx.ShowWarningTip(this, DeviceStatusManager.GetTransitionTip(current), TipDurationMs, true);
                return;
            }
            var result = DeviceStatusManager.TryApplyStatus(status);
            DeviceStatusManager.ShowStatusChangeTip(this, result);
            RefreshButtons();
        }

        private void CallButton_Click(object sender, EventArgs e)
        {
            var person = (CallPersonItem)((Control)sender).Tag;
            var result = PublicClass.CallPerson(person.Name, person.Phone);
            DeviceStatusManager.ShowStatusChangeTip(this, result);
        }
    }
}
