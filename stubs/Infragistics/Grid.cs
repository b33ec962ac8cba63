// Stand-in for the Infragistics WinForms grid (Infragistics.Win.UltraWinGrid.UltraGrid). The
// control binds to DataSource/DataMember through the form's BindingContext, keeps the rows and
// columns in the model of GridModel.cs and shows them through DataGridViews (GridView.cs): band 0
// on top and, when the data has child relations, the active row's child rows below.
// Written from the calls that 003, 006 and 008 make; it is not the vendor's code.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Drawing.Printing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win;

namespace Infragistics.Win.UltraWinGrid
{
    /// <summary>
    /// The grid. It raises InitializeLayout once the bands exist, InitializeRow for each new or
    /// changed row, and the selection, activation, editing and click events as they happen.
    /// </summary>
    public class UltraGridBase : Control, ISupportInitialize
    {
        /// <summary>
        /// Binds a data source through a CurrencyManager taken from the form's BindingContext, or
        /// from a private one when the grid has none. It builds band 0's columns and any child
        /// bands from the list's properties, then raises InitializeLayout and after it
        /// InitializeRow for each loaded row. Model changes reach the views through the
        /// On...Changed methods, which do nothing while BeginUpdate or an internal update holds
        /// _updateDepth above zero. The active row follows the currency position and also moves it,
        /// with _positionSync and _viewSync stopping each side from echoing the other.
        /// </summary>
        private readonly UltraGridLayout _layout;
        private readonly SelectedItems _selected;
        private readonly ColScrollRegion _colScrollRegion;
        internal readonly GridView MainView;
        internal GridView DetailView;
        private Splitter _splitter;
        private object _dataSource;
        private string _dataMember = "";
        private CurrencyManager _cm;
        private BindingContext _ownContext;
        private RowsCollection _rows;
        private UltraGridRow _activeRow;
        private UltraGridCell _activeCell;
        private bool _initializing, _viewSync, _positionSync;
        private int _updateDepth;
        private Action _pendingDefault;

        public UltraGridBase()
        {
            // Tab goes straight to the view inside; Focus() on the grid hands the focus on to it.
            SetStyle(ControlStyles.Selectable, false);
            _layout = new UltraGridLayout(this);
            _selected = new SelectedItems(this);
            _colScrollRegion = new ColScrollRegion(this);
            var band = new UltraGridBand(_layout, "", null, null);
            _layout.Bands.List.Add(band);
            _rows = new RowsCollection(band, null);
            MainView = new GridView(this) { Dock = DockStyle.Fill };
            Controls.Add(MainView);
            MainView.SetSource(band, _rows);
        }

        #region Events

        public event InitializeLayoutEventHandler InitializeLayout;
        public event InitializeRowEventHandler InitializeRow;
        public event AfterSelectChangeEventHandler AfterSelectChange;
        public event CellEventHandler ClickCellButton;
        public event ClickCellEventHandler ClickCell;
        public event DoubleClickRowEventHandler DoubleClickRow;
        public event CellEventHandler CellChange;
        public event CellEventHandler AfterCellListCloseUp;
        public event ErrorEventHandler Error;
        public event AfterColPosChangedEventHandler AfterColPosChanged;
        public event BeforeSortChangeEventHandler BeforeSortChange;
        public event BandEventHandler AfterSortChange;
        public event EventHandler AfterEnterEditMode;
        public event BeforeExitEditModeEventHandler BeforeExitEditMode;
        public event RowEventHandler BeforeRowActivate;
        public event CancelEventHandler BeforeRowDeactivate;
        /// <summary>Raised for rows added through a template add-row, which this grid does not show; so never raised here.</summary>
        public event RowEventHandler AfterRowInsert;
        public event BeforeColumnChooserDisplayedEventHandler BeforeColumnChooserDisplayed;
        public event InitializePrintPreviewEventHandler InitializePrintPreview;

        #endregion

        #region Properties

        public UltraGridLayout DisplayLayout { get { return _layout; } }

        /// <summary>The rows of band 0, in the order shown.</summary>
        public RowsCollection Rows { get { return _rows; } }

        public SelectedItems Selected { get { return _selected; } }

        public ColScrollRegion ActiveColScrollRegion { get { return _colScrollRegion; } }

        /// <summary>
        /// Only stored in this stub and read nowhere, while the real grid uses this setting to
        /// decide whether application styling applies to the control.
        /// </summary>
        public bool UseAppStyling { get; set; }

        /// <summary>The list the rows come from: a DataSet, DataTable, DataView, list or binding source.</summary>
        [DefaultValue(null)]
        public object DataSource
        {
            get { return _dataSource; }
            set { _dataSource = value; Bind(); }
        }

