// Stand-in for the ActiveX note (voucher template) control, a renderer of another maker that no
// machine here has. Mono cannot show an AxHost control, so this is a plain Control: it keeps what
// callers set, reads and writes templates in a file format of its own, draws nothing, and on
// print or preview asks its QueryData/FormatValue handlers for every keyword it holds.
namespace AxNOTELib
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Globalization;
    using System.IO;
    using System.Windows.Forms;
    using NOTELib;

    public class AxNote : Control, ISupportInitialize
    {
        private const string FileMark = "NOTE TEMPLATE STAND-IN 1";

        private readonly AxNoteEventMulticaster eventMulticaster;
        private readonly List<(string Query, bool InEntry, bool IsNumeric)> keyWords = new List<(string Query, bool InEntry, bool IsNumeric)>();
        private readonly List<string> dataFormats = new List<string>();
        private readonly Dictionary<string, Dictionary<string, object>> partProps = new Dictionary<string, Dictionary<string, object>>();
        private string selectedPart = "";
        private KN_ACTION action;
        private int zoomScale = 100;
        private int[] entrysInRecord = new int[1];
        private int sequencePrintPage, sequencePrintOffset;
        private int pageNo, pageCount, noteNoInRcd, notesInRcd;

        public AxNote()
        {
            eventMulticaster = new AxNoteEventMulticaster(this);
        }

        /// <summary>Set by the designers from their resources; kept, never used.</summary>
        public AxHost.State OcxState { get; set; }

        public void BeginInit()
        {
        }

        public void EndInit()
        {
        }

        public string NoteName { get; set; } = "";
        public int NoteType { get; set; }
        public bool Dirty { get; set; }
        public KN_DRAWMODE DrawMode { get; set; }
        public bool SquareMode { get; set; }
        public bool DashTextBorder { get; set; }
        public bool TransparentSelect { get; set; }
        public string NotePrinterName { get; set; } = "";
        public int NotePrintOrientation { get; set; } = 1;
        public int StartX { get; set; }
        public int StartY { get; set; }

        /// <summary>Entry rows on one note; part of the template, 5 unless the file says otherwise.</summary>
        public int EntrysPerNote { get; private set; } = 5;

        /// <summary>Percent, kept within 30 to 500.</summary>
        public int ZoomScale
        {
            get { return zoomScale; }
            set { zoomScale = Math.Min(500, Math.Max(30, value)); }
        }

        public int RecordCount
        {
            get { return entrysInRecord.Length - 1; }
            set { Array.Resize(ref entrysInRecord, value + 1); }
        }

        /// <summary>Entries of each record, indexed by record number 1 to RecordCount.</summary>
        public int[] EntrysInRecord
        {
            get { return entrysInRecord; }
        }

        /// <summary>Read as the keys added by AddKeyWord; setting it (callers pass Nothing) empties that list.</summary>
        public object KeyWord
        {
            get { return keyWords.ConvertAll(k => k.Query).ToArray(); }
            set { keyWords.Clear(); }
        }

        /// <summary>The printer settings kept in the template, compared by callers element by element.</summary>
        public object[] PrinterSetting
        {
            get { return new object[] { NotePrinterName, NotePrintOrientation }; }
        }

        /// <summary>Properties set on the part chosen by the last SelectPart.</summary>
        public Dictionary<string, object> PartProp
        {
            get
            {
                if (!partProps.ContainsKey(selectedPart))
                    partProps[selectedPart] = new Dictionary<string, object>();
                return partProps[selectedPart];
            }
        }

        /// <summary>Print and preview ask the handlers for the data at once; the other actions need drawn parts, which this stand-in has none of.</summary>
        public KN_ACTION Action
        {
            get { return action; }
            set
            {
                action = value;
                if (value == KN_ACTION.KN_PrintSelect || value == KN_ACTION.KN_PrintDirect || value == KN_ACTION.KN_PrintPreview)
                    PrintRecords();
            }
        }

        /// <summary>The page being printed: PageNo, PageCount, NoteNoInRcd or NotesInRcd; 0 for other names.</summary>
        public int PrintInfo(string szInfoName, object nIndex = null)
        {
            switch (szInfoName)
            {
                case "PageNo": return pageNo;
                case "PageCount": return pageCount;
                case "NoteNoInRcd": return noteNoInRcd;
                case "NotesInRcd": return notesInRcd;
                default: return 0;
            }
        }

        /// <summary>State queries such as CanPaste; with no parts there is never anything to paste, so 0.</summary>
        public int MultiProp(string szPropName, object vaParam)
        {
            return 0;
        }

        /// <summary>2 when the template was read (the only value callers take as success), 0 when it is missing or not a template.</summary>
        public short LoadFile(string szFileName)
        {
            string name, printerName;
            int type, orientation, entrysPerNote;
            try
            {
                using (BinaryReader reader = new BinaryReader(File.OpenRead(szFileName)))
                {
                    if (reader.ReadString() != FileMark)
                        return 0;
                    name = reader.ReadString();
                    type = reader.ReadInt32();
                    printerName = reader.ReadString();
                    orientation = reader.ReadInt32();
                    entrysPerNote = reader.ReadInt32();
                }
            }
            catch (Exception)
            {
                return 0;
            }
            NoteName = name;
            NoteType = type;
            NotePrinterName = printerName;
            NotePrintOrientation = orientation;
            EntrysPerNote = entrysPerNote;
            Dirty = false;
            return 2;
        }

        public bool SaveBinary(string szFileName)
        {
            try
            {
                using (BinaryWriter writer = new BinaryWriter(File.Create(szFileName)))
                {
                    writer.Write(FileMark);
                    writer.Write(NoteName ?? "");
                    writer.Write(NoteType);
                    writer.Write(NotePrinterName ?? "");
                    writer.Write(NotePrintOrientation);
                    writer.Write(EntrysPerNote);
                }
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>bEntryType: the key repeats on every entry row; bValue: its data is a number.</summary>
        public bool AddKeyWord(string szQuery, short bEntryType, int bValue, object szDisplay = null)
        {
            keyWords.Add((szQuery, bEntryType != 0, bValue != 0));
            return true;
        }

        public bool AddDataFormat(string szDataFormat)
        {
            dataFormats.Add(szDataFormat);
            return true;
        }

        public void SelectPart(string szMask, object vaPart)
        {
            selectedPart = szMask + "=" + Convert.ToString(vaPart, CultureInfo.InvariantCulture);
        }

        public void SetSequencePrintOffset(int lPage, int lOffset)
        {
            sequencePrintPage = lPage;
            sequencePrintOffset = lOffset;
        }

        // Layout commands and setup dialogs work on drawn parts; this stand-in has none.
        public void Align(KN_ALIGN nFlags)
        {
        }

        public void SameSize(KN_SAME nFlags)
        {
        }

        public void EvenlySpace(int bHorizontal)
        {
        }

        public void FullHeight()
        {
        }

        public void DefaultSetup(KN_SETUP nSetID)
        {
        }

        /// <summary>Walks every note of every record and asks for each keyword: once per note (entry 0)
        /// or once per entry row of the note; numeric answers go through FormatValue with no format.</summary>
        private void PrintRecords()
        {
            pageCount = 0;
            for (int record = 1; record <= RecordCount; record++)
                pageCount += NotesIn(record);
            pageNo = 0;
            for (int record = 1; record <= RecordCount; record++)
            {
                notesInRcd = NotesIn(record);
                for (int note = 1; note <= notesInRcd; note++)
                {
                    noteNoInRcd = note;
                    pageNo++;
                    foreach (var key in keyWords)
                    {
                        if (!key.InEntry)
                        {
                            AskData(key.Query, key.IsNumeric, record, 0);
                            continue;
                        }
                        for (int entry = (note - 1) * EntrysPerNote + 1; entry <= note * EntrysPerNote; entry++)
                            AskData(key.Query, key.IsNumeric, record, entry);
                    }
                }
            }
        }

        private int NotesIn(int record)
        {
            return Math.Max(1, (entrysInRecord[record] + EntrysPerNote - 1) / EntrysPerNote);
        }

        private void AskData(string key, bool isNumeric, int record, int entry)
        {
            string text = "";
            uint color = 0;
            double value;
            eventMulticaster.QueryData(key, record, entry, ref text, ref color);
            if (isNumeric && double.TryParse(text, NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.InvariantCulture, out value))
                eventMulticaster.FormatValue(key, value, "", ref text);
        }

        protected override void OnClick(EventArgs e)
        {
            base.OnClick(e);
            eventMulticaster.Click();
        }

        protected override void OnDoubleClick(EventArgs e)
        {
            base.OnDoubleClick(e);
            eventMulticaster.DblClick();
        }

        public event _DNoteEvents_KeyDownEventHandler KeyDownEvent;
        public event _DNoteEvents_FormatValueEventHandler FormatValue;
        public event _DNoteEvents_SelectChangeEventHandler SelectChange;
        public event EventHandler ClickEvent;
        public event EventHandler DblClick;
        public event _DNoteEvents_QueryDataEventHandler QueryData;
        public event _DNoteEvents_MultiEventsEventHandler MultiEvents;
        public event _DNoteEvents_MousePosEventHandler MousePos;
        public event _DNoteEvents_QueryDisplayTextEventHandler QueryDisplayText;
        public event _DNoteEvents_ExtEventEventHandler ExtEvent;
        public event _DNoteEvents_OnReplaceKeyEventHandler OnReplaceKey;
        public event _DNoteEvents_NotifyBeenUnitedEventHandler NotifyBeenUnited;
        public event _DNoteEvents_FormatValue_IEEventHandler FormatValue_IE;
        public event _DNoteEvents_QueryData_IEEventHandler QueryData_IE;
        public event _DNoteEvents_QueryExtEntry_IEEventHandler QueryExtEntry_IE;

        internal void RaiseOnKeyDownEvent(object sender, _DNoteEvents_KeyDownEvent e) { KeyDownEvent?.Invoke(sender, e); }
        internal void RaiseOnFormatValue(object sender, _DNoteEvents_FormatValueEvent e) { FormatValue?.Invoke(sender, e); }
        internal void RaiseOnSelectChange(object sender, _DNoteEvents_SelectChangeEvent e) { SelectChange?.Invoke(sender, e); }
        internal void RaiseOnClickEvent(object sender, EventArgs e) { ClickEvent?.Invoke(sender, e); }
        internal void RaiseOnDblClick(object sender, EventArgs e) { DblClick?.Invoke(sender, e); }
        internal void RaiseOnQueryData(object sender, _DNoteEvents_QueryDataEvent e) { QueryData?.Invoke(sender, e); }
        internal void RaiseOnMultiEvents(object sender, _DNoteEvents_MultiEventsEvent e) { MultiEvents?.Invoke(sender, e); }
        internal void RaiseOnMousePos(object sender, _DNoteEvents_MousePosEvent e) { MousePos?.Invoke(sender, e); }
        internal void RaiseOnQueryDisplayText(object sender, _DNoteEvents_QueryDisplayTextEvent e) { QueryDisplayText?.Invoke(sender, e); }
        internal void RaiseOnExtEvent(object sender, _DNoteEvents_ExtEventEvent e) { ExtEvent?.Invoke(sender, e); }
        internal void RaiseOnOnReplaceKey(object sender, _DNoteEvents_OnReplaceKeyEvent e) { OnReplaceKey?.Invoke(sender, e); }
        internal void RaiseOnNotifyBeenUnited(object sender, _DNoteEvents_NotifyBeenUnitedEvent e) { NotifyBeenUnited?.Invoke(sender, e); }
        internal void RaiseOnFormatValue_IE(object sender, _DNoteEvents_FormatValue_IEEvent e) { FormatValue_IE?.Invoke(sender, e); }
        internal void RaiseOnQueryData_IE(object sender, _DNoteEvents_QueryData_IEEvent e) { QueryData_IE?.Invoke(sender, e); }
        internal void RaiseOnQueryExtEntry_IE(object sender, _DNoteEvents_QueryExtEntry_IEEvent e) { QueryExtEntry_IE?.Invoke(sender, e); }
    }
}
