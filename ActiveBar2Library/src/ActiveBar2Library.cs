// Declarations the event provider and the toolbar's callers use, written from their call sites.
namespace ActiveBar2Library
{
    using System.Collections;
    using System.Collections.Generic;
    using System.Runtime.InteropServices;

    /// <summary>
    /// cancelDisplay is a ref parameter, so a value the handler writes goes back through the sink
    /// helper to whoever raised WhatsThisHelp; CustomizeHelp, QueryUnload and BandOpen pass their
    /// bool the same way.
    /// </summary>
    public delegate void IActiveBar2Events_WhatsThisHelpEventHandler(Band band, Tool tool, ref bool cancelDisplay);
    public delegate void IActiveBar2Events_CustomizeHelpEventHandler(int controlID, ref bool cancelDisplay);
    /// <summary>
    /// _ToolKeyDown and ToolKeyDown have the same parameters but are separate delegate types. A
    /// delegate instance of one type cannot be passed where the other is expected, though the same
    /// method can create either. The KeyUp, KeyPress and ComboClose pairs work the same way.
    /// </summary>
    public delegate void IActiveBar2Events__ToolKeyDownEventHandler(Tool tool, ref short keyCode, short shift);
    public delegate void IActiveBar2Events__ToolKeyUpEventHandler(Tool tool, ref short keyCode, short shift);
    /// <summary>
    /// Click and DblClick carry no arguments, so a handler cannot tell from them which tool or band
    /// was involved.
    /// </summary>
    public delegate void IActiveBar2Events_ClickEventHandler();
    public delegate void IActiveBar2Events_DblClickEventHandler();
    public delegate void IActiveBar2Events_CustomizeToolClickEventHandler(Tool tool);
    /// <summary>
    /// keyAscii is an int passed by ref here, while the key-down and key-up delegates carry their
    /// code as a short.
    /// </summary>
    public delegate void IActiveBar2Events__ToolKeyPressEventHandler(Tool tool, ref int keyAscii);
    public delegate void IActiveBar2Events__ToolComboCloseEventHandler(Tool tool);
    /// <summary>
    /// keyCode is by ref, so a handler may replace it and the new value reaches the caller; shift
    /// is passed in only.
    /// </summary>
    public delegate void IActiveBar2Events_ToolKeyDownEventHandler(Tool tool, ref short keyCode, short shift);
    public delegate void IActiveBar2Events_ToolKeyUpEventHandler(Tool tool, ref short keyCode, short shift);
    public delegate void IActiveBar2Events_ToolKeyPressEventHandler(Tool tool, ref int keyAscii);
    public delegate void IActiveBar2Events_ToolComboCloseEventHandler(Tool tool);
    public delegate void IActiveBar2Events_QueryUnloadEventHandler(ref bool cancel);
    public delegate void IActiveBar2Events_ToolClickEventHandler(Tool tool);
    public delegate void IActiveBar2Events_ResetEventHandler();
    public delegate void IActiveBar2Events_NewToolbarEventHandler(string name);
    public delegate void IActiveBar2Events_ComboDropEventHandler(Tool tool);
    public delegate void IActiveBar2Events_ComboSelChangeEventHandler(Tool tool);
    public delegate void IActiveBar2Events_TextChangeEventHandler(Tool tool);
    /// <summary>
    /// BandOpen passes cancel by ref like QueryUnload; BandClose and the other band events take
    /// only the Band.
    /// </summary>
    public delegate void IActiveBar2Events_BandOpenEventHandler(Band band, ref bool cancel);
    public delegate void IActiveBar2Events_BandCloseEventHandler(Band band);
    public delegate void IActiveBar2Events_ToolDblClickEventHandler(Tool tool);
    public delegate void IActiveBar2Events_BandMoveEventHandler(Band band);
    public delegate void IActiveBar2Events_BandResizeEventHandler(Band band);
    /// <summary>
    /// number is a short and description a string; neither is checked or changed on the way to the
    /// handler.
    /// </summary>
    public delegate void IActiveBar2Events_ErrorEventHandler(short number, string description);
    public delegate void IActiveBar2Events_DataReadyEventHandler();
    public delegate void IActiveBar2Events_MouseEnterEventHandler(Tool tool);
    public delegate void IActiveBar2Events_MouseExitEventHandler(Tool tool);
    public delegate void IActiveBar2Events_MenuItemEnterEventHandler(Tool tool);
    public delegate void IActiveBar2Events_MenuItemExitEventHandler(Tool tool);
    /// <summary>
    /// Unlike ToolKeyDown and ToolKeyUp, these carry no Tool and take keyCode by value, so a
    /// handler cannot change the code the caller sees.
    /// </summary>
    public delegate void IActiveBar2Events_KeyDownEventHandler(short keyCode, short shift);
    public delegate void IActiveBar2Events_KeyUpEventHandler(short keyCode, short shift);
    public delegate void IActiveBar2Events_ChildBandChangeEventHandler(Band band);
    public delegate void IActiveBar2Events_CustomizeBeginEventHandler();
    /// <summary>
    /// FileDrop pairs the Tool with fileName, and both reach the handler as received.
    /// </summary>
    public delegate void IActiveBar2Events_FileDropEventHandler(Tool tool, string fileName);
    public delegate void IActiveBar2Events_CustomizeEndEventHandler();
    /// <summary>
    /// button and shift are shorts and x and y are ints; the sink helper passes all four on without
    /// conversion, and MouseMove and MouseUp do the same.
    /// </summary>
    public delegate void IActiveBar2Events_MouseDownEventHandler(short button, short shift, int x, int y);
    public delegate void IActiveBar2Events_MouseMoveEventHandler(short button, short shift, int x, int y);
    public delegate void IActiveBar2Events_MouseUpEventHandler(short button, short shift, int x, int y);
    public delegate void IActiveBar2Events_ResizeEventHandler();
    public delegate void IActiveBar2Events_BandDockEventHandler(Band band);
    public delegate void IActiveBar2Events_BandUndockEventHandler(Band band);
    public delegate void IActiveBar2Events_ToolResetEventHandler(Tool tool);
    public delegate void IActiveBar2Events_ToolGotFocusEventHandler(Tool tool);
    public delegate void IActiveBar2Events_ToolLostFocusEventHandler(Tool tool);