        /// <summary>The table or list of DataSource to show.</summary>
        [DefaultValue("")]
        public string DataMember
        {
            get { return _dataMember; }
            set { _dataMember = value ?? ""; Bind(); }
        }

        /// <summary>The active row; setting it moves the current position of the bound list too.</summary>
        public UltraGridRow ActiveRow
        {
            get { return _activeRow; }
            set { SetActiveRow(value, true); }
        }

        /// <summary>The active cell; setting it activates its row too.</summary>
        public UltraGridCell ActiveCell
        {
            get { return _activeCell; }
            set
            {
                if (value == _activeCell) return;
                if (value != null && value.Row != _activeRow && !SetActiveRow(value.Row, true)) return;
                CommitEdit();
                _activeCell = value;
                SyncCurrentCell();
            }
        }

        internal int HorizontalOffset
        {
            get { return MainView.HorizontalScrollingOffset; }
            set
            {
                int max = Math.Max(0, MainView.Columns.GetColumnsWidth(DataGridViewElementStates.Visible) - MainView.DisplayRectangle.Width + MainView.RowHeadersWidth);
                MainView.HorizontalScrollingOffset = Math.Max(0, Math.Min(value, max));
            }
        }

        #endregion

        #region Binding

        void ISupportInitialize.BeginInit() { _initializing = true; }
        void ISupportInitialize.EndInit()
        {
            _initializing = false;
            if (_dataSource != null) Bind();
        }

        protected override void OnBindingContextChanged(EventArgs e)
        {
            base.OnBindingContextChanged(e);
            if (_dataSource != null && BindingContext != null && _ownContext != null)
            {
                _ownContext = null;
                Bind();
            }
        }

        private UltraGridBand Band0 { get { return _layout.Bands[0]; } }

        private static bool IsList(PropertyDescriptor pd)
        {
            var type = pd.PropertyType;
            return !type.IsArray && (typeof(IList).IsAssignableFrom(type) || typeof(IListSource).IsAssignableFrom(type));
        }

        /// <summary>
        /// Reads the bands from the bound list, raises InitializeLayout, then InitializeRow for
        /// each row. Band 0 and its settings are kept across bindings; columns whose key and type
        /// stay the same keep their settings.
        /// </summary>
        private void Bind()
        {
            if (_initializing) return;
            EndCellEdit(false);
            if (_cm != null)
            {
                _cm.PositionChanged -= Cm_PositionChanged;
                _cm = null;
            }
            _rows.Detach();
            _selected.Rows.Set(new UltraGridRow[0]);
            _activeRow = null;
            _activeCell = null;

            var band0 = Band0;
            var oldChildren = _layout.Bands.List.Skip(1).ToList();
            _layout.Bands.List.RemoveRange(1, _layout.Bands.List.Count - 1);
            band0.ChildBandList.Clear();

            if (_dataSource == null)
            {
                band0.Columns.SetBound(new PropertyDescriptor[0]);
                _rows = new RowsCollection(band0, null);
                RefreshViews();
                return;
            }

            var context = BindingContext;
            if (context == null) context = _ownContext ?? (_ownContext = new BindingContext());
            _cm = (CurrencyManager)context[_dataSource, _dataMember];
            var props = _cm.GetItemProperties().Cast<PropertyDescriptor>().ToList();
            var listName = (_cm.List as ITypedList)?.GetListName(null);
            band0.Key = string.IsNullOrEmpty(_dataMember) ? listName ?? "" : _dataMember.Split('.').Last();
            band0.Columns.SetBound(props.Where(p => !IsList(p)));
            AddChildBands(band0, _cm.List as ITypedList, new List<PropertyDescriptor>(), props, oldChildren);

            _rows = new RowsCollection(band0, null);
            _rows.Attach(_cm.List);
            var added = _rows.Reload(false);
            _cm.PositionChanged += Cm_PositionChanged;

            _updateDepth++;
            try
            {
                OnInitializeLayout(new InitializeLayoutEventArgs(_layout));
                foreach (var row in added) FireInitializeRow(row);
            }
            finally { _updateDepth--; }
            RefreshViews();
            if (_cm.Count > 0 && _cm.Position >= 0)
                SetActiveRow(_rows.GetRowWithListIndex(_cm.Position), false);
        }

