// Stand-in for the AxLedger50 wrapper of the LEDGER50 ledger grid, an ActiveX renderer of another
// maker that cannot run here. A plain control: it asks for rows through FillRow and paints plain text.
namespace AxLEDGER50Lib
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;
    using LEDGER50Lib;
    using Microsoft.VisualBasic.CompilerServices;

    public delegate void _DLedger50Events_FillRowEventHandler(object sender, _DLedger50Events_FillRowEvent e);
    public delegate void _DLedger50Events_FormatValueEventHandler(object sender, _DLedger50Events_FormatValueEvent e);

    public class _DLedger50Events_FillRowEvent
    {
        public int lRow;
        public string strRowData;
        public uint clrBack;
        public uint clrFore;

        public _DLedger50Events_FillRowEvent(int lRow, string strRowData, uint clrBack, uint clrFore)
        {
            this.lRow = lRow;
            this.strRowData = strRowData;
            this.clrBack = clrBack;
            this.clrFore = clrFore;
        }
    }

    public class _DLedger50Events_FormatValueEvent
    {
        public object varValue;
        public string strFormat;
        public string strResult;

        public _DLedger50Events_FormatValueEvent(object varValue, string strFormat, string strResult)
        {
            this.varValue = varValue;
            this.strFormat = strFormat;
            this.strResult = strResult;
        }
    }

    /// <summary>
    /// Bare names frmAcctBal reaches through Imports AxLEDGER50Lib.
    /// </summary>
    [StandardModule]
    public static class AxLedger50Constants
    {
        public const E_LDG_Align eLdg_AlignLeft = E_LDG_Align.E_LDG_AlignLeft;
        public const E_LDG_Align eLdg_AlignRight = E_LDG_Align.E_LDG_AlignRight;
        public const E_LDG_Align eLdg_AlignCenter = E_LDG_Align.E_LDG_AlignCenter;
        public const E_LDG_LdgFlag eLdg_SnapToGridAuto = E_LDG_LdgFlag.LDG_FLAG_NO_PREFIX_COL;
        public const E_LDG_LdgFlag eLdg_ScrollProportional = E_LDG_LdgFlag.LDG_FLAG_NO_AUTO_NEW_ROW;
        public const E_LDG_LdgFlag eLdg_TrackingCursor = E_LDG_LdgFlag.LDG_FLAG_NO_GRID_LINES;
    }

    public class AxLedger50 : ScrollableControl, ISupportInitialize
    {
        private readonly Dictionary<int, string[]> rowCells = new Dictionary<int, string[]>();
        private readonly Dictionary<int, uint> rowBack = new Dictionary<int, uint>();
        private readonly Dictionary<int, LedgerRow> rowObjects = new Dictionary<int, LedgerRow>();
        private readonly Dictionary<int, LedgerCol> cols = new Dictionary<int, LedgerCol>();
        private bool redraw = true;

        public AxLedger50()
        {
            Face = new LedgerFace(this);
            Merge = new LedgerMerge();
            Sel = new LedgerSelection();
            AutoScroll = true;
            DoubleBuffered = true;
            BackColor = SystemColors.Window;
        }

        public event _DLedger50Events_FillRowEventHandler FillRow;
        public event _DLedger50Events_FormatValueEventHandler FormatValue;
        public event EventHandler DblClick;

        /// <summary>
        /// This value is only stored and never read, unlike AxHost, whose OcxState setter applies
        /// the persisted state to the ActiveX control.
        /// </summary>
        public AxHost.State OcxState { get; set; }
        public LedgerFace Face { get; }
        public LedgerMerge Merge { get; }
        public LedgerSelection Sel { get; }

        public void BeginInit()
        {
        }

        public void EndInit()
        {
        }

        public LedgerCol Col(int lCol)
        {
            LedgerCol col;
            if (!cols.TryGetValue(lCol, out col))
            {
                col = new LedgerCol();
                cols[lCol] = col;
            }
            return col;
        }

        public LdgRow Row(int lRow)
        {
            LedgerRow row;
            if (!rowObjects.TryGetValue(lRow, out row))
            {
                row = new LedgerRow();
                rowObjects[lRow] = row;
            }
            return row;
        }

        /// <summary>
        /// Works before any handle exists: the row is then filled through FillRow on the calling
        /// thread. Wrappers made by the Windows Forms ActiveX importer instead throw
        /// InvalidActiveXStateException while their control is not created.
        /// </summary>
        public Cell Cell(int lRow, int lCol)
        {
            if (InvokeRequired && IsHandleCreated)
            {
                return (Cell) Invoke(new Func<Cell>(() => Cell(lRow, lCol)));
            }
            string[] cells = RowCells(lRow);
            return new LedgerCell(lCol >= 1 && lCol <= cells.Length ? cells[lCol - 1] : "");
        }

        public void Set_Redraw(bool bRedraw)
        {
            redraw = bRedraw;
            if (bRedraw)
            {
                Reset(false);
            }
        }

        private string[] RowCells(int lRow)
        {
            string[] cells;
            if (!rowCells.TryGetValue(lRow, out cells))
            {
                _DLedger50Events_FillRowEvent e = new _DLedger50Events_FillRowEvent(lRow, "", 0xFFFFFF, 0);
                FillRow?.Invoke(this, e);
                string data = e.strRowData ?? "";
                cells = data.Split(data.IndexOf('\0') >= 0 ? '\0' : '|');
                rowCells[lRow] = cells;
                rowBack[lRow] = e.clrBack;
            }
            return cells;
        }

        /// <summary>
        /// Forgets the rows it holds when asked and repaints, on the control's thread.
        /// </summary>
        internal void Reset(bool forgetRows)
        {
            if (InvokeRequired && IsHandleCreated)
            {
                BeginInvoke(new Action<bool>(Reset), forgetRows);
                return;
            }
            if (forgetRows)
            {
                rowCells.Clear();
                rowBack.Clear();
                rowObjects.Clear();
            }
            int width = 0;
            for (int c = 1; c <= Face.Cols; c++)
            {
                width += Col(c).Width;
            }
            AutoScrollMinSize = new Size(width, Face.Rows * (Font.Height + 4));
            Invalidate();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (!redraw)
            {
                return;
            }
            int height = Font.Height + 4;
            for (int r = 1; r <= Face.Rows; r++)
            {
                int y = AutoScrollPosition.Y + (r - 1) * height;
                if (y + height < 0)
                {
                    continue;
                }
                if (y > ClientSize.Height)
                {
                    break;
                }
                string[] cells = RowCells(r);
                bool selected = r == Sel.Row;
                using (Brush back = new SolidBrush(selected ? SystemColors.Highlight : ColorTranslator.FromWin32((int) rowBack[r])))
                {
                    e.Graphics.FillRectangle(back, 0, y, ClientSize.Width, height);
                }
                int x = AutoScrollPosition.X;
                for (int c = 1; c <= Face.Cols; c++)
                {
                    LedgerCol col = Col(c);
                    Rectangle cell = new Rectangle(x, y, col.Width, height);
                    string text = c <= cells.Length ? cells[c - 1] : "";
                    double number;
                    if (!string.IsNullOrEmpty(col.Format) && FormatValue != null && double.TryParse(text, out number))
                    {
                        _DLedger50Events_FormatValueEvent fe = new _DLedger50Events_FormatValueEvent(number, col.Format, text);
                        FormatValue(this, fe);
                        text = fe.strResult;
                    }
                    TextFormatFlags align = col.Align == E_LDG_Align.E_LDG_AlignRight ? TextFormatFlags.Right
                        : col.Align == E_LDG_Align.E_LDG_AlignCenter ? TextFormatFlags.HorizontalCenter : TextFormatFlags.Left;
                    TextRenderer.DrawText(e.Graphics, text, Font, cell, selected ? SystemColors.HighlightText : ForeColor,
                        align | TextFormatFlags.VerticalCenter | TextFormatFlags.SingleLine | TextFormatFlags.EndEllipsis);
                    e.Graphics.DrawLine(SystemPens.ControlDark, cell.Right - 1, y, cell.Right - 1, y + height - 1);
                    x += col.Width;
                }
                LedgerRow row;
                if (!rowObjects.TryGetValue(r, out row) || !row.HideBaseLine)
                {
                    e.Graphics.DrawLine(SystemPens.ControlDark, 0, y + height - 1, x, y + height - 1);
                }
            }
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            int r = (e.Y - AutoScrollPosition.Y) / (Font.Height + 4) + 1;
            if (r <= Face.Rows)
            {
                Sel.Row = r;
                Invalidate();
            }
        }

        protected override void OnDoubleClick(EventArgs e)
        {
            base.OnDoubleClick(e);
            DblClick?.Invoke(this, e);
        }

        public class LedgerFace : ILdgIFace_Face
        {
            private readonly AxLedger50 owner;
            private int rows;
            private int columns;

            internal LedgerFace(AxLedger50 owner)
            {
                this.owner = owner;
                Switch = new LedgerSwitches();
            }

            public int Rows
            {
                get { return rows; }
                set { rows = value; owner.Reset(true); }
            }

            public int Cols
            {
                get { return columns; }
                set { columns = value; owner.Reset(true); }
            }

            public int FixedRows { get; set; }
            public int FixedCols { get; set; }
            public double PrefixHeight { get; set; }
            public LedgerSwitches Switch { get; }

            public void ForceRefresh()
            {
                owner.Reset(true);
            }

            int ILdgIFace_Face.get_BottomRow(object bvarIncludePart)
            {
                return rows;
            }

            void ILdgIFace_Face.ResetColIndex()
            {
            }

            bool ILdgIFace_Face.get_Switch(E_LDG_LdgFlag lIndex)
            {
                return Switch[lIndex];
            }

            void ILdgIFace_Face.set_Switch(E_LDG_LdgFlag lIndex, bool p1)
            {
                Switch[lIndex] = p1;
            }
        }

        public class LedgerSwitches
        {
            private E_LDG_LdgFlag flags;

            public bool this[E_LDG_LdgFlag lIndex]
            {
                get { return (flags & lIndex) != 0; }
                set { flags = value ? flags | lIndex : flags & ~lIndex; }
            }
        }

        public class LedgerCol
        {
            public int Width { get; set; } = 64;
            public E_LDG_Align Align { get; set; }
            public string Format { get; set; }
        }

        public class LedgerMerge
        {
            public bool MergeCell(int lRowTop, int lColLeft, int lRowBottom, int lColRight)
            {
                return true;
            }

            public void UnMergeAll()
            {
            }
        }

        public class LedgerSelection
        {
            public int Row { get; set; }
        }

        private class LedgerRow : LdgRow
        {
            public bool HideBaseLine { get; set; }
        }

        private class LedgerCell : Cell
        {
            public LedgerCell(string text)
            {
                Text = text;
            }

            public string Text { get; }
        }
    }
}
