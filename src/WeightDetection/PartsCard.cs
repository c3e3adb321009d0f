/*
 * Clickable card panel that draws one part's data as text inside a border. AddCards turns bill
 * detail items into cards in a flow panel, wires one shared click handler and returns the first
 * card. On click a card grows before its handlers run, and MarkSelected then moves the blue border
 * from the previous card to the clicked one and shrinks the previous card back to normal size.
 */
using Sunny.UI;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace WeightDetection
{
    /// <summary>
    /// 零件卡片：显示零件号、名称、规格、数量和重量；点击后放大，ResetImageSize 恢复原尺寸
    /// </summary>
    public class PartsCard : UIPanel
    {
        /// <summary>
        /// Values shown on the card; itemId and billdetailid are carried along but never drawn.
        /// </summary>
        public class PartsCardData
        {
            public string PartCode { get; set; }
            public string PartName { get; set; }
            public string Spec { get; set; }
            public int Qty { get; set; }
            public double PartWeight { get; set; }
            public double BoxWeight { get; set; }
            public double Tolerance { get; set; }
            public double BoxNetWeight { get; set; }
            public int itemId { get; set; }
            public int billdetailid { get; set; }
        }

        /// <summary>
        /// Shared base size; the clicked size derives from it, 200+20 by 120+12 = 220 by 132.
        /// </summary>
        private static readonly Size NormalSize = new Size(200, 120);
        private PartsCardData data = new PartsCardData();

        public PartsCard()
        {
            Size = NormalSize;
            Margin = new Padding(6);
            BackColor = Color.WhiteSmoke;
            // RectColor also serves as the border colour drawn in OnPaint. It matches the
            // background here, so an unselected card shows no visible border.
            RectColor = Color.WhiteSmoke;
            Font = new Font("宋体", 10F);
            DoubleBuffered = true;
            Cursor = Cursors.Hand;
        }

        public PartsCard(PartsCardData data) : this()
        {
            Data = data;
        }

        public PartsCardData Data
        {
            get => data;
            // Assigning null stores an empty record, so OnPaint never reads through a null
            // reference. Invalidate repaints with the new values.
            set { data = value ?? new PartsCardData(); Invalidate(); }
        }

        /// <summary>
        /// 恢复点击前的尺寸
        /// </summary>
        public void ResetImageSize()
        {
            Size = NormalSize;
        }

        protected override void OnClick(EventArgs e)
        {
            // Set before base.OnClick raises Click, so handlers already see the enlarged card. The
            // size is absolute, so repeated clicks do not grow it further.
            Size = new Size(NormalSize.Width + 20, NormalSize.Height + 12);
            base.OnClick(e);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            string text = $"{data.PartCode}  {data.PartName}\n规格：{data.Spec}\n数量：{data.Qty}\n"
                + $"单重：{data.PartWeight}  箱重：{data.BoxWeight}\n净重：{data.BoxNetWeight} ±{data.Tolerance}";
            // The text area is inset 6 pixels on each side, and WordBreak wraps long lines within
            // it.
            TextRenderer.DrawText(e.Graphics, text, Font, new Rectangle(6, 6, Width - 12, Height - 12), ForeColor,
                TextFormatFlags.WordBreak | TextFormatFlags.Left);
            using (Pen pen = new Pen(RectColor, 3))
            {
                // Width - 3 and Height - 3 keep the 3-pixel pen inside the control's bounds,
                // starting 1 pixel from the edge.
                e.Graphics.DrawRectangle(pen, 1, 1, Width - 3, Height - 3);
            }
        }

        /// <summary>
        /// 选中 clickCard：之前选中的卡片恢复尺寸和边框颜色，返回新的选中卡片（frmMain、frmCutWin 共用）
        /// </summary>
        internal static PartsCard MarkSelected(PartsCard lastClickCard, PartsCard clickCard)
        {
            // 如果之前有选中的卡片，且不是当前卡片，则重置它的大小
            if (lastClickCard != null && lastClickCard != clickCard)
            {
                lastClickCard.ResetImageSize();
            }

            // 更新选中状态
            if (lastClickCard != null) lastClickCard.RectColor = Color.WhiteSmoke;
            // When lastClickCard is clickCard, the line above turns it WhiteSmoke and this line
            // turns it blue again, so it stays selected at its size. Callers keep the returned
            // card as the next lastClickCard.
            clickCard.RectColor = Color.DodgerBlue;
            return clickCard;
        }

        /// <summary>
        /// 按工单明细生成零件卡片（frmMain、frmCutWin 共用），返回第一张卡片
        /// </summary>
        internal static PartsCard AddCards(UIFlowLayoutPanel flpPartList, List<PublicClass.BillDetailItem> detailData, EventHandler click)
        {
            // 清空现有卡片
            flpPartList.Clear();
            // i numbers the cards as card0, card1, … and marks the first one.
            int i = 0;

            PartsCard firstCard = null;
            // 添加零件卡片
            foreach (PublicClass.BillDetailItem item in detailData)
            {
                PartsCard.PartsCardData pcd= new PartsCard.PartsCardData();
              
                pcd.PartCode = item.itemcode;
                pcd.PartName = item.itemname;
                pcd.Spec = item.itemspec;
                pcd.Qty = Convert.ToInt32(item.viewcount);
                pcd.PartWeight = Convert.ToDouble(
                                                    Sunny.UI.StringEx.IsNullOrEmpty(item.item2)
                                                    ? "0"
                                                    : item.item2
                                                );

                pcd.BoxWeight = Convert.ToDouble(
                                                        Sunny.UI.StringEx.IsNullOrEmpty(item.itemothername)
                                                        ? "0"
                                                        : item.itemothername
                                                    );
                pcd.itemId = item.itemid;
                pcd.billdetailid = item.billdetailid;
                // Unlike the other weights, whitespace-only text also counts as blank here.
                pcd.Tolerance = Convert.ToDouble(Sunny.UI.StringEx.IsNullOrWhiteSpace(item.item3) ? "0" : item.item3);
                pcd.BoxNetWeight = Convert.ToDouble(
                                                Sunny.UI.StringEx.IsNullOrEmpty(item.item1)
                                                ? "0"
                                                : item.item1
                                            );
                PartsCard card = new PartsCard(pcd);


                // Every card gets the same handler; the sender argument tells which card was
                // clicked.
                card.Click += click;
                card.Name = "card" + i.ToString();
                flpPartList.Add(card);
                if (i == 0)
                {
                    firstCard = card;
                }
                i += 1;
            }
            // Null when detailData is empty.
            return firstCard;
        }
    }
}