    /// <summary>
    /// Sink side of the events: one method per event, each with the same parameters as the delegate
    /// type named after that event. IActiveBar2Events_SinkHelper implements it by forwarding each
    /// call to a delegate field.
    /// </summary>
    public interface IActiveBar2Events
    {
        void WhatsThisHelp(Band band, Tool tool, ref bool cancelDisplay);
        void CustomizeHelp(int controlID, ref bool cancelDisplay);
        void _ToolKeyDown(Tool tool, ref short keyCode, short shift);
        void _ToolKeyUp(Tool tool, ref short keyCode, short shift);
        void Click();
        void DblClick();
        void CustomizeToolClick(Tool tool);
        void _ToolKeyPress(Tool tool, ref int keyAscii);
        void _ToolComboClose(Tool tool);
        void ToolKeyDown(Tool tool, ref short keyCode, short shift);
        void ToolKeyUp(Tool tool, ref short keyCode, short shift);
        void ToolKeyPress(Tool tool, ref int keyAscii);
        void ToolComboClose(Tool tool);
        void QueryUnload(ref bool cancel);
        void ToolClick(Tool tool);
        void Reset();
        void NewToolbar(string name);
        void ComboDrop(Tool tool);
        void ComboSelChange(Tool tool);
        void TextChange(Tool tool);
        void BandOpen(Band band, ref bool cancel);
        void BandClose(Band band);
        void ToolDblClick(Tool tool);
        void BandMove(Band band);
        void BandResize(Band band);
        void Error(short number, string description);
        void DataReady();
        void MouseEnter(Tool tool);
        void MouseExit(Tool tool);
        void MenuItemEnter(Tool tool);
        void MenuItemExit(Tool tool);
        void KeyDown(short keyCode, short shift);
        void KeyUp(short keyCode, short shift);
        void ChildBandChange(Band band);
        void CustomizeBegin();
        void FileDrop(Tool tool, string fileName);
        void CustomizeEnd();
        void MouseDown(short button, short shift, int x, int y);
        void MouseMove(short button, short shift, int x, int y);
        void MouseUp(short button, short shift, int x, int y);
        void Resize();
        void BandDock(Band band);
        void BandUndock(Band band);
        void ToolReset(Tool tool);
        void ToolGotFocus(Tool tool);
        void ToolLostFocus(Tool tool);
    }

