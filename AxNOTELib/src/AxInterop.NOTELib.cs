namespace AxNOTELib {
    
    
    /// <summary>
    ///KeyDownEvent : Delegate class for the 'KeyDown' event
    ///</summary>
    public class _DNoteEvents_KeyDownEvent
    {
        /// <summary>
        ///Property keyCode : The delegated object for the 'keyCode' argument
        ///</summary>
        public short keyCode;
        
        /// <summary>
        ///Property shift : The delegated object for the 'shift' argument
        ///</summary>
        public short shift;
        
        /// <summary>
        ///most simple constructor!
        ///</summary>
        public _DNoteEvents_KeyDownEvent(System.Int16 keyCode, System.Int16 shift)
        {
            // Fields start with the control's values. keyCode is the only one read back after the
            // handlers run.
            this.keyCode=keyCode;
            this.shift=shift;
        }
    }
    
    /// <summary>
    ///MultiEventHandler$FormatValue : Delegate class for the 'FormatValue' event
    ///</summary>
    public class _DNoteEvents_FormatValueEvent
    {
        /// <summary>
        ///Property szKey : The delegated object for the 'szKey' argument
        ///</summary>
        public string szKey;
        
        /// <summary>
        ///Property dfValue : The delegated object for the 'dfValue' argument
        ///</summary>
        public double dfValue;
        
        /// <summary>
        ///Property szFormat : The delegated object for the 'szFormat' argument
        ///</summary>
        public string szFormat;
        
        /// <summary>
        ///Property szText : The delegated object for the 'szText' argument
        ///</summary>
        public string szText;
        
        /// <summary>
        ///most simple constructor!
        ///</summary>
        public _DNoteEvents_FormatValueEvent(System.String szKey, System.Double dfValue, System.String szFormat, System.String szText)
        {
            // szText holds the control's text on entry. It is the only field read back after the
            // handlers run.
            this.szKey=szKey;
            this.dfValue=dfValue;
            this.szFormat=szFormat;
            this.szText=szText;
        }
    }
    
    /// <summary>
    ///MultiEventHandler$SelectChange : Delegate class for the 'SelectChange' event
    ///</summary>
    public class _DNoteEvents_SelectChangeEvent
    {
        /// <summary>
        ///Property nTotal : The delegated object for the 'nTotal' argument
        ///</summary>
        public short nTotal;
        
        /// <summary>
        ///Property nUnit : The delegated object for the 'nUnit' argument
        ///</summary>
        public short nUnit;
        
        /// <summary>
        ///Property nRcdLine : The delegated object for the 'nRcdLine' argument
        ///</summary>
        public short nRcdLine;
        
        /// <summary>
        ///Property nText : The delegated object for the 'nText' argument
        ///</summary>
        public short nText;
        
        /// <summary>
        ///Property nRect : The delegated object for the 'nRect' argument
        ///</summary>
        public short nRect;
        
        /// <summary>
        ///Property nLine : The delegated object for the 'nLine' argument
        ///</summary>
        public short nLine;
        
        /// <summary>
        ///most simple constructor!
        ///</summary>
        public _DNoteEvents_SelectChangeEvent(System.Int16 nTotal, System.Int16 nUnit, System.Int16 nRcdLine, System.Int16 nText, System.Int16 nRect, System.Int16 nLine)
        {
            // All six counts are copied for handlers to read. None of them is returned to the
            // control.
            this.nTotal=nTotal;
            this.nUnit=nUnit;
            this.nRcdLine=nRcdLine;
            this.nText=nText;
            this.nRect=nRect;
            this.nLine=nLine;
        }
    }
    
    /// <summary>
    ///MultiEventHandler$QueryData : Delegate class for the 'QueryData' event
    ///</summary>
    public class _DNoteEvents_QueryDataEvent
    {
        /// <summary>
        ///Property szKey : The delegated object for the 'szKey' argument
        ///</summary>
        public string szKey;
        
        /// <summary>
        ///Property nRecordNo : The delegated object for the 'nRecordNo' argument
        ///</summary>
        public int nRecordNo;
        
        /// <summary>
        ///Property nEntryNo : The delegated object for the 'nEntryNo' argument
        ///</summary>
        public int nEntryNo;
        
        /// <summary>
        ///Property szText : The delegated object for the 'szText' argument
        ///</summary>
        public string szText;
        
        /// <summary>
        ///Property clrText : The delegated object for the 'clrText' argument
        ///</summary>
        public uint clrText;
        
        /// <summary>
        ///most simple constructor!
        ///</summary>
        public _DNoteEvents_QueryDataEvent(System.String szKey, System.Int32 nRecordNo, System.Int32 nEntryNo, System.String szText, System.UInt32 clrText)
        {
            // szText and clrText are read back after the handlers run. The key and the record and
            // entry numbers are inputs only.
            this.szKey=szKey;
            this.nRecordNo=nRecordNo;
            this.nEntryNo=nEntryNo;
            this.szText=szText;
            this.clrText=clrText;
        }
    }
    
    /// <summary>
    ///MultiEventHandler$MultiEvents : Delegate class for the 'MultiEvents' event
    ///</summary>
    public class _DNoteEvents_MultiEventsEvent
    {
        /// <summary>
        ///Property szEventName : The delegated object for the 'szEventName' argument
        ///</summary>
        public string szEventName;
        
        /// <summary>
        ///Property var1 : The delegated object for the 'var1' argument
        ///</summary>
        public object var1;
        
        /// <summary>
        ///Property var2 : The delegated object for the 'var2' argument
        ///</summary>
        public object var2;
        
        /// <summary>
        ///Property varRef : The delegated object for the 'varRef' argument
        ///</summary>
        public object varRef;
        
        /// <summary>
        ///most simple constructor!
        ///</summary>
        public _DNoteEvents_MultiEventsEvent(System.String szEventName, System.Object var1, System.Object var2, System.Object varRef)
        {
            // varRef is the only field read back after the handlers run.
            this.szEventName=szEventName;
            this.var1=var1;
            this.var2=var2;
            this.varRef=varRef;
        }
    }
    
    /// <summary>
    ///_DNoteEvents$MousePosEvent : Delegate class for the 'MousePos' event
    ///</summary>
    public class _DNoteEvents_MousePosEvent
    {
        /// <summary>
        ///Property x : The delegated object for the 'x' argument
        ///</summary>
        public short x;
        
        /// <summary>
        ///Property y : The delegated object for the 'y' argument
        ///</summary>
        public short y;
        
        /// <summary>
        ///most simple constructor!
        ///</summary>
        public _DNoteEvents_MousePosEvent(System.Int16 x, System.Int16 y)
        {
            // x and y are copies for handlers to read. Nothing is returned to the control.
            this.x=x;
            this.y=y;
        }
    }
    
    /// <summary>
    ///MultiEventHandler$QueryDisplayText : Delegate class for the 'QueryDisplayText' event
    ///</summary>
    public class _DNoteEvents_QueryDisplayTextEvent
    {
        /// <summary>
        ///Property szQuery : The delegated object for the 'szQuery' argument
        ///</summary>
        public string szQuery;
        
        /// <summary>
        ///Property szDisplay : The delegated object for the 'szDisplay' argument
        ///</summary>
        public string szDisplay;
        
        /// <summary>
        ///most simple constructor!
        ///</summary>
        public _DNoteEvents_QueryDisplayTextEvent(System.String szQuery, System.String szDisplay)
        {
            // szDisplay is read back after the handlers run. szQuery is an input only.
            this.szQuery=szQuery;
            this.szDisplay=szDisplay;
        }
    }
    
    /// <summary>
    ///_DNoteEvents$ExtEvent : Delegate class for the 'ExtEvent' event
    ///</summary>
    public class _DNoteEvents_ExtEventEvent
    {
        /// <summary>
        ///Property szExt : The delegated object for the 'szExt' argument
        ///</summary>
        public string szExt;
        
        /// <summary>
        ///Property xpos : The delegated object for the 'xpos' argument
        ///</summary>
        public short xpos;
        
        /// <summary>
        ///Property ypos : The delegated object for the 'ypos' argument
        ///</summary>
        public short ypos;
        
        /// <summary>
        ///Property varRef : The delegated object for the 'varRef' argument
        ///</summary>
        public object varRef;
        
        /// <summary>
        ///most simple constructor!
        ///</summary>
        public _DNoteEvents_ExtEventEvent(System.String szExt, System.Int16 xpos, System.Int16 ypos, 
                System.Object varRef)
        {
            // Every field here is read back after the handlers run, since all four arguments are
            // ref.
            this.szExt=szExt;
            this.xpos=xpos;
            this.ypos=ypos;
            this.varRef=varRef;
        }
    }
    
    /// <summary>
    ///_DNoteEvents$OnReplaceKey : Delegate class for the 'OnReplaceKey' event
    ///</summary>
    public class _DNoteEvents_OnReplaceKeyEvent
    {
        /// <summary>
        ///Property szoldKey : The delegated object for the 'szoldKey' argument
        ///</summary>
        public string szoldKey;
        
        /// <summary>
        ///Property szNewKey : The delegated object for the 'szNewKey' argument
        ///</summary>
        public string szNewKey;
        
        /// <summary>
        ///Property szDisplay : The delegated object for the 'szDisplay' argument
        ///</summary>
        public string szDisplay;
        
        /// <summary>
        ///most simple constructor!
        ///</summary>
        public _DNoteEvents_OnReplaceKeyEvent(System.String szoldKey, System.String szNewKey, System.String szDisplay)
        {
            // szNewKey and szDisplay are read back after the handlers run. szoldKey is not.
            this.szoldKey=szoldKey;
            this.szNewKey=szNewKey;
            this.szDisplay=szDisplay;
        }
    }
    
    /// <summary>
    ///MultiEventHandler$NotifyBeenUnited : Delegate class for the 'NotifyBeenUnited' event
    ///</summary>
    public class _DNoteEvents_NotifyBeenUnitedEvent
    {
        /// <summary>
        ///Property szKey : The delegated object for the 'szKey' argument
        ///</summary>
        public string szKey;
        
        /// <summary>
        ///Property nRecordNo : The delegated object for the 'nRecordNo' argument
        ///</summary>
        public int nRecordNo;
        
        /// <summary>
        ///Property nEntryNo : The delegated object for the 'nEntryNo' argument
        ///</summary>
        public int nEntryNo;
        
        /// <summary>
        ///most simple constructor!
        ///</summary>
        public _DNoteEvents_NotifyBeenUnitedEvent(System.String szKey, System.Int32 nRecordNo, System.Int32 nEntryNo)
        {
            // Nothing in this event is read back. The fields are inputs for handlers only.
            this.szKey=szKey;
            this.nRecordNo=nRecordNo;
            this.nEntryNo=nEntryNo;
        }
    }
    
    /// <summary>
    ///MultiEventHandler$FormatValue_IE : Delegate class for the 'FormatValue_IE' event
    ///</summary>
    public class _DNoteEvents_FormatValue_IEEvent
    {
        /// <summary>
        ///Property strKey : The delegated object for the 'strKey' argument
        ///</summary>
        public string strKey;
        
        /// <summary>
        ///Property dfValue : The delegated object for the 'dfValue' argument
        ///</summary>
        public double dfValue;
        
        /// <summary>
        ///Property strFormat : The delegated object for the 'strFormat' argument
        ///</summary>
        public string strFormat;
        
        /// <summary>
        ///Property strText : The delegated object for the 'strText' argument
        ///</summary>
        public object strText;
        
        /// <summary>
        ///most simple constructor!
        ///</summary>
        public _DNoteEvents_FormatValue_IEEvent(System.String strKey, System.Double dfValue, System.String strFormat, 
                System.Object strText)
        {
            // strText is stored as object and is read back as object after the handlers run.
            this.strKey=strKey;
            this.dfValue=dfValue;
            this.strFormat=strFormat;
            this.strText=strText;
        }
    }
    
    /// <summary>
    ///MultiEventHandler$QueryData_IE : Delegate class for the 'QueryData_IE' event
    ///</summary>
    public class _DNoteEvents_QueryData_IEEvent
    {
        /// <summary>
        ///Property strQuery : The delegated object for the 'strQuery' argument
        ///</summary>
        public string strQuery;
        
        /// <summary>
        ///Property nRecordNo : The delegated object for the 'nRecordNo' argument
        ///</summary>
        public int nRecordNo;
        
        /// <summary>
        ///Property nEntryNo : The delegated object for the 'nEntryNo' argument
        ///</summary>
        public int nEntryNo;
        
        /// <summary>
        ///Property strText : The delegated object for the 'strText' argument
        ///</summary>
        public object strText;
        
        /// <summary>
        ///Property crText : The delegated object for the 'crText' argument
        ///</summary>
        public object crText;
        
        /// <summary>
        ///most simple constructor!
        ///</summary>
        public _DNoteEvents_QueryData_IEEvent(System.String strQuery, System.Int32 nRecordNo, System.Int32 nEntryNo, 
                System.Object strText, System.Object crText)
        {
            // strText and crText are read back after the handlers run. The query and the record
            // and entry numbers are not.
            this.strQuery=strQuery;
            this.nRecordNo=nRecordNo;
            this.nEntryNo=nEntryNo;
            this.strText=strText;
            this.crText=crText;
        }
    }
    
    /// <summary>
    ///MultiEventHandler$QueryExtEntry_IE : Delegate class for the 'QueryExtEntry_IE' event
    ///</summary>
    public class _DNoteEvents_QueryExtEntry_IEEvent
    {
        /// <summary>
        ///Property strKey : The delegated object for the 'strKey' argument
        ///</summary>
        public string strKey;
        
        /// <summary>
        ///Property nRecordNo : The delegated object for the 'nRecordNo' argument
        ///</summary>
        public int nRecordNo;
        
        /// <summary>
        ///Property bBegin : The delegated object for the 'bBegin' argument
        ///</summary>
        public bool bBegin;
        
        /// <summary>
        ///Property nEntryStart : The delegated object for the 'nEntryStart' argument
        ///</summary>
        public int nEntryStart;
        
        /// <summary>
        ///Property nEntryEnd : The delegated object for the 'nEntryEnd' argument
        ///</summary>
        public int nEntryEnd;
        
        /// <summary>
        ///Property strText : The delegated object for the 'strText' argument
        ///</summary>
        public object strText;
        
        /// <summary>
        ///Property crText : The delegated object for the 'crText' argument
        ///</summary>
        public object crText;
        
        /// <summary>
        ///most simple constructor!
        ///</summary>
        public _DNoteEvents_QueryExtEntry_IEEvent(System.String strKey, System.Int32 nRecordNo, System.Boolean bBegin, 
                System.Int32 nEntryStart, 
                System.Int32 nEntryEnd, 
                System.Object strText, 
                System.Object crText)
        {
            // Only strText and crText are read back. The range fields and bBegin are inputs only.
            this.strKey=strKey;
            this.nRecordNo=nRecordNo;
            this.bBegin=bBegin;
            this.nEntryStart=nEntryStart;
            this.nEntryEnd=nEntryEnd;
            this.strText=strText;
            this.crText=crText;
        }
    }
    
    /// <summary>
    ///This class receives the control's native events and forwards them to its AxNote host.
    ///</summary>
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class AxNoteEventMulticaster : NOTELib._DNoteEvents {
        
        /// <summary>
        /// Every event is raised on this one host, with the host passed as sender, so handlers see
        /// the AxNote and never this multicaster.
        /// </summary>
        private AxNote parent;
        
        /// <summary>
        /// parent is not checked here. A null parent makes the first event throw
        /// NullReferenceException when it is raised.
        /// </summary>
        public AxNoteEventMulticaster(AxNote parent) {
            this.parent = parent;
        }
        
        /// <summary>
        ///KeyDown : Virtual function to delegate control's native OnKeyDown event
        ///</summary>
        public virtual void KeyDown(ref  short keyCode, short shift) {
            // A new event object is built on each call, so values set by a handler in one key
            // press never carry over to the next.
            _DNoteEvents_KeyDownEvent e = new _DNoteEvents_KeyDownEvent(keyCode,shift);
            // The copy-back below runs only after the raise returns. If a handler throws, keyCode
            // keeps the value the control sent and the exception leaves this callback.
            this.parent.RaiseOnKeyDownEvent(this.parent, e);
            // Only keyCode goes back to the control. shift arrives by value, so a handler that
            // changes e.shift has no effect outside this call. If a handler sets e.keyCode to
            // another code, the control receives that code instead of the key that was pressed.
            keyCode = e.keyCode;
            
        }
        
        /// <summary>
        ///FormatValue : Virtual function to delegate control's native OnFormatValue event
        ///</summary>
        public virtual void FormatValue(string szKey, double dfValue, string szFormat, ref string szText) {
            // e starts with the control's szText, so if no handler assigns e.szText, the same text
            // is handed back unchanged.
            _DNoteEvents_FormatValueEvent e = new _DNoteEvents_FormatValueEvent(szKey,dfValue,szFormat,szText);
            this.parent.RaiseOnFormatValue(this.parent, e);
            // szKey, dfValue and szFormat are inputs. Only the formatted text goes back, so a
            // handler formats by assigning e.szText.
            szText = e.szText;
            
        }
        
        /// <summary>
        ///SelectChange : Virtual function to delegate control's native OnSelectChange event
        ///</summary>
        public virtual void SelectChange(short nTotal, short nUnit, short nRcdLine, short nText, 
                short nRect, short nLine) {
            _DNoteEvents_SelectChangeEvent e = new _DNoteEvents_SelectChangeEvent(nTotal,nUnit,nRcdLine,nText,
                    nRect,nLine);
            // No argument is ref, so this event is a notification. Nothing a handler changes in e
            // reaches the control.
            this.parent.RaiseOnSelectChange(this.parent, e);
            
        }
        
        /// <summary>
        ///Click : Virtual function to delegate control's native OnClick event
        ///</summary>
        public virtual void Click() {
            // Click carries no data, so an empty EventArgs is built for each call.
            System.EventArgs e = new System.EventArgs();
            this.parent.RaiseOnClickEvent(this.parent, e);
        }
        
        /// <summary>
        ///DblClick : Virtual function to delegate control's native OnDblClick event
        ///</summary>
        public virtual void DblClick() {
            // Same as Click: a new empty EventArgs, with nothing passed back to the control.
            System.EventArgs e = new System.EventArgs();
            this.parent.RaiseOnDblClick(this.parent, e);
        }
        
        /// <summary>
        ///QueryData : Virtual function to delegate control's native OnQueryData event
        ///</summary>
        public virtual void QueryData(string szKey, int nRecordNo, int nEntryNo, ref string szText, ref uint clrText) {
            // szText and clrText start as the control's values. A handler that sets only the text
            // leaves the colour as the control passed it.
            _DNoteEvents_QueryDataEvent e = new _DNoteEvents_QueryDataEvent(szKey,nRecordNo,nEntryNo,szText
                    ,clrText);
            this.parent.RaiseOnQueryData(this.parent, e);
            szText = e.szText;
            // clrText is an unsigned 32-bit value, so it holds 0 to 4294967295 and cannot be
            // negative.
            clrText = e.clrText;
        }
        
        /// <summary>
        ///MultiEvents : Virtual function to delegate control's native OnMultiEvents event
        ///</summary>
        public virtual void MultiEvents(string szEventName, object var1, object var2, ref object varRef) {
            // varRef starts with the value the control sent. If no handler replaces it, that same
            // object is returned.
            _DNoteEvents_MultiEventsEvent e = new _DNoteEvents_MultiEventsEvent(szEventName,var1,var2,
                    varRef);
            this.parent.RaiseOnMultiEvents(this.parent, e);
            // Only varRef returns to the control. var1 and var2 are inputs, so changing e.var1 or
            // e.var2 has no effect outside this call.
            varRef = e.varRef;
        }
        
        /// <summary>
        ///MousePos : Virtual function to delegate control's native OnMousePos event
        ///</summary>
        public virtual void MousePos(short x, short y) {
            _DNoteEvents_MousePosEvent e = new _DNoteEvents_MousePosEvent(x,y);
            // The position is passed by value. Changes a handler makes to e.x or e.y stay in e.
            this.parent.RaiseOnMousePos(this.parent, e);
        }
        
        /// <summary>
        ///QueryDisplayText : Virtual function to delegate control's native OnQueryDisplayText event
        ///</summary>
        public virtual void QueryDisplayText(string szQuery, ref string szDisplay) {
            // szDisplay starts with the control's current display text, so a handler can read it
            // before deciding whether to replace it.
            _DNoteEvents_QueryDisplayTextEvent e = new _DNoteEvents_QueryDisplayTextEvent(szQuery,szDisplay
                    );
            this.parent.RaiseOnQueryDisplayText(this.parent, e);
            // szQuery is an input only. The display text a handler puts in e.szDisplay is what the
            // control shows.
            szDisplay = e.szDisplay;
        }
        
        /// <summary>
        ///ExtEvent : Virtual function to delegate control's native OnExtEvent event
        ///</summary>
        public virtual void ExtEvent(ref string szExt, ref short xpos, ref short ypos, ref object varRef) {
            // Each ref value is copied into e before the raise and copied back after it, so a
            // handler edits e and never the arguments themselves.
            _DNoteEvents_ExtEventEvent e = new _DNoteEvents_ExtEventEvent(szExt,xpos,ypos,varRef);
            this.parent.RaiseOnExtEvent(this.parent, e);
            // All four arguments are ref, so every field is written back, the position included. A
            // handler that moves e.xpos from 10 to 20 hands 20 to the control.
            szExt = e.szExt;
            xpos = e.xpos;
            ypos = e.ypos;
            varRef = e.varRef;
        }
        
        /// <summary>
        ///OnReplaceKey : Virtual function to delegate control's native OnOnReplaceKey event
        ///</summary>
        public virtual void OnReplaceKey(string szoldKey, ref string szNewKey, ref string szDisplay) {
            // szNewKey and szDisplay arrive filled in by the control. Handlers may keep them, read
            // them or overwrite them.
            _DNoteEvents_OnReplaceKeyEvent e = new _DNoteEvents_OnReplaceKeyEvent(szoldKey,szNewKey,
                    szDisplay);
            // Both ref values are read back only after every handler run by this raise has
            // finished, so the control sees the final state of e.
            this.parent.RaiseOnOnReplaceKey(this.parent, e);
            // szoldKey is passed by value, so any change to e.szoldKey is dropped. Only the new
            // key and the display text are handed back to the control.
            szNewKey = e.szNewKey;
            szDisplay = e.szDisplay;
        }
        
        /// <summary>
        ///NotifyBeenUnited : Virtual function to delegate control's native
        ///                 OnNotifyBeenUnited event
        ///</summary>
        public virtual void NotifyBeenUnited(string szKey, int nRecordNo, int nEntryNo) {
            _DNoteEvents_NotifyBeenUnitedEvent e = new _DNoteEvents_NotifyBeenUnitedEvent(szKey,
                    nRecordNo,nEntryNo);
            // Notification only. The key and the record and entry numbers cannot be changed from a
            // handler.
            this.parent.RaiseOnNotifyBeenUnited(this.parent, e);
        }
        
        /// <summary>
        ///FormatValue_IE : Virtual function to delegate control's native
        ///               OnFormatValue_IE event
        ///</summary>
        public virtual void FormatValue_IE(string strKey, double dfValue, string strFormat, 
                ref object strText) {
            // strText enters as the object the control passed, which a handler may replace with
            // any object.
            _DNoteEvents_FormatValue_IEEvent e = new _DNoteEvents_FormatValue_IEEvent(strKey,dfValue,
                    strFormat,strText);
            this.parent.RaiseOnFormatValue_IE(this.parent, e);
            // strText is typed object, so whatever a handler assigns is returned as it is, with no
            // conversion here.
            strText = e.strText;
        }
        
        /// <summary>
        ///QueryData_IE : Virtual function to delegate control's native
        ///             OnQueryData_IE event
        ///</summary>
        public virtual void QueryData_IE(string strQuery, int nRecordNo, int nEntryNo, ref object strText, 
                ref object crText) {
            // strText and crText start as the control's objects. A field a handler does not touch
            // goes back unchanged.
            _DNoteEvents_QueryData_IEEvent e = new _DNoteEvents_QueryData_IEEvent(strQuery,nRecordNo,
                    nEntryNo,strText,crText);
            this.parent.RaiseOnQueryData_IE(this.parent, e);
            // Text and colour both travel as object in this event, unlike QueryData, where the
            // colour is a uint. The control receives whatever object a handler leaves in each
            // field.
            strText = e.strText;
            crText = e.crText;
        }
        
        /// <summary>
        ///QueryExtEntry_IE : Virtual function to delegate control's native
        ///                 OnQueryExtEntry_IE event
        ///</summary>
        public virtual void QueryExtEntry_IE(string strKey, int nRecordNo, bool bBegin, int nEntryStart, 
                int nEntryEnd, ref object strText, ref object crText) {
            // The entry range nEntryStart to nEntryEnd and the bBegin flag are captured once here
            // and are not returned.
            _DNoteEvents_QueryExtEntry_IEEvent e = new _DNoteEvents_QueryExtEntry_IEEvent(strKey,nRecordNo,
                    bBegin,nEntryStart,nEntryEnd,strText,crText);
            this.parent.RaiseOnQueryExtEntry_IE(this.parent, e);
            // bBegin, nEntryStart and nEntryEnd are by value and are inputs only. Only the text
            // and the colour objects go back to the control.
            strText = e.strText;
            crText = e.crText;
        }
    }
    
}
namespace AxNOTELib {