        private void AddChildBands(UltraGridBand parent, ITypedList typed, List<PropertyDescriptor> path, IEnumerable<PropertyDescriptor> props, List<UltraGridBand> old)
        {
            if (typed == null || path.Count > 4) return;
            foreach (var pd in props.Where(IsList))
            {
                var childPath = new List<PropertyDescriptor>(path) { pd };
                var childProps = typed.GetItemProperties(childPath.ToArray()).Cast<PropertyDescriptor>().ToList();
                var band = old.FirstOrDefault(b => b.Key == pd.Name && b.ParentBand == parent) ?? new UltraGridBand(_layout, pd.Name, parent, pd);
                band.Relation = pd;
                band.ChildBandList.Clear();
                band.Columns.SetBound(childProps.Where(p => !IsList(p)));
                parent.ChildBandList.Add(band);
                _layout.Bands.List.Add(band);
                AddChildBands(band, typed, childPath, childProps, old);
            }
        }

        private void Cm_PositionChanged(object sender, EventArgs e)
        {
            if (_positionSync || _cm == null) return;
            var row = _cm.Position < 0 ? null : _rows.GetRowWithListIndex(_cm.Position);
            if (row != null && _activeRow != null && _activeRow.Band != Band0 && _activeRow.ParentRow == row) return;
            SetActiveRow(row, false);
        }

        /// <summary>Raises InitializeLayout again for the current layout.</summary>
        public void FireInitializeLayout(InitializeLayoutEventArgs e)
        {
            _updateDepth++;
            try { OnInitializeLayout(e ?? new InitializeLayoutEventArgs(_layout)); }
            finally { _updateDepth--; }
            RefreshViews();
        }

        private void OnInitializeLayout(InitializeLayoutEventArgs e)
        {
            InitializeLayout?.Invoke(this, e);
        }

        internal void FireInitializeRow(UltraGridRow row)
        {
            if (row.Initializing || row.IsRemoved) return;
            row.Initializing = true;
            try { InitializeRow?.Invoke(this, new InitializeRowEventArgs(row)); }
            finally { row.Initializing = false; }
        }

        #endregion

        #region Model to view

        internal void OnLayoutChanged()
        {
            if (_updateDepth > 0) return;
            MainView.ApplyLayout();
            DetailView?.ApplyLayout();
        }

        internal void OnColumnChanged(UltraGridColumn column)
        {
            if (_updateDepth > 0) return;
            ViewFor(column.Band)?.SyncColumn(column);
        }

        internal void OnColumnsChanged(UltraGridBand band)
        {
            if (_updateDepth > 0) return;
            ViewFor(band)?.SyncColumns();
        }

        internal void OnColumnOrderChanged(UltraGridBand band)
        {
            if (_updateDepth > 0) return;
            ViewFor(band)?.SyncOrder();
        }

        internal void OnSortChanged(UltraGridBand band)
        {
            if (band == Band0) _rows.Sort();
            if (DetailView != null && DetailView.Source != null && DetailView.Source.Band == band) DetailView.Source.Sort();
            if (_updateDepth > 0) return;
            var view = ViewFor(band);
            if (view != null) { view.SyncGlyphs(); view.SyncRows(); }
        }

        internal void OnRowsChanged(RowsCollection rows)
        {
            foreach (var row in _selected.Rows.List.Where(r => r.IsRemoved).ToList()) _selected.Rows.RemoveQuiet(row);
            if (_activeRow != null && _activeRow.IsRemoved)
            {
                _activeRow = null;
                _activeCell = null;
            }
            if (_updateDepth > 0) return;
            if (MainView.Source == rows) MainView.SyncRows();
            if (DetailView != null && DetailView.Source == rows) DetailView.SyncRows();
            if (rows == _rows) UpdateDetailSource();
        }

        internal void OnRowChanged(UltraGridRow row)
        {
            if (_updateDepth > 0) return;
            MainView.InvalidateModelRow(row);
            DetailView?.InvalidateModelRow(row);
        }

        internal void OnRowRemoved(UltraGridRow row)
        {
            _selected.Rows.RemoveQuiet(row);
        }

        internal void OnSchemaChanged()
        {
            if (_cm == null) return;
            var props = _cm.GetItemProperties().Cast<PropertyDescriptor>().ToList();
            Band0.Columns.SetBound(props.Where(p => !IsList(p)));
            OnColumnsChanged(Band0);
        }

        internal GridView ViewFor(UltraGridBand band)
        {
            if (MainView.Band == band) return MainView;
            if (DetailView != null && DetailView.Band == band) return DetailView;
            return null;
        }

        private GridView ViewFor(UltraGridRow row)
        {
            if (row == null) return null;
            if (MainView.Source == row.ParentCollection) return MainView;
            if (DetailView != null && DetailView.Source == row.ParentCollection) return DetailView;
            return null;
        }