    /// <summary>
    /// Event side of the same set: one event per IActiveBar2Events method, typed with the matching
    /// delegate. IActiveBar2Events_EventProvider implements every event explicitly, so subscribers
    /// reach them only through a reference typed as this interface.
    /// </summary>
    public interface IActiveBar2Events_Event
    {
        event IActiveBar2Events_WhatsThisHelpEventHandler WhatsThisHelp;
        event IActiveBar2Events_CustomizeHelpEventHandler CustomizeHelp;
        event IActiveBar2Events__ToolKeyDownEventHandler _ToolKeyDown;
        event IActiveBar2Events__ToolKeyUpEventHandler _ToolKeyUp;
        event IActiveBar2Events_ClickEventHandler Click;
        event IActiveBar2Events_DblClickEventHandler DblClick;
        event IActiveBar2Events_CustomizeToolClickEventHandler CustomizeToolClick;
        event IActiveBar2Events__ToolKeyPressEventHandler _ToolKeyPress;
        event IActiveBar2Events__ToolComboCloseEventHandler _ToolComboClose;
        event IActiveBar2Events_ToolKeyDownEventHandler ToolKeyDown;
        event IActiveBar2Events_ToolKeyUpEventHandler ToolKeyUp;
        event IActiveBar2Events_ToolKeyPressEventHandler ToolKeyPress;
        event IActiveBar2Events_ToolComboCloseEventHandler ToolComboClose;
        event IActiveBar2Events_QueryUnloadEventHandler QueryUnload;
        event IActiveBar2Events_ToolClickEventHandler ToolClick;
        event IActiveBar2Events_ResetEventHandler Reset;
        event IActiveBar2Events_NewToolbarEventHandler NewToolbar;
        event IActiveBar2Events_ComboDropEventHandler ComboDrop;
        event IActiveBar2Events_ComboSelChangeEventHandler ComboSelChange;
        event IActiveBar2Events_TextChangeEventHandler TextChange;
        event IActiveBar2Events_BandOpenEventHandler BandOpen;
        event IActiveBar2Events_BandCloseEventHandler BandClose;
        event IActiveBar2Events_ToolDblClickEventHandler ToolDblClick;
        event IActiveBar2Events_BandMoveEventHandler BandMove;
        event IActiveBar2Events_BandResizeEventHandler BandResize;
        event IActiveBar2Events_ErrorEventHandler Error;
        event IActiveBar2Events_DataReadyEventHandler DataReady;
        event IActiveBar2Events_MouseEnterEventHandler MouseEnter;
        event IActiveBar2Events_MouseExitEventHandler MouseExit;
        event IActiveBar2Events_MenuItemEnterEventHandler MenuItemEnter;
        event IActiveBar2Events_MenuItemExitEventHandler MenuItemExit;
        event IActiveBar2Events_KeyDownEventHandler KeyDown;
        event IActiveBar2Events_KeyUpEventHandler KeyUp;
        event IActiveBar2Events_ChildBandChangeEventHandler ChildBandChange;
        event IActiveBar2Events_CustomizeBeginEventHandler CustomizeBegin;
        event IActiveBar2Events_FileDropEventHandler FileDrop;
        event IActiveBar2Events_CustomizeEndEventHandler CustomizeEnd;
        event IActiveBar2Events_MouseDownEventHandler MouseDown;
        event IActiveBar2Events_MouseMoveEventHandler MouseMove;
        event IActiveBar2Events_MouseUpEventHandler MouseUp;
        event IActiveBar2Events_ResizeEventHandler Resize;
        event IActiveBar2Events_BandDockEventHandler BandDock;
        event IActiveBar2Events_BandUndockEventHandler BandUndock;
        event IActiveBar2Events_ToolResetEventHandler ToolReset;
        event IActiveBar2Events_ToolGotFocusEventHandler ToolGotFocus;
        event IActiveBar2Events_ToolLostFocusEventHandler ToolLostFocus;
    }

