// Stand-in for the Infragistics WinForms grid (Infragistics.Win.UltraWinGrid): the event
// arguments of the grid's events. Written from the calls that 003, 006 and 008 make.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Printing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinGrid
{
    public class InitializeLayoutEventArgs : EventArgs
    {
        /// <summary>
        /// The layout argument is dropped and no Layout property is exposed in this stub, unlike
        /// Infragistics, whose InitializeLayout handlers read the grid's layout through e.Layout.
        /// </summary>
        public InitializeLayoutEventArgs(UltraGridLayout layout) { }
    }

    public class InitializeRowEventArgs : EventArgs
    {
        public InitializeRowEventArgs(UltraGridRow row) { Row = row; }
        public UltraGridRow Row { get; private set; }
    }

    public class CellEventArgs : EventArgs
    {
        public CellEventArgs(UltraGridCell cell) { Cell = cell; }
        public UltraGridCell Cell { get; private set; }
    }

    public class ClickCellEventArgs : CellEventArgs
    {
        public ClickCellEventArgs(UltraGridCell cell) : base(cell) { }
    }

    public class RowEventArgs : EventArgs
    {
        public RowEventArgs(UltraGridRow row) { Row = row; }
        public UltraGridRow Row { get; private set; }
    }

    public class DoubleClickRowEventArgs : RowEventArgs
    {
        public DoubleClickRowEventArgs(UltraGridRow row) : base(row) { }
    }

    public class BandEventArgs : EventArgs
    {
        public BandEventArgs(UltraGridBand band) { Band = band; }
        public UltraGridBand Band { get; private set; }
    }

    public class BeforeSortChangeEventArgs : CancelEventArgs
    {
        public BeforeSortChangeEventArgs(UltraGridBand band) { Band = band; }
        public UltraGridBand Band { get; private set; }
    }

    public class AfterSelectChangeEventArgs : EventArgs
    {
        public AfterSelectChangeEventArgs(Type type) { Type = type; }
        /// <summary>The kind of item whose selection changed: UltraGridRow, UltraGridCell or ColumnHeader.</summary>
        public Type Type { get; private set; }
    }

    public class AfterColPosChangedEventArgs : EventArgs
    {
        public AfterColPosChangedEventArgs(PosChanged posChanged, ColumnHeader[] columnHeaders)
        {
            PosChanged = posChanged;
            ColumnHeaders = columnHeaders;
        }
        public PosChanged PosChanged { get; private set; }
        public ColumnHeader[] ColumnHeaders { get; private set; }
    }

    public class BeforeExitEditModeEventArgs : CancelEventArgs
    {
        public BeforeExitEditModeEventArgs(bool cancellingEditOperation)
        {
            CancellingEditOperation = cancellingEditOperation;
        }
        /// <summary>True when the edit is being dropped rather than kept.</summary>
        public bool CancellingEditOperation { get; private set; }
    }

    public class DataErrorInfo
    {
        internal DataErrorInfo(UltraGridCell cell, string errorText)
        {
            Cell = cell;
            ErrorText = errorText;
        }
        public UltraGridCell Cell { get; private set; }
        public string ErrorText { get; private set; }
    }

    public class MultiCellOperationErrorInfo
    {
        internal MultiCellOperationErrorInfo(MultiCellOperation operation) { Operation = operation; }
        public MultiCellOperation Operation { get; private set; }
    }

    public class ErrorEventArgs : CancelEventArgs
    {
        public ErrorEventArgs(ErrorType errorType, DataErrorInfo dataErrorInfo, MultiCellOperationErrorInfo multiCellOperationErrorInfo)
        {
            ErrorType = errorType;
            DataErrorInfo = dataErrorInfo;
            MultiCellOperationErrorInfo = multiCellOperationErrorInfo;
        }
        public ErrorType ErrorType { get; private set; }
        public DataErrorInfo DataErrorInfo { get; private set; }
        public MultiCellOperationErrorInfo MultiCellOperationErrorInfo { get; private set; }
    }

    public class BeforeColumnChooserDisplayedEventArgs : CancelEventArgs
    {
        public BeforeColumnChooserDisplayedEventArgs(ColumnChooserDialog dialog) { Dialog = dialog; }
        public ColumnChooserDialog Dialog { get; private set; }
    }

    public class CancelablePrintPreviewEventArgs : CancelEventArgs
    {
        public CancelablePrintPreviewEventArgs(PrintDocument printDocument) { PrintDocument = printDocument; }
        public PrintDocument PrintDocument { get; private set; }
    }

    /// <summary>Lists the columns of the grid's first band with a check box each; unchecking hides the column.</summary>
    public class UltraGridColumnChooser : Control
    {
        private readonly CheckedListBox _list = new CheckedListBox { Dock = DockStyle.Fill, CheckOnClick = true, IntegralHeight = false };
        private UltraGridBase _grid;
        private bool _filling;

        public UltraGridColumnChooser()
        {
            Controls.Add(_list);
            _list.ItemCheck += List_ItemCheck;
        }

        public ColumnChooserStyle Style { get; set; }

        internal UltraGridBase SourceGrid
        {
            get { return _grid; }
            set { _grid = value; Fill(); }
        }

        private void Fill()
        {
            _filling = true;
            _list.Items.Clear();
            if (_grid != null && _grid.DisplayLayout.Bands.Count > 0)
            {
                foreach (var column in _grid.DisplayLayout.Bands[0].Columns.Order)
                {
                    if (column.ExcludeFromColumnChooser == ExcludeFromColumnChooser.True) continue;
                    _list.Items.Add(new Entry(column), !column.Hidden);
                }
            }
            _filling = false;
        }

        private void List_ItemCheck(object sender, ItemCheckEventArgs e)
        {
            if (_filling) return;
            var column = ((Entry)_list.Items[e.Index]).Column;
            column.Hidden = e.NewValue != CheckState.Checked;
            _grid.OnUserColumnsChanged(PosChanged.HiddenStateChanged, column);
        }

        private class Entry
        {
            public Entry(UltraGridColumn column) { Column = column; }
            public UltraGridColumn Column { get; private set; }
            public override string ToString() { return Column.Header.Caption; }
        }
    }

    /// <summary>The dialog the row selector header's button opens, to show or hide columns.</summary>
    public class ColumnChooserDialog : Form
    {
        public ColumnChooserDialog()
        {
            Text = "Field Chooser";
            FormBorderStyle = FormBorderStyle.SizableToolWindow;
            ShowInTaskbar = false;
            Size = new Size(220, 320);
            StartPosition = FormStartPosition.CenterParent;
            ColumnChooserControl = new UltraGridColumnChooser { Dock = DockStyle.Fill };
            Controls.Add(ColumnChooserControl);
        }

        public UltraGridColumnChooser ColumnChooserControl { get; private set; }
    }
}

namespace Infragistics.Win.UltraWinGrid.Resources
{
    /// <summary>Replacement texts for the grid's own strings, such as tooltips.</summary>
    public class Customizer
    {
        private static readonly System.Collections.Generic.Dictionary<string, string> Strings = new System.Collections.Generic.Dictionary<string, string>();

        public static void SetCustomizedString(string name, string value) { Strings[name] = value; }
        internal static string GetCustomizedString(string name) { string s; return Strings.TryGetValue(name, out s) ? s : null; }
    }
}