        /// <summary>Rebuilds both views from the model.</summary>
        private void RefreshViews()
        {
            if (_updateDepth > 0) return;
            var firstChild = Band0.ChildBandList.FirstOrDefault(b => !b.Hidden);
            if (firstChild != null && DetailView == null)
            {
                // The real grid shows child bands inline, under expandable parent rows. This stub
                // instead adds a second view docked at the bottom, with a splitter above it, sized
                // to two fifths of the grid's height but at least 60 pixels (a 300-pixel grid gets
                // 120).
                DetailView = new GridView(this) { Dock = DockStyle.Bottom, Height = Math.Max(60, Height * 2 / 5) };
                _splitter = new Splitter { Dock = DockStyle.Bottom, Height = 4 };
                Controls.Add(_splitter);
                Controls.Add(DetailView);
                Controls.SetChildIndex(MainView, 0);
            }
            else if (firstChild == null && DetailView != null)
            {
                Controls.Remove(DetailView);
                Controls.Remove(_splitter);
                DetailView.Dispose();
                _splitter.Dispose();
                DetailView = null;
                _splitter = null;
            }
            MainView.SetSource(Band0, _rows);
            MainView.ApplyLayout();
            MainView.SyncColumns();
            MainView.SyncRows();
            UpdateDetailSource();
            SyncCurrentCell();
        }

        /// <summary>The lower view shows the child rows of the active band-0 row.</summary>
        private void UpdateDetailSource()
        {
            if (DetailView == null) return;
            var band = Band0.ChildBandList.FirstOrDefault(b => !b.Hidden);
            var parent = _activeRow == null ? null : _activeRow.Band == Band0 ? _activeRow : _activeRow.ParentRow;
            RowsCollection rows = null;
            if (parent != null && band != null && !parent.IsRemoved) rows = parent.ChildBands[band].Rows;
            if (DetailView.Band != band || DetailView.Source != rows)
            {
                DetailView.SetSource(band, rows);
                DetailView.ApplyLayout();
                DetailView.SyncColumns();
            }
            DetailView.SyncRows();
        }

        internal void SyncCurrentCell()
        {
            if (_viewSync) return;
            _viewSync = true;
            try
            {
                var view = ViewFor(_activeRow);
                if (view != null) view.ShowCurrent(_activeRow, _activeCell);
                if (view != MainView && _activeRow?.ParentRow == null) MainView.ShowCurrent(null, null);
            }
            finally { _viewSync = false; }
        }

        /// <summary>Stops showing changes: the rows still follow the data, but the views are left as they are.</summary>
        public void BeginUpdate() { _updateDepth++; }

        /// <summary>Shows changes again once every BeginUpdate is ended.</summary>
        public void EndUpdate()
        {
            if (_updateDepth > 0 && --_updateDepth == 0) RefreshViews();
        }

        #endregion

        #region Activation and selection

        private bool SetActiveRow(UltraGridRow value, bool moveCurrency)
        {
            if (value == _activeRow) return true;
            if (_activeRow != null)
            {
                var ce = new CancelEventArgs();
                BeforeRowDeactivate?.Invoke(this, ce);
                if (ce.Cancel) return false;
                CommitEdit();
                if (!_activeRow.IsRemoved) _activeRow.Update();
            }
            if (value != null) BeforeRowActivate?.Invoke(this, new RowEventArgs(value));
            var previousBand0Row = _activeRow == null ? null : _activeRow.Band == Band0 ? _activeRow : _activeRow.ParentRow;
            _activeRow = value;
            if (_activeCell != null && _activeCell.Row != value) _activeCell = null;
            if (value != null && moveCurrency && _cm != null)
            {
                var band0Row = value.Band == Band0 ? value : value.ParentRow;
                if (band0Row != null && band0Row.ListIndex < _cm.Count && _cm.Position != band0Row.ListIndex)
                {
                    _positionSync = true;
                    try { _cm.Position = band0Row.ListIndex; }
                    finally { _positionSync = false; }
                }
            }
            var band0Now = value == null ? null : value.Band == Band0 ? value : value.ParentRow;
            if (band0Now != previousBand0Row) UpdateDetailSource();
            SyncCurrentCell();
            return true;
        }

        /// <summary>The view moved its current cell: the model follows.</summary>
        internal void OnViewCurrentChanged(GridView view, UltraGridRow row, UltraGridColumn column)
        {
            if (_viewSync) return;
            _viewSync = true;
            try
            {
                if (row != _activeRow) SetActiveRow(row, true);
                var cell = row == null || column == null ? null : row.Cells[column];
                if (_activeRow == row) _activeCell = cell;
            }
            finally { _viewSync = false; }
        }