    /// <summary>
    /// Adapter from sink calls to delegates. Each method reads its own delegate field and, when it
    /// is not null, invokes it with the arguments it received, ref parameters included, so a
    /// handler's writes return to the caller. With the field null the call does nothing and ref
    /// arguments come back unchanged. All fields are public, so whoever creates a helper sets the
    /// delegate and the cookie directly.
    /// </summary>
    public sealed class IActiveBar2Events_SinkHelper : IActiveBar2Events
    {
        /// <summary>
        /// Cookie that identifies the connection; Finalize passes it to Unadvise for each helper in
        /// the sink list. It stays 0 until something writes it.
        /// </summary>
        public int m_dwCookie;
        /// <summary>
        /// Every delegate field starts null. A field may hold a combined delegate; invoking it then
        /// runs each handler in order, and a ref value written by one handler is what the next one
        /// sees.
        /// </summary>
        public IActiveBar2Events_WhatsThisHelpEventHandler m_WhatsThisHelpDelegate;
        public IActiveBar2Events_CustomizeHelpEventHandler m_CustomizeHelpDelegate;
        public IActiveBar2Events__ToolKeyDownEventHandler m__ToolKeyDownDelegate;
        public IActiveBar2Events__ToolKeyUpEventHandler m__ToolKeyUpDelegate;
        public IActiveBar2Events_ClickEventHandler m_ClickDelegate;
        public IActiveBar2Events_DblClickEventHandler m_DblClickDelegate;
        public IActiveBar2Events_CustomizeToolClickEventHandler m_CustomizeToolClickDelegate;
        public IActiveBar2Events__ToolKeyPressEventHandler m__ToolKeyPressDelegate;
        public IActiveBar2Events__ToolComboCloseEventHandler m__ToolComboCloseDelegate;
        public IActiveBar2Events_ToolKeyDownEventHandler m_ToolKeyDownDelegate;
        public IActiveBar2Events_ToolKeyUpEventHandler m_ToolKeyUpDelegate;
        public IActiveBar2Events_ToolKeyPressEventHandler m_ToolKeyPressDelegate;
        public IActiveBar2Events_ToolComboCloseEventHandler m_ToolComboCloseDelegate;
        public IActiveBar2Events_QueryUnloadEventHandler m_QueryUnloadDelegate;
        public IActiveBar2Events_ToolClickEventHandler m_ToolClickDelegate;
        public IActiveBar2Events_ResetEventHandler m_ResetDelegate;
        public IActiveBar2Events_NewToolbarEventHandler m_NewToolbarDelegate;
        public IActiveBar2Events_ComboDropEventHandler m_ComboDropDelegate;
        public IActiveBar2Events_ComboSelChangeEventHandler m_ComboSelChangeDelegate;
        public IActiveBar2Events_TextChangeEventHandler m_TextChangeDelegate;
        public IActiveBar2Events_BandOpenEventHandler m_BandOpenDelegate;
        public IActiveBar2Events_BandCloseEventHandler m_BandCloseDelegate;
        public IActiveBar2Events_ToolDblClickEventHandler m_ToolDblClickDelegate;
        public IActiveBar2Events_BandMoveEventHandler m_BandMoveDelegate;
        public IActiveBar2Events_BandResizeEventHandler m_BandResizeDelegate;
        public IActiveBar2Events_ErrorEventHandler m_ErrorDelegate;
        public IActiveBar2Events_DataReadyEventHandler m_DataReadyDelegate;
        public IActiveBar2Events_MouseEnterEventHandler m_MouseEnterDelegate;
        public IActiveBar2Events_MouseExitEventHandler m_MouseExitDelegate;
        public IActiveBar2Events_MenuItemEnterEventHandler m_MenuItemEnterDelegate;
        public IActiveBar2Events_MenuItemExitEventHandler m_MenuItemExitDelegate;
        public IActiveBar2Events_KeyDownEventHandler m_KeyDownDelegate;
        public IActiveBar2Events_KeyUpEventHandler m_KeyUpDelegate;
        public IActiveBar2Events_ChildBandChangeEventHandler m_ChildBandChangeDelegate;
        public IActiveBar2Events_CustomizeBeginEventHandler m_CustomizeBeginDelegate;
        public IActiveBar2Events_FileDropEventHandler m_FileDropDelegate;
        public IActiveBar2Events_CustomizeEndEventHandler m_CustomizeEndDelegate;
        public IActiveBar2Events_MouseDownEventHandler m_MouseDownDelegate;
        public IActiveBar2Events_MouseMoveEventHandler m_MouseMoveDelegate;
        public IActiveBar2Events_MouseUpEventHandler m_MouseUpDelegate;
        public IActiveBar2Events_ResizeEventHandler m_ResizeDelegate;
        public IActiveBar2Events_BandDockEventHandler m_BandDockDelegate;
        public IActiveBar2Events_BandUndockEventHandler m_BandUndockDelegate;
        public IActiveBar2Events_ToolResetEventHandler m_ToolResetDelegate;
        public IActiveBar2Events_ToolGotFocusEventHandler m_ToolGotFocusDelegate;
        public IActiveBar2Events_ToolLostFocusEventHandler m_ToolLostFocusDelegate;

