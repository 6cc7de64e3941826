/*
 * Gives the ledger control's COM classes interface names that C# code can instantiate, because new
 * on an interface marked ComImport with a CoClass attribute creates the class it names. Ledger50
 * joins the default dispatch interface with the event interface, so one reference reaches both.
 * Small plain interfaces model cells, rows and headers, and Ledger50Constants maps switch names
 * onto existing E_LDG_LdgFlag values.
 */
namespace LEDGER50Lib
{
    using System.Runtime.InteropServices;
    using Microsoft.VisualBasic.CompilerServices;

    // Coclass interfaces: each carries the GUID of its class's default interface.
    [ComImport, Guid("709F7AE4-E049-11D2-9362-00403332E72F"), CoClass(typeof(Ledger50Class))]
    public interface Ledger50 : _DLedger50, _DLedger50Events_Event
    {
    }

    [ComImport, Guid("F791C04C-ED95-11D2-9362-00403332E72F"), CoClass(typeof(LdgFaceClass))]
    public interface LdgFace : ILdgIFace_Face
    {
    }

    [ComImport, Guid("FDFF13A4-3922-11D3-9362-00403332E72F"), CoClass(typeof(LdgIFaceExtClass))]
    public interface LdgIFaceExt : ILdgIFace_Ext
    {
    }

    [ComImport, Guid("88F18FE4-EE5C-11D2-9362-00403332E72F"), CoClass(typeof(LdgIFaceFileClass))]
    public interface LdgIFaceFile : ILdgIFace_File
    {
    }

    [ComImport, Guid("9A8B1BC7-E819-11D2-9362-00403332E72F"), CoClass(typeof(LdgIFaceMergeClass))]
    public interface LdgIFaceMerge : ILdgIFace_Merge
    {
    }

    [ComImport, Guid("88F18FE7-EE5C-11D2-9362-00403332E72F"), CoClass(typeof(LdgIFacePrinterClass))]
    public interface LdgIFacePrinter : ILdgIFace_Printer
    {
    }

    [ComImport, Guid("774C7544-02D7-11D3-9362-00403332E72F"), CoClass(typeof(LdgIFaceSelectionClass))]
    public interface LdgIFaceSelection : ILdgIFace_Selection
    {
    }

    public interface ILdgIFace_Cell
    {
        string Text { get; }
    }

    /// <summary>
    /// Cell adds nothing to ILdgIFace_Cell, so Text stays read-only.
    /// </summary>
    public interface Cell : ILdgIFace_Cell
    {
    }

    public interface LdgRow
    {
        bool HideBaseLine { get; set; }
    }

    public interface LdgHeadFooter
    {
    }

    /// <summary>
    /// Bare switch names frmMCLdg reaches through Imports LEDGER50Lib.
    /// </summary>
    [StandardModule]
    public static class Ledger50Constants
    {
        /// <summary>
        /// These three names equal 0x8000, 0x10000 and 0x20000, so all three set together give
        /// 0x38000.
        /// </summary>
        public const E_LDG_LdgFlag OutlineVisible = E_LDG_LdgFlag.LDG_FLAG_NO_PREFIX_COL;
        public const E_LDG_LdgFlag ColBandVisible = E_LDG_LdgFlag.LDG_FLAG_NO_AUTO_NEW_ROW;
        public const E_LDG_LdgFlag HorzGridVisible = E_LDG_LdgFlag.LDG_FLAG_NO_GRID_LINES;
    }
}