    /// <summary>
    ///Represents the method that will handle the ExtEvent event of an AxNote.
    ///</summary>
    public delegate void _DNoteEvents_ExtEventEventHandler(object sender, _DNoteEvents_ExtEventEvent e);

    /// <summary>
    ///Represents the method that will handle the FormatValue event of an AxNote.
    ///</summary>
    public delegate void _DNoteEvents_FormatValueEventHandler(object sender, _DNoteEvents_FormatValueEvent e);

    /// <summary>
    ///Represents the method that will handle the FormatValue_IE event of an AxNote.
    ///</summary>
    public delegate void _DNoteEvents_FormatValue_IEEventHandler(object sender, _DNoteEvents_FormatValue_IEEvent e);

    /// <summary>
    ///Represents the method that will handle the KeyDown event of an AxNote.
    ///</summary>
    public delegate void _DNoteEvents_KeyDownEventHandler(object sender, _DNoteEvents_KeyDownEvent e);

    /// <summary>
    ///Represents the method that will handle the MousePos event of an AxNote.
    ///</summary>
    public delegate void _DNoteEvents_MousePosEventHandler(object sender, _DNoteEvents_MousePosEvent e);

    /// <summary>
    ///Represents the method that will handle the MultiEvents event of an AxNote.
    ///</summary>
    public delegate void _DNoteEvents_MultiEventsEventHandler(object sender, _DNoteEvents_MultiEventsEvent e);