        /// <summary>
        /// The null test makes an unset event a no-op; cancelDisplay then keeps whatever the caller
        /// put in it.
        /// </summary>
        public void WhatsThisHelp(Band band, Tool tool, ref bool cancelDisplay) { if (m_WhatsThisHelpDelegate != null) m_WhatsThisHelpDelegate(band, tool, ref cancelDisplay); }
        public void CustomizeHelp(int controlID, ref bool cancelDisplay) { if (m_CustomizeHelpDelegate != null) m_CustomizeHelpDelegate(controlID, ref cancelDisplay); }
        /// <summary>
        /// _ToolKeyDown is wired to its own field m__ToolKeyDownDelegate, separate from
        /// m_ToolKeyDownDelegate, so handlers for one never run for the other.
        /// </summary>
        public void _ToolKeyDown(Tool tool, ref short keyCode, short shift) { if (m__ToolKeyDownDelegate != null) m__ToolKeyDownDelegate(tool, ref keyCode, shift); }
        public void _ToolKeyUp(Tool tool, ref short keyCode, short shift) { if (m__ToolKeyUpDelegate != null) m__ToolKeyUpDelegate(tool, ref keyCode, shift); }
        public void Click() { if (m_ClickDelegate != null) m_ClickDelegate(); }
        public void DblClick() { if (m_DblClickDelegate != null) m_DblClickDelegate(); }
        public void CustomizeToolClick(Tool tool) { if (m_CustomizeToolClickDelegate != null) m_CustomizeToolClickDelegate(tool); }
        public void _ToolKeyPress(Tool tool, ref int keyAscii) { if (m__ToolKeyPressDelegate != null) m__ToolKeyPressDelegate(tool, ref keyAscii); }
        public void _ToolComboClose(Tool tool) { if (m__ToolComboCloseDelegate != null) m__ToolComboCloseDelegate(tool); }
        public void ToolKeyDown(Tool tool, ref short keyCode, short shift) { if (m_ToolKeyDownDelegate != null) m_ToolKeyDownDelegate(tool, ref keyCode, shift); }
        public void ToolKeyUp(Tool tool, ref short keyCode, short shift) { if (m_ToolKeyUpDelegate != null) m_ToolKeyUpDelegate(tool, ref keyCode, shift); }
        public void ToolKeyPress(Tool tool, ref int keyAscii) { if (m_ToolKeyPressDelegate != null) m_ToolKeyPressDelegate(tool, ref keyAscii); }
        public void ToolComboClose(Tool tool) { if (m_ToolComboCloseDelegate != null) m_ToolComboCloseDelegate(tool); }
        /// <summary>
        /// With handlers set, cancel ends up as the last value any of them wrote; without one, the
        /// caller's value is returned unchanged.
        /// </summary>
        public void QueryUnload(ref bool cancel) { if (m_QueryUnloadDelegate != null) m_QueryUnloadDelegate(ref cancel); }
        public void ToolClick(Tool tool) { if (m_ToolClickDelegate != null) m_ToolClickDelegate(tool); }
        public void Reset() { if (m_ResetDelegate != null) m_ResetDelegate(); }
        public void NewToolbar(string name) { if (m_NewToolbarDelegate != null) m_NewToolbarDelegate(name); }
        public void ComboDrop(Tool tool) { if (m_ComboDropDelegate != null) m_ComboDropDelegate(tool); }
        public void ComboSelChange(Tool tool) { if (m_ComboSelChangeDelegate != null) m_ComboSelChangeDelegate(tool); }
        public void TextChange(Tool tool) { if (m_TextChangeDelegate != null) m_TextChangeDelegate(tool); }
        /// <summary>
        /// Same rule as QueryUnload: the handler may change cancel and the caller sees the change.
        /// </summary>
        public void BandOpen(Band band, ref bool cancel) { if (m_BandOpenDelegate != null) m_BandOpenDelegate(band, ref cancel); }
        public void BandClose(Band band) { if (m_BandCloseDelegate != null) m_BandCloseDelegate(band); }
        public void ToolDblClick(Tool tool) { if (m_ToolDblClickDelegate != null) m_ToolDblClickDelegate(tool); }
        public void BandMove(Band band) { if (m_BandMoveDelegate != null) m_BandMoveDelegate(band); }
        public void BandResize(Band band) { if (m_BandResizeDelegate != null) m_BandResizeDelegate(band); }
        /// <summary>
        /// Error passes nothing by ref, so a handler cannot send a value back through this call.
        /// </summary>
        public void Error(short number, string description) { if (m_ErrorDelegate != null) m_ErrorDelegate(number, description); }
        public void DataReady() { if (m_DataReadyDelegate != null) m_DataReadyDelegate(); }
        public void MouseEnter(Tool tool) { if (m_MouseEnterDelegate != null) m_MouseEnterDelegate(tool); }
        public void MouseExit(Tool tool) { if (m_MouseExitDelegate != null) m_MouseExitDelegate(tool); }
        public void MenuItemEnter(Tool tool) { if (m_MenuItemEnterDelegate != null) m_MenuItemEnterDelegate(tool); }
        public void MenuItemExit(Tool tool) { if (m_MenuItemExitDelegate != null) m_MenuItemExitDelegate(tool); }
        public void KeyDown(short keyCode, short shift) { if (m_KeyDownDelegate != null) m_KeyDownDelegate(keyCode, shift); }
        public void KeyUp(short keyCode, short shift) { if (m_KeyUpDelegate != null) m_KeyUpDelegate(keyCode, shift); }
        public void ChildBandChange(Band band) { if (m_ChildBandChangeDelegate != null) m_ChildBandChangeDelegate(band); }
        public void CustomizeBegin() { if (m_CustomizeBeginDelegate != null) m_CustomizeBeginDelegate(); }
        public void FileDrop(Tool tool, string fileName) { if (m_FileDropDelegate != null) m_FileDropDelegate(tool, fileName); }
        public void CustomizeEnd() { if (m_CustomizeEndDelegate != null) m_CustomizeEndDelegate(); }
        public void MouseDown(short button, short shift, int x, int y) { if (m_MouseDownDelegate != null) m_MouseDownDelegate(button, shift, x, y); }
        public void MouseMove(short button, short shift, int x, int y) { if (m_MouseMoveDelegate != null) m_MouseMoveDelegate(button, shift, x, y); }
        public void MouseUp(short button, short shift, int x, int y) { if (m_MouseUpDelegate != null) m_MouseUpDelegate(button, shift, x, y); }
        public void Resize() { if (m_ResizeDelegate != null) m_ResizeDelegate(); }
        public void BandDock(Band band) { if (m_BandDockDelegate != null) m_BandDockDelegate(band); }
        public void BandUndock(Band band) { if (m_BandUndockDelegate != null) m_BandUndockDelegate(band); }
        public void ToolReset(Tool tool) { if (m_ToolResetDelegate != null) m_ToolResetDelegate(tool); }
        public void ToolGotFocus(Tool tool) { if (m_ToolGotFocusDelegate != null) m_ToolGotFocusDelegate(tool); }
        public void ToolLostFocus(Tool tool) { if (m_ToolLostFocusDelegate != null) m_ToolLostFocusDelegate(tool); }
    }