        private bool _selectionFromView;

        internal void OnSelectionChanged(Type type, bool raise = true)
        {
            if (!_selectionFromView && _updateDepth == 0)
            {
                _viewSync = true;
                try
                {
                    MainView.ShowSelection();
                    DetailView?.ShowSelection();
                }
                finally { _viewSync = false; }
            }
            if (raise) AfterSelectChange?.Invoke(this, new AfterSelectChangeEventArgs(type));
        }

        /// <summary>The user changed the selection in a view: Selected.Rows becomes that view's selected rows.</summary>
        internal void OnViewSelectionChanged(GridView view, List<UltraGridRow> rows)
        {
            if (_viewSync) return;
            _selectionFromView = true;
            try
            {
                if (rows.Count > 0 && view != MainView) MainView.ClearSelectionQuiet();
                if (rows.Count > 0 && view != DetailView) DetailView?.ClearSelectionQuiet();
                if (rows.Count == 0 && _selected.Rows.List.Any(r => ViewFor(r) != view)) return;
                var before = _selected.Rows.List.ToList();
                _selected.Rows.Set(rows);
                if (!before.SequenceEqual(rows)) AfterSelectChange?.Invoke(this, new AfterSelectChangeEventArgs(typeof(UltraGridRow)));
            }
            finally { _selectionFromView = false; }
        }

        #endregion

        #region Editing

        internal TextBoxBase EditTextBox
        {
            get
            {
                var view = ViewFor(_activeRow);
                return view != null && view.IsCurrentCellInEditMode ? view.EditingControl as TextBoxBase : null;
            }
        }

        internal bool IsEditDirty
        {
            get { var view = ViewFor(_activeRow); return view != null && view.IsCurrentCellDirty; }
        }

        internal bool IsCellInEditMode(UltraGridCell cell)
        {
            var view = ViewFor(cell.Row);
            return view != null && view.IsCurrentCellInEditMode && view.CurrentModelCell == cell;
        }

        /// <summary>The value of the text being edited in cell, converted to the column's type.</summary>
        internal object GetEditValue(UltraGridCell cell)
        {
            var view = ViewFor(cell.Row);
            return view.ParseEdited(cell);
        }

        internal void SetEditText(UltraGridCell cell)
        {
            ViewFor(cell.Row)?.RefreshEditing(cell);
        }

        /// <summary>Ends editing of the current cell, keeping (applyChanges) or dropping what was typed.</summary>
        internal bool EndCellEdit(bool applyChanges)
        {
            foreach (var view in new[] { MainView, DetailView })
            {
                if (view == null || !view.IsCurrentCellInEditMode) continue;
                if (!applyChanges) view.CancelEdit();
                if (!view.EndEdit()) return false;
            }
            return true;
        }

        internal void CommitEdit() { EndCellEdit(true); }