    /// <summary>
    ///Represents the method that will handle the NotifyBeenUnited event of an AxNote.
    ///</summary>
    public delegate void _DNoteEvents_NotifyBeenUnitedEventHandler(object sender, _DNoteEvents_NotifyBeenUnitedEvent e);

    /// <summary>
    ///Represents the method that will handle the OnReplaceKey event of an AxNote.
    ///</summary>
    public delegate void _DNoteEvents_OnReplaceKeyEventHandler(object sender, _DNoteEvents_OnReplaceKeyEvent e);

    /// <summary>
    ///Represents the method that will handle the QueryData event of an AxNote.
    ///</summary>
    public delegate void _DNoteEvents_QueryDataEventHandler(object sender, _DNoteEvents_QueryDataEvent e);

    /// <summary>
    ///Represents the method that will handle the QueryData_IE event of an AxNote.
    ///</summary>
    public delegate void _DNoteEvents_QueryData_IEEventHandler(object sender, _DNoteEvents_QueryData_IEEvent e);

    /// <summary>
    ///Represents the method that will handle the QueryDisplayText event of an AxNote.
    ///</summary>
    public delegate void _DNoteEvents_QueryDisplayTextEventHandler(object sender, _DNoteEvents_QueryDisplayTextEvent e);

    /// <summary>
    ///Represents the method that will handle the QueryExtEntry_IE event of an AxNote.
    ///</summary>
    public delegate void _DNoteEvents_QueryExtEntry_IEEventHandler(object sender, _DNoteEvents_QueryExtEntry_IEEvent e);

    /// <summary>
    ///Represents the method that will handle the SelectChange event of an AxNote.
    ///</summary>
    public delegate void _DNoteEvents_SelectChangeEventHandler(object sender, _DNoteEvents_SelectChangeEvent e);
}