    internal sealed partial class IActiveBar2Events_EventProvider
    {
        /// <summary>
        /// Explicit implementation: the event is visible only through IActiveBar2Events_Event, and
        /// its accessors pass value unchanged to add_WhatsThisHelp and remove_WhatsThisHelp. Every
        /// event below follows the same pattern with its own pair of methods.
        /// </summary>
        event IActiveBar2Events_WhatsThisHelpEventHandler IActiveBar2Events_Event.WhatsThisHelp { add { add_WhatsThisHelp(value); } remove { remove_WhatsThisHelp(value); } }
        event IActiveBar2Events_CustomizeHelpEventHandler IActiveBar2Events_Event.CustomizeHelp { add { add_CustomizeHelp(value); } remove { remove_CustomizeHelp(value); } }
        /// <summary>
        /// Events whose names begin with an underscore forward to methods with a double underscore,
        /// such as add__ToolKeyDown and remove__ToolKeyDown, since add_ and remove_ are put in
        /// front of the full event name.
        /// </summary>
        event IActiveBar2Events__ToolKeyDownEventHandler IActiveBar2Events_Event._ToolKeyDown { add { add__ToolKeyDown(value); } remove { remove__ToolKeyDown(value); } }
        event IActiveBar2Events__ToolKeyUpEventHandler IActiveBar2Events_Event._ToolKeyUp { add { add__ToolKeyUp(value); } remove { remove__ToolKeyUp(value); } }
        event IActiveBar2Events_ClickEventHandler IActiveBar2Events_Event.Click { add { add_Click(value); } remove { remove_Click(value); } }
        event IActiveBar2Events_DblClickEventHandler IActiveBar2Events_Event.DblClick { add { add_DblClick(value); } remove { remove_DblClick(value); } }
        event IActiveBar2Events_CustomizeToolClickEventHandler IActiveBar2Events_Event.CustomizeToolClick { add { add_CustomizeToolClick(value); } remove { remove_CustomizeToolClick(value); } }
        event IActiveBar2Events__ToolKeyPressEventHandler IActiveBar2Events_Event._ToolKeyPress { add { add__ToolKeyPress(value); } remove { remove__ToolKeyPress(value); } }
        event IActiveBar2Events__ToolComboCloseEventHandler IActiveBar2Events_Event._ToolComboClose { add { add__ToolComboClose(value); } remove { remove__ToolComboClose(value); } }
        event IActiveBar2Events_ToolKeyDownEventHandler IActiveBar2Events_Event.ToolKeyDown { add { add_ToolKeyDown(value); } remove { remove_ToolKeyDown(value); } }
        event IActiveBar2Events_ToolKeyUpEventHandler IActiveBar2Events_Event.ToolKeyUp { add { add_ToolKeyUp(value); } remove { remove_ToolKeyUp(value); } }
        event IActiveBar2Events_ToolKeyPressEventHandler IActiveBar2Events_Event.ToolKeyPress { add { add_ToolKeyPress(value); } remove { remove_ToolKeyPress(value); } }
        event IActiveBar2Events_ToolComboCloseEventHandler IActiveBar2Events_Event.ToolComboClose { add { add_ToolComboClose(value); } remove { remove_ToolComboClose(value); } }
        event IActiveBar2Events_QueryUnloadEventHandler IActiveBar2Events_Event.QueryUnload { add { add_QueryUnload(value); } remove { remove_QueryUnload(value); } }
        event IActiveBar2Events_ToolClickEventHandler IActiveBar2Events_Event.ToolClick { add { add_ToolClick(value); } remove { remove_ToolClick(value); } }
        event IActiveBar2Events_ResetEventHandler IActiveBar2Events_Event.Reset { add { add_Reset(value); } remove { remove_Reset(value); } }
        event IActiveBar2Events_NewToolbarEventHandler IActiveBar2Events_Event.NewToolbar { add { add_NewToolbar(value); } remove { remove_NewToolbar(value); } }
        event IActiveBar2Events_ComboDropEventHandler IActiveBar2Events_Event.ComboDrop { add { add_ComboDrop(value); } remove { remove_ComboDrop(value); } }
        event IActiveBar2Events_ComboSelChangeEventHandler IActiveBar2Events_Event.ComboSelChange { add { add_ComboSelChange(value); } remove { remove_ComboSelChange(value); } }
        event IActiveBar2Events_TextChangeEventHandler IActiveBar2Events_Event.TextChange { add { add_TextChange(value); } remove { remove_TextChange(value); } }
        event IActiveBar2Events_BandOpenEventHandler IActiveBar2Events_Event.BandOpen { add { add_BandOpen(value); } remove { remove_BandOpen(value); } }
        event IActiveBar2Events_BandCloseEventHandler IActiveBar2Events_Event.BandClose { add { add_BandClose(value); } remove { remove_BandClose(value); } }
        event IActiveBar2Events_ToolDblClickEventHandler IActiveBar2Events_Event.ToolDblClick { add { add_ToolDblClick(value); } remove { remove_ToolDblClick(value); } }
        event IActiveBar2Events_BandMoveEventHandler IActiveBar2Events_Event.BandMove { add { add_BandMove(value); } remove { remove_BandMove(value); } }
        event IActiveBar2Events_BandResizeEventHandler IActiveBar2Events_Event.BandResize { add { add_BandResize(value); } remove { remove_BandResize(value); } }
        event IActiveBar2Events_ErrorEventHandler IActiveBar2Events_Event.Error { add { add_Error(value); } remove { remove_Error(value); } }
        event IActiveBar2Events_DataReadyEventHandler IActiveBar2Events_Event.DataReady { add { add_DataReady(value); } remove { remove_DataReady(value); } }
        event IActiveBar2Events_MouseEnterEventHandler IActiveBar2Events_Event.MouseEnter { add { add_MouseEnter(value); } remove { remove_MouseEnter(value); } }
        event IActiveBar2Events_MouseExitEventHandler IActiveBar2Events_Event.MouseExit { add { add_MouseExit(value); } remove { remove_MouseExit(value); } }
        event IActiveBar2Events_MenuItemEnterEventHandler IActiveBar2Events_Event.MenuItemEnter { add { add_MenuItemEnter(value); } remove { remove_MenuItemEnter(value); } }
        event IActiveBar2Events_MenuItemExitEventHandler IActiveBar2Events_Event.MenuItemExit { add { add_MenuItemExit(value); } remove { remove_MenuItemExit(value); } }
        event IActiveBar2Events_KeyDownEventHandler IActiveBar2Events_Event.KeyDown { add { add_KeyDown(value); } remove { remove_KeyDown(value); } }
        event IActiveBar2Events_KeyUpEventHandler IActiveBar2Events_Event.KeyUp { add { add_KeyUp(value); } remove { remove_KeyUp(value); } }
        event IActiveBar2Events_ChildBandChangeEventHandler IActiveBar2Events_Event.ChildBandChange { add { add_ChildBandChange(value); } remove { remove_ChildBandChange(value); } }
        event IActiveBar2Events_CustomizeBeginEventHandler IActiveBar2Events_Event.CustomizeBegin { add { add_CustomizeBegin(value); } remove { remove_CustomizeBegin(value); } }
        event IActiveBar2Events_FileDropEventHandler IActiveBar2Events_Event.FileDrop { add { add_FileDrop(value); } remove { remove_FileDrop(value); } }
        event IActiveBar2Events_CustomizeEndEventHandler IActiveBar2Events_Event.CustomizeEnd { add { add_CustomizeEnd(value); } remove { remove_CustomizeEnd(value); } }
        event IActiveBar2Events_MouseDownEventHandler IActiveBar2Events_Event.MouseDown { add { add_MouseDown(value); } remove { remove_MouseDown(value); } }
        event IActiveBar2Events_MouseMoveEventHandler IActiveBar2Events_Event.MouseMove { add { add_MouseMove(value); } remove { remove_MouseMove(value); } }
        event IActiveBar2Events_MouseUpEventHandler IActiveBar2Events_Event.MouseUp { add { add_MouseUp(value); } remove { remove_MouseUp(value); } }
        event IActiveBar2Events_ResizeEventHandler IActiveBar2Events_Event.Resize { add { add_Resize(value); } remove { remove_Resize(value); } }
        event IActiveBar2Events_BandDockEventHandler IActiveBar2Events_Event.BandDock { add { add_BandDock(value); } remove { remove_BandDock(value); } }
        event IActiveBar2Events_BandUndockEventHandler IActiveBar2Events_Event.BandUndock { add { add_BandUndock(value); } remove { remove_BandUndock(value); } }
        event IActiveBar2Events_ToolResetEventHandler IActiveBar2Events_Event.ToolReset { add { add_ToolReset(value); } remove { remove_ToolReset(value); } }
        event IActiveBar2Events_ToolGotFocusEventHandler IActiveBar2Events_Event.ToolGotFocus { add { add_ToolGotFocus(value); } remove { remove_ToolGotFocus(value); } }
        event IActiveBar2Events_ToolLostFocusEventHandler IActiveBar2Events_Event.ToolLostFocus { add { add_ToolLostFocus(value); } remove { remove_ToolLostFocus(value); } }

#pragma warning disable CS0465
        // Ends every connection still held; Dispose calls it.
        void Finalize()
        {
            // Locking this provider stops other code that also locks it from changing
            // m_ConnectionPoint or m_aEventSinkHelpers while connections are being ended.
            lock (this)
            {
                // When m_ConnectionPoint is already null the method does nothing, so calling it
                // again after it has run once is harmless.
                if (m_ConnectionPoint != null)
                {
                    // Each helper's cookie is passed to Unadvise while the connection point is
                    // still held, so every listed connection is ended before the reference is
                    // released.
                    foreach (IActiveBar2Events_SinkHelper sinkHelper in m_aEventSinkHelpers)
                        m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                    // The release has to come after the loop, because Unadvise is called on this
                    // same connection point.
                    Marshal.ReleaseComObject(m_ConnectionPoint);
                    // Setting both fields to null makes the test above fail on a later call, so
                    // the loop and the release run at most once per connection point.
                    m_ConnectionPoint = null;
                    m_aEventSinkHelpers = null;
                }
            }
        }
#pragma warning restore CS0465
    }