        protected virtual void OnAfterEnterEditMode()
        {
            AfterEnterEditMode?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>Runs when a cell has left edit mode.</summary>
        protected virtual void OnAfterExitEditMode()
        {
        }

        internal void RaiseAfterEnterEditMode() { OnAfterEnterEditMode(); }
        /// <summary>
        /// This reaches only an empty virtual, and the stub declares no AfterExitEditMode event,
        /// whereas the real grid raises AfterExitEditMode to its handlers when a cell leaves edit
        /// mode.
        /// </summary>
        internal void RaiseAfterExitEditMode() { OnAfterExitEditMode(); }

        internal bool RaiseBeforeExitEditMode(bool cancelling)
        {
            var e = new BeforeExitEditModeEventArgs(cancelling);
            BeforeExitEditMode?.Invoke(this, e);
            return !e.Cancel;
        }

        internal void RaiseCellChange(UltraGridCell cell) { CellChange?.Invoke(this, new CellEventArgs(cell)); }
        internal void RaiseAfterCellListCloseUp(UltraGridCell cell) { AfterCellListCloseUp?.Invoke(this, new CellEventArgs(cell)); }
        internal void RaiseClickCell(UltraGridCell cell) { ClickCell?.Invoke(this, new ClickCellEventArgs(cell)); }
        internal void RaiseClickCellButton(UltraGridCell cell) { ClickCellButton?.Invoke(this, new CellEventArgs(cell)); }
        internal void RaiseDoubleClickRow(UltraGridRow row) { DoubleClickRow?.Invoke(this, new DoubleClickRowEventArgs(row)); }

        /// <summary>Raises Error for a bad value; unless a handler cancels it, the error text is shown.</summary>
        internal bool RaiseDataError(UltraGridCell cell, Exception ex)
        {
            var text = ex.Message;
            var e = new ErrorEventArgs(ErrorType.Data, new DataErrorInfo(cell, text), null);
            Error?.Invoke(this, e);
            if (!e.Cancel) MessageBox.Show(FindForm(), text, "Data Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            return e.Cancel;
        }

        #endregion

        #region Formatting

        /// <summary>The text a cell shows: its value list text, masked text, hidden password or formatted value.</summary>
        internal string FormatCellText(UltraGridCell cell)
        {
            return FormatValue(cell, cell.Value);
        }

        internal static string FormatValue(UltraGridCell cell, object value)
        {
            var column = cell.Column;
            if (Values.IsEmpty(value)) return "";
            if (column.ValueList != null) return column.ValueList.GetText(value);
            if (column.IsPassword) return new string(((EditorWithText)column.Editor).TextBox.PasswordChar, Convert.ToString(value).Length);
            var mask = cell.Mask;
            if (value is string s)
            {
                if (!string.IsNullOrEmpty(mask) && !Masks.IsNumeric(mask))
                    return Masks.Apply(mask, s, column.MaskDisplayMode != Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw, false, column.PromptChar);
                return s;
            }
            var format = cell.Format;
            var provider = cell.FormatProvider ?? CultureInfo.CurrentCulture;
            if (string.IsNullOrEmpty(format) && value is DateTime date)
            {
                var style = cell.StyleResolved;
                format = style == ColumnStyle.Time || style == ColumnStyle.TimeWithSpin ? "t" : date.TimeOfDay == TimeSpan.Zero ? "d" : "g";
            }
            if (value is IFormattable f && !string.IsNullOrEmpty(format)) return f.ToString(format, provider);
            return Convert.ToString(value, provider);
        }

        #endregion

        #region Actions

        /// <summary>Performs one of the grid's keyboard actions on the active cell, row or selection.</summary>
        public bool PerformAction(UltraGridAction action) { return PerformAction(action, false, false); }

        public bool PerformAction(UltraGridAction action, bool shift, bool control)
        {
            switch (action)
            {
                case UltraGridAction.EnterEditMode:
                    {
                        var cell = _activeCell;
                        if (cell == null || !cell.CanEnterEditMode) return false;
                        var view = ViewFor(cell.Row);
                        if (view == null) return false;
                        view.ShowCurrent(cell.Row, cell);
                        return view.BeginEdit(true);
                    }
                case UltraGridAction.ExitEditMode:
                    return EndCellEdit(true);
                case UltraGridAction.Copy:
                case UltraGridAction.CopyCellsToClipboard:
                    {
                        var text = CopyText();
                        if (text.Length == 0) return false;
                        Clipboard.SetDataObject(text, true);
                        return true;
                    }
                case UltraGridAction.DeleteRows:
                    {
                        var rows = _selected.Rows.Count > 0 ? _selected.Rows.ToList() : _activeRow == null ? new List<UltraGridRow>() : new List<UltraGridRow> { _activeRow };
                        if (rows.Count == 0 || rows.Any(r => !r.Band.AllowsDelete)) return false;
                        CommitEdit();
                        // Rows are deleted at once: this stub raises no BeforeRowsDeleted and
                        // shows no prompt, while the real grid by default asks the user to confirm
                        // the deletion first.
                        foreach (var row in rows) row.Delete();
                        return true;
                    }
                // Any action other than those above returns false and does nothing here, while the
                // real grid carries out its whole set of actions, such as moving to the next or
                // previous row or cell.
                default:
                    return false;
            }
        }

        /// <summary>The selected rows (or the active cell) as tab-separated text of the shown columns.</summary>
        private string CopyText()
        {
            if (_selected.Rows.Count > 0)
            {
                var lines = new List<string>();
                foreach (var row in _selected.Rows)
                {
                    var cols = row.Band.Columns.Order.Where(c => !c.Hidden);
                    lines.Add(string.Join("\t", cols.Select(c => FormatValue(row.Cells[c], row.Cells[c].Value))));
                }
                return string.Join(Environment.NewLine, lines);
            }
            if (_activeCell != null) return _activeCell.Text;
            return "";
        }

        /// <summary>The row, cell and column under a point of the grid.</summary>
        internal (UltraGridRow Row, UltraGridCell Cell, UltraGridColumn Column) HitTest(Point point)
        {
            foreach (var view in new[] { MainView, DetailView })
            {
                if (view == null || !view.Visible || !view.Bounds.Contains(point)) continue;
                return view.ModelHitTest(new Point(point.X - view.Left, point.Y - view.Top));
            }
            return (null, null, null);
        }

        /// <summary>Opens the column chooser: a list of the band-0 columns to show or hide.</summary>
        internal void ShowColumnChooser()
        {
            using (var dialog = new ColumnChooserDialog())
            {
                dialog.ColumnChooserControl.SourceGrid = this;
                var e = new BeforeColumnChooserDisplayedEventArgs(dialog);
                BeforeColumnChooserDisplayed?.Invoke(this, e);
                if (e.Cancel) return;
                dialog.ColumnChooserControl.SourceGrid = this;
                dialog.ShowDialog(FindForm());
            }
        }

        /// <summary>The user moved, sized or hid columns: AfterColPosChanged tells the form.</summary>
        internal void OnUserColumnsChanged(PosChanged change, params UltraGridColumn[] columns)
        {
            AfterColPosChanged?.Invoke(this, new AfterColPosChangedEventArgs(change, columns.Select(c => c.Header).ToArray()));
        }

        /// <summary>The user clicked a header: the band is sorted by that column, ascending first, then descending.</summary>
        internal void OnHeaderClicked(UltraGridColumn column, bool multi)
        {
            var band = column.Band;
            var action = band.HeaderClick;
            if (action != HeaderClickAction.SortSingle && action != HeaderClickAction.SortMulti) return;
            var e = new BeforeSortChangeEventArgs(band);
            BeforeSortChange?.Invoke(this, e);
            if (e.Cancel) return;
            var current = column.SortIndicator;
            bool descending = current == SortIndicator.Ascending;
            if (!(multi && action == HeaderClickAction.SortMulti))
            {
                foreach (var other in band.SortedColumns.ToList())
                    if (other != column && !band.SortedColumns.IsGroupBy(other)) band.SortedColumns.Remove(other);
            }
            band.SortedColumns.Add(column, descending, band.SortedColumns.IsGroupBy(column));
            AfterSortChange?.Invoke(this, new BandEventArgs(band));
        }

        /// <summary>Shows a print preview of the rows as the grid shows them.</summary>
        public void PrintPreview(RowPropertyCategories rowProperties)
        {
            // The rowProperties argument is not read in this stub. The real grid uses it to choose
            // which row properties carry over to the rows it prints.
            CommitEdit();
            using (var document = new GridPrintDocument(this))
            {
                var e = new CancelablePrintPreviewEventArgs(document);
                InitializePrintPreview?.Invoke(this, e);
                if (e.Cancel) return;
                using (var dialog = new PrintPreviewDialog { Document = document })
                    dialog.ShowDialog(FindForm());
            }
        }

        #endregion

        #region Keyboard and mouse from the views

        /// <summary>
        /// A key reached a view: OnKeyDown runs first (a derived grid may swallow the key), and the
        /// view's own handling runs when the base OnKeyDown is reached.
        /// </summary>
        internal bool RouteKeyDown(KeyEventArgs e, Action defaultAction)
        {
            bool ran = false;
            _pendingDefault = () => { ran = true; defaultAction(); };
            try { OnKeyDown(e); }
            finally { _pendingDefault = null; }
            return ran || e.Handled;
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            var pending = _pendingDefault;
            _pendingDefault = null;
            base.OnKeyDown(e);
            if (!e.Handled && pending != null) pending();
        }

        internal void RouteMouseWheel(MouseEventArgs e, Action defaultAction)
        {
            _pendingDefault = defaultAction;
            try { OnMouseWheel(e); }
            finally { _pendingDefault = null; }
        }

        protected override void OnMouseWheel(MouseEventArgs e)
        {
            var pending = _pendingDefault;
            _pendingDefault = null;
            base.OnMouseWheel(e);
            pending?.Invoke();
        }

        internal void ForwardKeyPress(KeyPressEventArgs e) { OnKeyPress(e); }
        internal void ForwardKeyUp(KeyEventArgs e) { OnKeyUp(e); }
        internal void ForwardMouseDown(MouseEventArgs e) { OnMouseDown(e); }
        internal void ForwardMouseUp(MouseEventArgs e) { OnMouseUp(e); }
        internal void ForwardMouseMove(MouseEventArgs e) { OnMouseMove(e); }
        internal void ForwardClick(EventArgs e) { OnClick(e); }
        internal void ForwardDoubleClick(EventArgs e) { OnDoubleClick(e); }
        internal void ForwardMouseClick(MouseEventArgs e) { OnMouseClick(e); }

        protected override void OnContextMenuChanged(EventArgs e)
        {
            base.OnContextMenuChanged(e);
            MainView.ContextMenu = ContextMenu;
            if (DetailView != null) DetailView.ContextMenu = ContextMenu;
        }

        protected override void OnGotFocus(EventArgs e)
        {
            base.OnGotFocus(e);
            if (!MainView.Focused) MainView.Focus();
        }

        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            if (DetailView != null) DetailView.Height = Math.Max(60, Height * 2 / 5);
        }

        #endregion

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (_cm != null) _cm.PositionChanged -= Cm_PositionChanged;
                _rows.Detach();
            }
            base.Dispose(disposing);
        }
    }

    /// <summary>The grid control.</summary>
    public class UltraGrid : UltraGridBase
    {
    }

    /// <summary>Prints the band-0 rows with the shown columns, header first, as many pages as needed.</summary>
    internal class GridPrintDocument : PrintDocument
    {
        private readonly UltraGridBase _grid;
        private int _next;

        public GridPrintDocument(UltraGridBase grid)
        {
            _grid = grid;
            DocumentName = grid.Text;
        }

        protected override void OnBeginPrint(PrintEventArgs e)
        {
            base.OnBeginPrint(e);
            _next = 0;
        }

        protected override void OnPrintPage(PrintPageEventArgs e)
        {
            base.OnPrintPage(e);
            var band = _grid.DisplayLayout.Bands[0];
            var columns = band.Columns.Order.Where(c => !c.Hidden).ToList();
            var rows = _grid.MainView.DisplayRows;
            var font = _grid.Font;
            var bounds = e.MarginBounds;
            float total = Math.Max(1, columns.Sum(c => c.Width));
            float scale = Math.Min(1f, bounds.Width / total);
            float lineHeight = font.GetHeight(e.Graphics) + 4;
            float y = bounds.Top;
            using (var bold = new Font(font, FontStyle.Bold))
            {
                float x = bounds.Left;
                foreach (var c in columns)
                {
                    var rect = new RectangleF(x, y, c.Width * scale, lineHeight);
                    e.Graphics.DrawString(c.Header.Caption, bold, Brushes.Black, rect);
                    x += c.Width * scale;
                }
            }
            y += lineHeight;
            e.Graphics.DrawLine(Pens.Black, bounds.Left, y, bounds.Right, y);
            while (_next < rows.Count && y + lineHeight <= bounds.Bottom)
            {
                var row = rows[_next++];
                float x = bounds.Left;
                foreach (var c in columns)
                {
                    var cell = row.Cells[c];
                    var rect = new RectangleF(x, y, c.Width * scale, lineHeight);
                    var format = new StringFormat { Trimming = StringTrimming.EllipsisCharacter, FormatFlags = StringFormatFlags.NoWrap };
                    if (c.CellAppearance.TextHAlign == HAlign.Right) format.Alignment = StringAlignment.Far;
                    e.Graphics.DrawString(UltraGridBase.FormatValue(cell, cell.Value), font, Brushes.Black, rect, format);
                    x += c.Width * scale;
                }
                y += lineHeight;
            }
            e.HasMorePages = _next < rows.Count;
        }
    }

    public delegate void InitializeLayoutEventHandler(object sender, InitializeLayoutEventArgs e);
    public delegate void InitializeRowEventHandler(object sender, InitializeRowEventArgs e);
    public delegate void AfterSelectChangeEventHandler(object sender, AfterSelectChangeEventArgs e);
    public delegate void CellEventHandler(object sender, CellEventArgs e);
    public delegate void ClickCellEventHandler(object sender, ClickCellEventArgs e);
    public delegate void DoubleClickRowEventHandler(object sender, DoubleClickRowEventArgs e);
    public delegate void ErrorEventHandler(object sender, ErrorEventArgs e);
    public delegate void AfterColPosChangedEventHandler(object sender, AfterColPosChangedEventArgs e);
    public delegate void BeforeSortChangeEventHandler(object sender, BeforeSortChangeEventArgs e);
    public delegate void BandEventHandler(object sender, BandEventArgs e);
    public delegate void BeforeExitEditModeEventHandler(object sender, BeforeExitEditModeEventArgs e);
    public delegate void RowEventHandler(object sender, RowEventArgs e);
    public delegate void BeforeColumnChooserDisplayedEventHandler(object sender, BeforeColumnChooserDisplayedEventArgs e);
    public delegate void InitializePrintPreviewEventHandler(object sender, CancelablePrintPreviewEventArgs e);
}