    /// <summary>
    /// Plain settable data. A new Tool starts with Enabled true, Checked false, and Name and
    /// Category null until set; Tools sets Name when it creates one.
    /// </summary>
    public class Tool
    {
        public string Name { get; set; }
        public string Category { get; set; }
        public bool Enabled { get; set; } = true;
        public bool Checked { get; set; }
    }

    // Keyed by name; a name looked up for the first time gets a new tool.
    public class Tools : IEnumerable
    {
        /// <summary>
        /// Holds tools in the order the indexer first created them; GetEnumerator yields them in
        /// that order.
        /// </summary>
        readonly List<Tool> list = new List<Tool>();

        /// <summary>
        /// Get-or-create lookup, so reading tools["Save"] never returns null: the first read adds a
        /// tool named Save and later reads return that same object. The class has no setter and no
        /// remove, so the list only grows.
        /// </summary>
        public Tool this[string name]
        {
            get
            {
                // Find scans from the front and compares with string ==, which is ordinal and
                // case-sensitive, so "Save" and "save" become two tools. A null name matches a
                // tool whose Name is null.
                Tool tool = list.Find(t => t.Name == name);
                // The lookup itself adds to the list. Example: with the list empty, tools["Open"]
                // adds one tool, and a second tools["Open"] finds it, leaving the count at 1.
                if (tool == null) list.Add(tool = new Tool { Name = name });
                return tool;
            }
        }

        /// <summary>
        /// Returns the List&lt;Tool&gt; enumerator. Reading an unknown name through the indexer
        /// during a foreach adds to the list, and List&lt;T&gt; then throws
        /// InvalidOperationException on the next MoveNext.
        /// </summary>
        public IEnumerator GetEnumerator() { return list.GetEnumerator(); }
    }

    /// <summary>
    /// Holds only visibility, which starts true; a band does not store its own name, because Bands
    /// keys it.
    /// </summary>
    public class Band
    {
        public bool Visible { get; set; } = true;
    }

    // Keyed by name; a name looked up for the first time gets a new band.
    public class Bands
    {
        /// <summary>
        /// Dictionary with the default string comparer, so keys are ordinal and case-sensitive; a
        /// null name makes TryGetValue throw ArgumentNullException.
        /// </summary>
        readonly Dictionary<string, Band> bands = new Dictionary<string, Band>();

        /// <summary>
        /// Same get-or-create rule as Tools, but with hashed lookup. Example: after
        /// bands["Std"].Visible = false, bands["Std"].Visible reads false, because the second
        /// lookup returns the stored Band rather than a new one.
        /// </summary>
        public Band this[string name]
        {
            get
            {
                Band band;
                // The chained assignment stores the new Band under name and also keeps it in band,
                // so the object returned is the one stored.
                if (!bands.TryGetValue(name, out band)) bands[name] = band = new Band();
                return band;
            }
        }
    }
}
