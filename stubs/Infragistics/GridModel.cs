// Stand-in for the Infragistics WinForms grid (Infragistics.Win.UltraWinGrid): the layout, bands,
// columns, rows and cells that the grid shows. Written from the calls that 003, 006 and 008
// make; it is not the vendor's code. The control itself is in Grid.cs, the view in GridView.cs.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win;

namespace Infragistics.Win.UltraWinGrid
{
    /// <summary>
    /// Models a bound grid: rows follow their band's list through ListChanged and are re-sorted by
    /// the band's sorted columns, cell values pass through Values.Convert on the way into a row,
    /// and most setters report changes back to the grid through its On… callbacks so it can redraw
    /// or rebuild.
    /// </summary>
    public enum Activation { AllowEdit, ActivateOnly, NoEdit, Disabled }
    public enum SelectType { Default, None, Single, Extended }
    public enum TabNavigation { NextCell, NextControlOnLastCell }
    public enum CellDisplayStyle { Default, FormattedText, FullEditorDisplay }
    public enum ColumnStyle { Default, Edit, EditButton, CheckBox, DropDownList, DropDownCalendar, Date, Time, TimeWithSpin }
    /// <summary>
    /// This stub offers no Horizontal band style, which Infragistics' ViewStyleBand also has.
    /// </summary>
    public enum ViewStyleBand { Vertical, OutlookGroupBy }
    /// <summary>
    /// Only SingleBand is offered here, while Infragistics' ViewStyle also has MultiBand.
    /// </summary>
    public enum ViewStyle { SingleBand }
    public enum UltraGridAction { Copy, CopyCellsToClipboard, DeleteRows, EnterEditMode, ExitEditMode }
    public enum Nullable { Automatic, EmptyString, Disallow }
    [Flags] public enum AllowMultiCellOperation { Default = 0, Copy = 2, All = 254 }
    public enum RowSelectorHeaderStyle { Default, ColumnChooserButton }
    public enum GroupByBoxStyle { Default, Compact }
    public enum HeaderClickAction { Default, SortSingle, SortMulti }
    public enum SortIndicator { None, Ascending, Descending }
    public enum AutoFitStyle { None, ResizeAllColumns }
    public enum ColScrollAction { LineLeft, LineRight }
    public enum ErrorType { Data, MultiCellOperation }
    public enum MultiCellOperation { Copy, Delete, Paste, FillDown }
    public enum RefreshRow { RefreshDisplay, FireInitializeRow, ReloadData }
    [Flags] public enum RowPropertyCategories { All = 255 }
    public enum ExcludeFromColumnChooser { Default, True }
    public enum ColumnChooserStyle { Default, AllColumnsWithCheckBoxes }
    public enum PosChanged { Moved, Sized, HiddenStateChanged }

    /// <summary>Turns values into a column's data type and back to text.</summary>
    internal static class Values
    {
        public static bool IsEmpty(object value) { return value == null || value is DBNull; }

        public static object Convert(object value, Type type, Nullable nullable, IFormatProvider provider)
        {
            if (type == null || type == typeof(object)) return value ?? DBNull.Value;
            var target = System.Nullable.GetUnderlyingType(type) ?? type;
            if (value is string text && target != typeof(string) && text.Trim().Length == 0) value = null;
            if (IsEmpty(value))
            {
                if (target == typeof(string) && nullable == Nullable.EmptyString) return "";
                if (nullable == Nullable.Disallow && target.IsValueType) return Activator.CreateInstance(target);
                return DBNull.Value;
            }
            if (target.IsInstanceOfType(value)) return value;
            if (target == typeof(string)) return System.Convert.ToString(value, provider ?? CultureInfo.CurrentCulture);
            if (target == typeof(bool) && value is string b)
            {
                if (bool.TryParse(b, out var parsed)) return parsed;
                return b.Trim() != "0";
            }
            if (target.IsEnum) return value is string s ? Enum.Parse(target, s, true) : Enum.ToObject(target, value);
            if (value is string number && (target == typeof(decimal) || target == typeof(double) || target == typeof(float) || target == typeof(int) || target == typeof(short) || target == typeof(long)))
            {
                var culture = (provider as CultureInfo) ?? CultureInfo.CurrentCulture;
                var nf = culture.NumberFormat;
                number = number.Replace(nf.CurrencySymbol, "").Replace(nf.NumberGroupSeparator, "").Trim();
                value = decimal.Parse(number, NumberStyles.Any, culture);
            }
            return System.Convert.ChangeType(value, target, provider ?? CultureInfo.CurrentCulture);
        }

        public static int Compare(object a, object b)
        {
            if (IsEmpty(a)) return IsEmpty(b) ? 0 : -1;
            if (IsEmpty(b)) return 1;
            if (a.GetType() == b.GetType() && a is IComparable ca) return ca.CompareTo(b);
            if (a is IConvertible && b is IConvertible && !(a is string) && !(b is string))
            {
                try { return System.Convert.ToDecimal(a).CompareTo(System.Convert.ToDecimal(b)); } catch { }
            }
            return string.Compare(a.ToString(), b.ToString(), StringComparison.CurrentCultureIgnoreCase);
        }
    }

    /// <summary>The grid's layout: its bands, defaults, value lists and navigation settings.</summary>
    public class UltraGridLayout
    {
        private TabNavigation _tabNavigation = TabNavigation.NextCell;

        internal UltraGridLayout(UltraGridBase grid)
        {
            Grid = grid;
            Bands = new BandsCollection(this);
            Override = new UltraGridOverride(this);
            ValueLists = new ValueListsCollection();
            GroupByBox = new GroupByBox();
            Appearance = new Infragistics.Win.Appearance();
        }

        internal UltraGridBase Grid { get; private set; }
        public BandsCollection Bands { get; private set; }
        public UltraGridOverride Override { get; private set; }
        public ValueListsCollection ValueLists { get; private set; }
        public GroupByBox GroupByBox { get; private set; }
        public Infragistics.Win.Appearance Appearance { get; set; }
        public TabNavigation TabNavigation { get { return _tabNavigation; } set { _tabNavigation = value; Grid.OnLayoutChanged(); } }
        public bool UseFixedHeaders { get; set; }
        public ViewStyle ViewStyle { get; set; }
        public ViewStyleBand ViewStyleBand { get; set; }
        public bool ForceSerialization { get; set; }

        private AutoFitStyle _autoFitStyle;
        /// <summary>ResizeAllColumns makes the columns share the grid's width.</summary>
        public AutoFitStyle AutoFitStyle { get { return _autoFitStyle; } set { _autoFitStyle = value; Grid.OnLayoutChanged(); } }
        public bool AutoFitColumns
        {
            get { return AutoFitStyle == AutoFitStyle.ResizeAllColumns; }
            set { AutoFitStyle = value ? AutoFitStyle.ResizeAllColumns : AutoFitStyle.None; }
        }

        /// <summary>The element covering the grid; ElementFromPoint finds the row and cell at a point.</summary>
        public UIElement UIElement { get { return new GridUIElement(Grid); } }
    }

    public class GroupByBox
    {
        public GroupByBoxStyle Style { get; set; }
        public bool Hidden { get; set; }
    }

    /// <summary>The grid's element: ElementFromPoint answers with the row, cell and column at a point of the grid.</summary>
    internal class GridUIElement : UIElement
    {
        private readonly UltraGridBase _grid;
        public GridUIElement(UltraGridBase grid) : base(grid.ClientRectangle) { _grid = grid; }

        public override UIElement ElementFromPoint(Point point)
        {
            if (!_grid.ClientRectangle.Contains(point)) return null;
            var element = new UIElement(new Rectangle(point, new Size(1, 1)));
            var hit = _grid.HitTest(point);
            if (hit.Row != null) element.SetContext(typeof(UltraGridRow), hit.Row);
            if (hit.Cell != null) element.SetContext(typeof(UltraGridCell), hit.Cell);
            if (hit.Column != null) element.SetContext(typeof(UltraGridColumn), hit.Column);
            return element;
        }
    }

    /// <summary>Defaults for a band (or, on the layout, for every band).</summary>
    public class UltraGridOverride
    {
        private readonly UltraGridLayout _layout;
        private SelectType _selectTypeRow, _selectTypeCell, _selectTypeCol;
        private int _maxSelectedRows;
        private DefaultableBoolean _allowDelete, _rowSelectors;
        private RowSelectorHeaderStyle _rowSelectorHeaderStyle;
        private HeaderClickAction _headerClickAction;

        internal UltraGridOverride(UltraGridLayout layout)
        {
            _layout = layout;
            RowAlternateAppearance = Watch(new Infragistics.Win.Appearance());
            RowAppearance = Watch(new Infragistics.Win.Appearance());
        }

        private Infragistics.Win.Appearance Watch(Infragistics.Win.Appearance a) { a.Changed += (s, e) => Changed(); return a; }
        private void Changed() { _layout?.Grid.OnLayoutChanged(); }

        public SelectType SelectTypeRow { get { return _selectTypeRow; } set { _selectTypeRow = value; Changed(); } }
        public SelectType SelectTypeCell { get { return _selectTypeCell; } set { _selectTypeCell = value; Changed(); } }
        public SelectType SelectTypeCol { get { return _selectTypeCol; } set { _selectTypeCol = value; Changed(); } }
        /// <summary>Most rows the user may select; 0 or less means no limit.</summary>
        public int MaxSelectedRows { get { return _maxSelectedRows; } set { _maxSelectedRows = value; Changed(); } }
        public DefaultableBoolean AllowDelete { get { return _allowDelete; } set { _allowDelete = value; } }
        public DefaultableBoolean RowSelectors { get { return _rowSelectors; } set { _rowSelectors = value; Changed(); } }
        public RowSelectorHeaderStyle RowSelectorHeaderStyle { get { return _rowSelectorHeaderStyle; } set { _rowSelectorHeaderStyle = value; Changed(); } }
        public HeaderClickAction HeaderClickAction { get { return _headerClickAction; } set { _headerClickAction = value; } }
        public AllowMultiCellOperation AllowMultiCellOperations { get; set; }
        public Infragistics.Win.Appearance RowAlternateAppearance { get; private set; }
        public Infragistics.Win.Appearance RowAppearance { get; private set; }
    }

    public class BandsCollection : IEnumerable<UltraGridBand>
    {
        private readonly List<UltraGridBand> _bands = new List<UltraGridBand>();
        internal BandsCollection(UltraGridLayout layout) { }
        internal List<UltraGridBand> List { get { return _bands; } }

        public int Count { get { return _bands.Count; } }
        public UltraGridBand this[int index] { get { return _bands[index]; } }
        public IEnumerator<UltraGridBand> GetEnumerator() { return _bands.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return _bands.GetEnumerator(); }
    }

    /// <summary>
    /// One level of the data: band 0 holds the rows of the bound list, each child band the rows
    /// of a relation of its parent band.
    /// </summary>
    public class UltraGridBand
    {
        internal UltraGridBand(UltraGridLayout layout, string key, UltraGridBand parent, PropertyDescriptor relation)
        {
            Layout = layout;
            Key = key;
            ParentBand = parent;
            Relation = relation;
            Columns = new ColumnsCollection(this);
            SortedColumns = new SortedColumnsCollection(this);
            Override = new UltraGridOverride(layout);
        }

        internal UltraGridLayout Layout { get; private set; }
        public string Key { get; internal set; }
        public int Index { get { return Layout.Bands.List.IndexOf(this); } }
        internal UltraGridBand ParentBand { get; private set; }
        internal PropertyDescriptor Relation { get; set; }
        internal List<UltraGridBand> ChildBandList { get; } = new List<UltraGridBand>();
        public ColumnsCollection Columns { get; private set; }
        public SortedColumnsCollection SortedColumns { get; private set; }
        public UltraGridOverride Override { get; private set; }
        public bool Hidden { get; set; }

        internal UltraGridBase Grid { get { return Layout.Grid; } }

        /// <summary>This band's setting, else the layout's, else def.</summary>
        internal T Resolve<T>(Func<UltraGridOverride, T> get, T unset, T def)
        {
            var own = get(Override);
            if (!EqualityComparer<T>.Default.Equals(own, unset)) return own;
            var shared = get(Layout.Override);
            return EqualityComparer<T>.Default.Equals(shared, unset) ? def : shared;
        }

        internal bool AllowsDelete { get { return Resolve(o => o.AllowDelete, DefaultableBoolean.Default, DefaultableBoolean.True) != DefaultableBoolean.False; } }
        internal SelectType RowSelect { get { return Resolve(o => o.SelectTypeRow, SelectType.Default, SelectType.Extended); } }
        internal int MaxRows { get { return Resolve(o => o.MaxSelectedRows, 0, 0); } }
        internal HeaderClickAction HeaderClick { get { return Resolve(o => o.HeaderClickAction, HeaderClickAction.Default, HeaderClickAction.SortSingle); } }

        /// <summary>Visible columns in the order they are shown.</summary>
        internal IEnumerable<UltraGridColumn> OrderedColumns
        {
            get { return Columns.Order; }
        }
    }

    /// <summary>A column's header: its caption, its place among the shown columns and whether it is pinned.</summary>
    public class ColumnHeader
    {
        private string _caption;
        private bool _fixed;
        internal ColumnHeader(UltraGridColumn column)
        {
            Column = column;
            Appearance = new Infragistics.Win.Appearance();
        }

        public UltraGridColumn Column { get; private set; }
        public UltraGridBand Band { get { return Column.Band; } }
        public string Caption
        {
            get { return _caption ?? Column.Key; }
            set { _caption = value; Column.Changed(); }
        }
        /// <summary>The column's place in the band's shown order; setting it moves the column there.</summary>
        public int VisiblePosition
        {
            get { return Column.Band.Columns.Order.IndexOf(Column); }
            set { Column.Band.Columns.MoveTo(Column, value); }
        }
        public bool Fixed { get { return _fixed; } set { _fixed = value; Column.Changed(); } }
        public Infragistics.Win.Appearance Appearance { get; set; }
        public string ToolTipText { get; set; }
    }

    /// <summary>
    /// A column of a band: bound to a property of the rows' list items, or unbound with values
    /// held by the rows. Style, format, mask, activation and value list decide how its cells show
    /// and edit.
    /// </summary>
    public class UltraGridColumn
    {
        private bool _hidden;
        private int _width = 100;
        private ColumnStyle _style;
        private Activation _cellActivation = Activation.AllowEdit;
        private string _format, _maskInput;
        private IFormatProvider _formatInfo;
        private ValueList _valueList;
        private Type _dataType;
        private EmbeddableEditorBase _editor;

        internal UltraGridColumn(UltraGridBand band, string key, PropertyDescriptor property)
        {
            Band = band;
            Key = key;
            Property = property;
            _dataType = property == null ? typeof(string) : property.PropertyType;
            Header = new ColumnHeader(this);
            CellAppearance = Watch(new Infragistics.Win.Appearance());
            CellButtonAppearance = Watch(new Infragistics.Win.Appearance());
            TabStop = true;
            PromptChar = '_';
            MaskDataMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw;
            MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw;
            MaskClipMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw;
        }

        private Infragistics.Win.Appearance Watch(Infragistics.Win.Appearance a) { a.Changed += (s, e) => Changed(); return a; }
        internal void Changed() { Band.Grid?.OnColumnChanged(this); }

        internal PropertyDescriptor Property { get; private set; }
        public UltraGridBand Band { get; private set; }
        public string Key { get; private set; }
        public int Index { get { return Band.Columns.IndexOf(this); } }
        internal bool IsBound { get { return Property != null; } }
        public ColumnHeader Header { get; private set; }
        public bool Hidden { get { return _hidden; } set { if (_hidden != value) { _hidden = value; Changed(); } } }
        public int Width { get { return _width; } set { _width = Math.Max(0, value); Changed(); } }
        internal void SetWidthFromView(int width) { _width = width; }
        public ColumnStyle Style { get { return _style; } set { _style = value; _editor = null; Changed(); } }
        public Activation CellActivation { get { return _cellActivation; } set { _cellActivation = value; Changed(); } }
        public bool TabStop { get; set; }
        public string Format { get { return _format; } set { _format = value; Changed(); } }
        public IFormatProvider FormatInfo { get { return _formatInfo; } set { _formatInfo = value; Changed(); } }
        public string MaskInput { get { return _maskInput; } set { _maskInput = value; _editor = null; Changed(); } }
        public Infragistics.Win.UltraWinMaskedEdit.MaskMode MaskDataMode { get; set; }
        public Infragistics.Win.UltraWinMaskedEdit.MaskMode MaskDisplayMode { get; set; }
        public Infragistics.Win.UltraWinMaskedEdit.MaskMode MaskClipMode { get; set; }
        public char PromptChar { get; set; }
        public int MaxLength { get; set; }
        public object MinValue { get; set; }
        public object MaxValue { get; set; }
        public Nullable Nullable { get; set; }
        public ValueList ValueList { get { return _valueList; } set { _valueList = value; Changed(); } }
        public Infragistics.Win.Appearance CellAppearance { get; private set; }
        public Infragistics.Win.Appearance CellButtonAppearance { get; private set; }
        public DefaultableBoolean CellMultiLine { get; set; }
        public ExcludeFromColumnChooser ExcludeFromColumnChooser { get; set; }
        public bool IsGroupByColumn { get { return Band.SortedColumns.IsGroupBy(this); } }

        /// <summary>The type of the column's values; an unbound column may be given one.</summary>
        public Type DataType
        {
            get { return _dataType; }
            set { if (Property == null && value != null) { _dataType = value; Changed(); } }
        }

        public SortIndicator SortIndicator
        {
            get { return Band.SortedColumns.IndicatorOf(this); }
            set { Band.SortedColumns.SetIndicator(this, value); }
        }

        /// <summary>Check box for Boolean columns unless a style was chosen.</summary>
        internal ColumnStyle StyleResolved
        {
            get
            {
                if (_style != ColumnStyle.Default) return _style;
                var t = System.Nullable.GetUnderlyingType(_dataType) ?? _dataType;
                if (t == typeof(bool)) return ColumnStyle.CheckBox;
                if (_valueList != null) return ColumnStyle.DropDownList;
                return ColumnStyle.Default;
            }
        }

        internal bool IsPassword
        {
            get { return _editor is EditorWithText text && text.TextBox.PasswordChar != '\0'; }
        }

        /// <summary>The editor for the column's style; it works on the active cell when that cell is in this column.</summary>
        public EmbeddableEditorBase Editor
        {
            get
            {
                if (_editor == null)
                {
                    var style = StyleResolved;
                    if (style == ColumnStyle.Date || style == ColumnStyle.DropDownCalendar || style == ColumnStyle.Time || style == ColumnStyle.TimeWithSpin)
                        _editor = new DateTimeEditor();
                    else if (!string.IsNullOrEmpty(_maskInput) && style == ColumnStyle.Default)
                        _editor = new EditorWithMask();
                    else if (style == ColumnStyle.CheckBox)
                        _editor = new EmbeddableEditorBase();
                    else
                        _editor = new EditorWithText();
                    _editor.Host = new ColumnEditorHost(this);
                }
                return _editor;
            }
        }

    }

    /// <summary>An editor host that follows the grid's active cell when it is in the given column.</summary>
    internal class ColumnEditorHost : IEditorHost
    {
        private readonly UltraGridColumn _column;
        public ColumnEditorHost(UltraGridColumn column) { _column = column; }
        private UltraGridCell Cell
        {
            get { var cell = _column.Band.Grid?.ActiveCell; return cell != null && cell.Column == _column ? cell : null; }
        }
        public bool IsInEditMode { get { return Cell != null && Cell.IsInEditMode; } }
        public TextBoxBase EditTextBox { get { return Cell?.EditTextBox; } }
        public object EditValue { get { return Cell?.EditValue; } set { if (Cell != null) Cell.EditValue = value; } }
        public bool EditValueIsValid { get { return Cell == null || Cell.EditValueIsValid; } }
        public string Mask { get { return _column.MaskInput; } }
        public bool ExitEditMode(bool forceExit, bool applyChanges) { return Cell == null || Cell.ExitEditMode(applyChanges); }
    }

    public class ColumnEnumerator : IEnumerator<UltraGridColumn>
    {
        private readonly IList<UltraGridColumn> _list;
        private int _index = -1;
        internal ColumnEnumerator(IList<UltraGridColumn> list) { _list = list; }
        public UltraGridColumn Current { get { return _list[_index]; } }
        object IEnumerator.Current { get { return Current; } }
        public bool MoveNext() { return ++_index < _list.Count; }
        public void Reset() { _index = -1; }
        public void Dispose() { }
    }

    /// <summary>
    /// The columns of a band, by key (ignoring case) or index. Order holds the shown order that
    /// ColumnHeader.VisiblePosition reads and sets.
    /// </summary>
    public class ColumnsCollection : IEnumerable<UltraGridColumn>
    {
        private readonly List<UltraGridColumn> _columns = new List<UltraGridColumn>();
        internal readonly List<UltraGridColumn> Order = new List<UltraGridColumn>();

        internal ColumnsCollection(UltraGridBand band) { Band = band; }
        public UltraGridBand Band { get; private set; }

        public int Count { get { return _columns.Count; } }
        public UltraGridColumn this[int index] { get { return _columns[index]; } }
        public UltraGridColumn this[string key]
        {
            get
            {
                var column = Find(key);
                if (column == null) throw new ArgumentException("No column has the key '" + key + "'.", nameof(key));
                return column;
            }
        }

        internal UltraGridColumn Find(string key)
        {
            return key == null ? null : _columns.FirstOrDefault(c => string.Equals(c.Key, key, StringComparison.OrdinalIgnoreCase));
        }

        public bool Exists(string key) { return Find(key) != null; }
        public int IndexOf(string key) { var c = Find(key); return c == null ? -1 : _columns.IndexOf(c); }
        internal int IndexOf(UltraGridColumn column) { return _columns.IndexOf(column); }
        internal bool Contains(UltraGridColumn column) { return _columns.Contains(column); }

        /// <summary>An unbound column added at index; an existing key gives back that column.</summary>
        public UltraGridColumn Insert(int index, string key)
        {
            var existing = Find(key);
            if (existing != null) return existing;
            var column = new UltraGridColumn(Band, key, null);
            index = Math.Max(0, Math.Min(index, _columns.Count));
            _columns.Insert(index, column);
            Order.Insert(Math.Min(index, Order.Count), column);
            Band.Grid?.OnColumnsChanged(Band);
            return column;
        }

        public UltraGridColumn Add(string key, string caption)
        {
            var column = Insert(_columns.Count, key);
            column.Header.Caption = caption;
            return column;
        }

        /// <summary>The bound columns follow the list's properties; unbound columns stay where they are.</summary>
        internal void SetBound(IEnumerable<PropertyDescriptor> properties)
        {
            var keep = new List<UltraGridColumn>();
            foreach (var pd in properties)
            {
                var existing = Find(pd.Name);
                if (existing != null && existing.IsBound && existing.Property.PropertyType == pd.PropertyType)
                {
                    keep.Add(existing);
                    continue;
                }
                keep.Add(new UltraGridColumn(Band, pd.Name, pd));
            }
            var unbound = _columns.Where(c => !c.IsBound).ToList();
            var oldOrder = Order.ToList();
            _columns.Clear();
            _columns.AddRange(keep);
            Order.Clear();
            foreach (var c in oldOrder) if (keep.Contains(c) || unbound.Contains(c)) Order.Add(c);
            foreach (var c in keep) if (!Order.Contains(c)) Order.Add(c);
            foreach (var c in unbound) { _columns.Insert(Math.Min(oldOrder.IndexOf(c), _columns.Count), c); }
        }

        internal void MoveTo(UltraGridColumn column, int position)
        {
            Order.Remove(column);
            Order.Insert(Math.Max(0, Math.Min(position, Order.Count)), column);
            Band.Grid?.OnColumnOrderChanged(Band);
        }

        public ColumnEnumerator GetEnumerator() { return new ColumnEnumerator(_columns.ToList()); }
        IEnumerator<UltraGridColumn> IEnumerable<UltraGridColumn>.GetEnumerator() { return GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    /// <summary>The columns a band is sorted (and grouped) by, first key first.</summary>
    public class SortedColumnsCollection : IEnumerable<UltraGridColumn>
    {
        private readonly List<UltraGridColumn> _columns = new List<UltraGridColumn>();
        private readonly Dictionary<UltraGridColumn, bool> _descending = new Dictionary<UltraGridColumn, bool>();
        private readonly HashSet<UltraGridColumn> _groupBy = new HashSet<UltraGridColumn>();

        internal SortedColumnsCollection(UltraGridBand band) { Band = band; }
        public UltraGridBand Band { get; private set; }

        public int Count { get { return _columns.Count; } }
        public UltraGridColumn this[int index] { get { return _columns[index]; } }
        public UltraGridColumn this[string key]
        {
            get
            {
                var c = _columns.FirstOrDefault(x => string.Equals(x.Key, key, StringComparison.OrdinalIgnoreCase));
                if (c == null) throw new ArgumentException("The band is not sorted by '" + key + "'.", nameof(key));
                return c;
            }
        }
        public bool Exists(string key) { return _columns.Any(x => string.Equals(x.Key, key, StringComparison.OrdinalIgnoreCase)); }
        public bool Contains(UltraGridColumn column) { return _columns.Contains(column); }

        public int Add(string key, bool descending) { return Add(Band.Columns[key], descending, false); }
        public int Add(string key, bool descending, bool groupBy) { return Add(Band.Columns[key], descending, groupBy); }
        /// <summary>Sorts by column too (after the columns already there) and re-sorts the rows.</summary>
        public int Add(UltraGridColumn column, bool descending, bool groupBy)
        {
            if (!_columns.Contains(column)) _columns.Add(column);
            _descending[column] = descending;
            if (groupBy) _groupBy.Add(column); else _groupBy.Remove(column);
            Band.Grid?.OnSortChanged(Band);
            return _columns.IndexOf(column);
        }

        /// <summary>Stops sorting by a column, given as the column or its key.</summary>
        public void Remove(object key)
        {
            var column = key as UltraGridColumn ?? _columns.FirstOrDefault(x => string.Equals(x.Key, Convert.ToString(key), StringComparison.OrdinalIgnoreCase));
            if (column != null) Remove(column);
        }
        internal void Remove(UltraGridColumn column)
        {
            if (_columns.Remove(column))
            {
                _descending.Remove(column);
                _groupBy.Remove(column);
                Band.Grid?.OnSortChanged(Band);
            }
        }
        public void Clear()
        {
            if (_columns.Count == 0) return;
            _columns.Clear();
            _descending.Clear();
            _groupBy.Clear();
            Band.Grid?.OnSortChanged(Band);
        }

        /// <summary>Sorts the rows again by these columns.</summary>
        public void RefreshSort(bool regroup) { Band.Grid?.OnSortChanged(Band); }

        internal bool IsGroupBy(UltraGridColumn column) { return _groupBy.Contains(column); }
        internal bool IsDescending(UltraGridColumn column) { return _descending.TryGetValue(column, out var d) && d; }

        internal SortIndicator IndicatorOf(UltraGridColumn column)
        {
            if (!_columns.Contains(column)) return SortIndicator.None;
            return _descending[column] ? SortIndicator.Descending : SortIndicator.Ascending;
        }

        internal void SetIndicator(UltraGridColumn column, SortIndicator indicator)
        {
            if (indicator == SortIndicator.Ascending || indicator == SortIndicator.Descending)
                Add(column, indicator == SortIndicator.Descending, IsGroupBy(column));
            else
                Remove(column);
        }

        public IEnumerator<UltraGridColumn> GetEnumerator() { return _columns.ToList().GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class RowEnumerator : IEnumerator<UltraGridRow>
    {
        private readonly IList<UltraGridRow> _list;
        private int _index = -1;
        internal RowEnumerator(IList<UltraGridRow> list) { _list = list; }
        public UltraGridRow Current { get { return _list[_index]; } }
        object IEnumerator.Current { get { return Current; } }
        public bool MoveNext() { return ++_index < _list.Count; }
        public void Reset() { _index = -1; }
        public void Dispose() { }
    }

    /// <summary>
    /// The rows of one list: band 0's bound list, or a parent row's child list. The rows follow
    /// the list as it changes and keep the band's sort order.
    /// </summary>
    public class RowsCollection : IEnumerable<UltraGridRow>
    {
        private readonly List<UltraGridRow> _rows = new List<UltraGridRow>();
        private readonly Dictionary<object, UltraGridRow> _byItem = new Dictionary<object, UltraGridRow>();
        private IList _list;

        internal RowsCollection(UltraGridBand band, UltraGridRow parentRow)
        {
            Band = band;
            ParentRow = parentRow;
        }

        public UltraGridBand Band { get; private set; }
        public UltraGridRow ParentRow { get; private set; }
        internal IList List { get { return _list; } }
        internal List<UltraGridRow> Rows { get { return _rows; } }

        public int Count { get { return _rows.Count; } }
        public UltraGridRow this[int index] { get { return _rows[index]; } }
        internal int IndexOf(UltraGridRow row) { return _rows.IndexOf(row); }

        /// <summary>Every row, as an array whose elements are UltraGridRows.</summary>
        public object[] All { get { return _rows.ToArray(); } }

        /// <summary>The row showing the list item at listIndex, or null.</summary>
        internal UltraGridRow GetRowWithListIndex(int listIndex)
        {
            return _rows.FirstOrDefault(r => r.ListIndex == listIndex);
        }

        /// <summary>RefreshDisplay redraws, FireInitializeRow raises InitializeRow for every row, ReloadData reads the list again.</summary>
        public void Refresh(RefreshRow action)
        {
            var grid = Band.Grid;
            if (action == RefreshRow.ReloadData) Reload();
            else if (action == RefreshRow.FireInitializeRow) foreach (var row in _rows.ToList()) grid?.FireInitializeRow(row);
            grid?.OnRowsChanged(this);
        }

        internal static object ItemKey(object item)
        {
            return item is DataRowView view ? (object)view.Row : item;
        }

        internal void Attach(IList list)
        {
            if (_list is IBindingList old) old.ListChanged -= List_ListChanged;
            _list = list;
            if (_list is IBindingList bl) bl.ListChanged += List_ListChanged;
        }

        internal void Detach()
        {
            if (_list is IBindingList old) old.ListChanged -= List_ListChanged;
            _list = null;
            foreach (var row in _rows) row.DetachChildren();
        }

        private void List_ListChanged(object sender, ListChangedEventArgs e)
        {
            var grid = Band.Grid;
            if (grid == null) return;
            if (e.ListChangedType == ListChangedType.ItemChanged && e.NewIndex >= 0 && e.NewIndex < _list.Count)
            {
                UltraGridRow row;
                if (_byItem.TryGetValue(ItemKey(_list[e.NewIndex]), out row))
                {
                    row.ListIndex = e.NewIndex;
                    if (Band.SortedColumns.Count > 0) Sort();
                    grid.FireInitializeRow(row);
                    grid.OnRowsChanged(this);
                    return;
                }
            }
            if (e.ListChangedType == ListChangedType.PropertyDescriptorAdded || e.ListChangedType == ListChangedType.PropertyDescriptorChanged || e.ListChangedType == ListChangedType.PropertyDescriptorDeleted)
            {
                grid.OnSchemaChanged();
                return;
            }
            Reload();
            grid.OnRowsChanged(this);
        }

        /// <summary>Reads the list again: rows of items still there are kept, new items get new rows.</summary>
        internal List<UltraGridRow> Reload(bool fireInitializeRow = true)
        {
            var grid = Band.Grid;
            var added = new List<UltraGridRow>();
            _rows.Clear();
            var seen = new HashSet<object>();
            if (_list != null)
            {
                for (int i = 0; i < _list.Count; i++)
                {
                    var item = _list[i];
                    var key = ItemKey(item);
                    if (key == null || !seen.Add(key)) continue;
                    UltraGridRow row;
                    if (!_byItem.TryGetValue(key, out row))
                    {
                        row = new UltraGridRow(this, item);
                        _byItem[key] = row;
                        added.Add(row);
                    }
                    row.ListObject = item;
                    row.ListIndex = i;
                    _rows.Add(row);
                }
            }
            foreach (var gone in _byItem.Where(p => !seen.Contains(p.Key)).ToList())
            {
                _byItem.Remove(gone.Key);
                gone.Value.Removed();
            }
            if (Band.SortedColumns.Count > 0) Sort();
            if (fireInitializeRow) foreach (var row in added) grid?.FireInitializeRow(row);
            return added;
        }

        internal void Sort()
        {
            var sorted = Band.SortedColumns.ToList();
            if (sorted.Count == 0)
            {
                _rows.Sort((a, b) => a.ListIndex.CompareTo(b.ListIndex));
                return;
            }
            var ordered = _rows.OrderBy(r => 0);
            foreach (var column in sorted)
            {
                var c = column;
                var desc = Band.SortedColumns.IsDescending(c);
                ordered = desc ? ordered.ThenByDescending(r => r.Cells[c].Value, Comparer<object>.Create(Values.Compare))
                               : ordered.ThenBy(r => r.Cells[c].Value, Comparer<object>.Create(Values.Compare));
            }
            var list = ordered.ThenBy(r => r.ListIndex).ToList();
            _rows.Clear();
            _rows.AddRange(list);
        }

        public RowEnumerator GetEnumerator() { return new RowEnumerator(_rows.ToList()); }
        IEnumerator<UltraGridRow> IEnumerable<UltraGridRow>.GetEnumerator() { return GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    /// <summary>The child rows of a row in one child band.</summary>
    public class UltraGridChildBand
    {
        private RowsCollection _rows;
        internal UltraGridChildBand(UltraGridRow parentRow, UltraGridBand band)
        {
            ParentRow = parentRow;
            Band = band;
        }

        public UltraGridRow ParentRow { get; private set; }
        public UltraGridBand Band { get; private set; }
        public RowsCollection Rows
        {
            get
            {
                if (_rows == null)
                {
                    _rows = new RowsCollection(Band, ParentRow);
                    _rows.Attach(Band.Relation.GetValue(ParentRow.ListObject) as IList);
                    _rows.Reload();
                }
                return _rows;
            }
        }

        internal void Detach() { _rows?.Detach(); }
    }

    public class ChildBandsCollection : IEnumerable<UltraGridChildBand>
    {
        private readonly List<UltraGridChildBand> _bands;
        internal ChildBandsCollection(List<UltraGridChildBand> bands) { _bands = bands; }
        public int Count { get { return _bands.Count; } }
        public UltraGridChildBand this[int index] { get { return _bands[index]; } }
        internal UltraGridChildBand this[UltraGridBand band] { get { return _bands.First(b => b.Band == band); } }
        public IEnumerator<UltraGridChildBand> GetEnumerator() { return _bands.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return _bands.GetEnumerator(); }
    }

    /// <summary>
    /// A row of the grid: one item of its band's list. Its cells read and write the item's
    /// properties; unbound cells keep their values in the row.
    /// </summary>
    public class UltraGridRow
    {
        private readonly Dictionary<UltraGridColumn, object> _unbound = new Dictionary<UltraGridColumn, object>();
        private readonly Dictionary<UltraGridColumn, UltraGridCell> _cells = new Dictionary<UltraGridColumn, UltraGridCell>();
        private ChildBandsCollection _childBands;
        private bool _hidden;

        internal UltraGridRow(RowsCollection parentCollection, object listObject)
        {
            ParentCollection = parentCollection;
            ListObject = listObject;
            Appearance = Watch(new Infragistics.Win.Appearance());
            RowSelectorAppearance = new Infragistics.Win.Appearance();
            Cells = new CellsCollection(this);
        }

        private Infragistics.Win.Appearance Watch(Infragistics.Win.Appearance a) { a.Changed += (s, e) => Grid?.OnRowChanged(this); return a; }

        internal RowsCollection ParentCollection { get; private set; }
        internal UltraGridBase Grid { get { return Band.Grid; } }
        internal bool IsRemoved { get; private set; }
        internal bool Initializing { get; set; }

        public UltraGridBand Band { get { return ParentCollection.Band; } }
        public UltraGridRow ParentRow { get { return ParentCollection.ParentRow; } }
        public object ListObject { get; internal set; }
        public int ListIndex { get; internal set; }
        /// <summary>The row's place among the rows of its collection, in the order shown.</summary>
        public int Index { get { return ParentCollection.IndexOf(this); } }
        public CellsCollection Cells { get; private set; }
        public Infragistics.Win.Appearance Appearance { get; set; }
        public Infragistics.Win.Appearance RowSelectorAppearance { get; set; }
        /// <summary>Rows here are always rows of the list; the grid has no template add-row.</summary>
        public bool IsAddRow { get { return false; } }
        public bool Hidden { get { return _hidden; } set { _hidden = value; Grid?.OnRowsChanged(ParentCollection); } }

        public bool Selected
        {
            get { return Grid != null && Grid.Selected.Rows.Contains(this); }
            set { if (Grid == null) return; if (value) Grid.Selected.Rows.Add(this); else Grid.Selected.Rows.Remove(this); }
        }

        /// <summary>True while this row is the grid's active row.</summary>
        public bool Activated { get { return Grid != null && Grid.ActiveRow == this; } }

        /// <summary>Makes this row the active row.</summary>
        public bool Activate()
        {
            if (Grid == null) return false;
            Grid.ActiveRow = this;
            return Grid.ActiveRow == this;
        }

        /// <summary>True when the item has changes not yet ended (an edit begun on a DataRowView).</summary>
        public bool DataChanged
        {
            get { return ListObject is DataRowView view && (view.IsEdit || view.IsNew); }
        }

        public ChildBandsCollection ChildBands
        {
            get
            {
                if (_childBands == null)
                {
                    var list = Band.ChildBandList.Select(b => new UltraGridChildBand(this, b)).ToList();
                    if (list.Count == 0) return null;
                    _childBands = new ChildBandsCollection(list);
                }
                return _childBands;
            }
        }

        /// <summary>Ends the item's pending edit, so the change reaches the list.</summary>
        public bool Update()
        {
            if (Grid != null && Grid.ActiveRow == this) Grid.CommitEdit();
            if (ListObject is IEditableObject editable && DataChanged) editable.EndEdit();
            return true;
        }

        /// <summary>Drops the item's pending edit.</summary>
        public void CancelUpdate()
        {
            if (ListObject is IEditableObject editable) editable.CancelEdit();
            Grid?.OnRowChanged(this);
        }

        public void Refresh(RefreshRow action)
        {
            if (Grid == null) return;
            if (action == RefreshRow.FireInitializeRow || action == RefreshRow.ReloadData) Grid.FireInitializeRow(this);
            Grid.OnRowChanged(this);
        }

        /// <summary>Removes the item from its list.</summary>
        internal bool Delete()
        {
            var list = ParentCollection.List;
            if (list == null) return false;
            if (ListObject is DataRowView view) view.Delete();
            else list.Remove(ListObject);
            return true;
        }

        internal UltraGridCell GetCell(UltraGridColumn column)
        {
            UltraGridCell cell;
            if (!_cells.TryGetValue(column, out cell))
            {
                cell = new UltraGridCell(this, column);
                _cells[column] = cell;
            }
            return cell;
        }

        internal object GetValue(UltraGridColumn column)
        {
            if (column.IsBound)
            {
                if (IsRemoved || ListObject == null) return DBNull.Value;
                try { return column.Property.GetValue(ListObject) ?? DBNull.Value; }
                catch (Exception ex) when (ex is DeletedRowInaccessibleException || ex is RowNotInTableException || ex is IndexOutOfRangeException) { return DBNull.Value; }
            }
            object value;
            return _unbound.TryGetValue(column, out value) ? value : DBNull.Value;
        }

        internal void SetValue(UltraGridColumn column, object value)
        {
            value = Values.Convert(value, column.DataType, column.Nullable, column.FormatInfo);
            if (column.IsBound)
            {
                var current = GetValue(column);
                if (Equals(current, value)) return;
                column.Property.SetValue(ListObject, value);
            }
            else
            {
                _unbound[column] = value;
                Grid?.OnRowChanged(this);
            }
        }

        internal void Removed()
        {
            IsRemoved = true;
            DetachChildren();
            Grid?.OnRowRemoved(this);
        }

        internal void DetachChildren()
        {
            if (_childBands != null) foreach (var b in _childBands) b.Detach();
            _childBands = null;
        }

    }

    /// <summary>The cells of a row, by column key (ignoring case), index or column.</summary>
    public class CellsCollection : IEnumerable<UltraGridCell>
    {
        private readonly UltraGridRow _row;
        internal CellsCollection(UltraGridRow row) { _row = row; }

        private ColumnsCollection Columns { get { return _row.Band.Columns; } }

        public int Count { get { return Columns.Count; } }
        public UltraGridCell this[int index] { get { return _row.GetCell(Columns[index]); } }
        public UltraGridCell this[string key] { get { return _row.GetCell(Columns[key]); } }
        internal UltraGridCell this[UltraGridColumn column] { get { return _row.GetCell(column); } }

        public bool Exists(string key) { return Columns.Exists(key); }
        /// <summary>True for a key of a column of the row's band, or a cell of this row.</summary>
        public bool Contains(object keyOrCell)
        {
            if (keyOrCell is string key) return Columns.Exists(key);
            if (keyOrCell is UltraGridCell cell) return cell.Row == _row;
            if (keyOrCell is UltraGridColumn column) return Columns.Contains(column);
            return false;
        }
        public int IndexOf(string key) { return Columns.IndexOf(key); }

        public IEnumerator<UltraGridCell> GetEnumerator() { return Columns.Select(c => _row.GetCell(c)).ToList().GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    /// <summary>
    /// A cell: the value of one column in one row, with overrides of the column's style,
    /// activation and appearance for this cell alone.
    /// </summary>
    public class UltraGridCell
    {
        private Activation? _activation;
        private ColumnStyle _style;
        private Control _editorControl;
        private EmbeddableEditorBase _editor;
        private CellDisplayStyle _displayStyle;
        private DefaultableBoolean _tabStop;

        internal UltraGridCell(UltraGridRow row, UltraGridColumn column)
        {
            Row = row;
            Column = column;
            Appearance = new Infragistics.Win.Appearance();
            Appearance.Changed += (s, e) => Grid?.OnRowChanged(Row);
            ButtonAppearance = new Infragistics.Win.Appearance();
        }

        private UltraGridBase Grid { get { return Row.Grid; } }

        public UltraGridRow Row { get; private set; }
        public UltraGridColumn Column { get; private set; }
        public UltraGridBand Band { get { return Column.Band; } }
        public Infragistics.Win.Appearance Appearance { get; set; }
        internal Infragistics.Win.Appearance ButtonAppearance { get; set; }

        /// <summary>The cell's value; while the cell is edited, setting it also replaces the text being edited.</summary>
        public object Value
        {
            get { return Row.GetValue(Column); }
            set
            {
                Row.SetValue(Column, value);
                if (IsInEditMode) Grid.SetEditText(this);
            }
        }

        /// <summary>The text the cell shows; while editing, the text being typed.</summary>
        public string Text
        {
            get
            {
                if (IsInEditMode && Grid.EditTextBox != null) return Grid.EditTextBox.Text;
                return Grid == null ? Convert.ToString(Value) : Grid.FormatCellText(this);
            }
        }

        public Activation Activation
        {
            get { return _activation ?? Column.CellActivation; }
            set { _activation = value; Grid?.OnRowChanged(Row); }
        }

        /// <summary>The column's style unless this cell was given one.</summary>
        public ColumnStyle Style { get { return _style; } set { _style = value; Grid?.OnRowChanged(Row); } }
        internal ColumnStyle StyleResolved { get { return _style != ColumnStyle.Default ? _style : Column.StyleResolved; } }

        public DefaultableBoolean TabStop { get { return _tabStop; } set { _tabStop = value; } }
        public bool IsTabStop
        {
            get
            {
                if (_tabStop != DefaultableBoolean.Default) return _tabStop == DefaultableBoolean.True;
                return Column.TabStop && Activation != Activation.Disabled;
            }
        }

        public CellDisplayStyle CellDisplayStyle { get { return _displayStyle; } set { _displayStyle = value; Grid?.OnRowChanged(Row); } }

        /// <summary>A control whose format and mask this cell uses instead of its column's.</summary>
        public Control EditorControl
        {
            get { return _editorControl; }
            set { _editorControl = value; _editor = null; Grid?.OnRowChanged(Row); }
        }

        /// <summary>Cells are selected with their row.</summary>
        public bool Selected
        {
            // In Infragistics, selecting a cell puts it in Selected.Cells and leaves its row
            // unselected; here, getting or setting a cell's Selected reads or changes the whole
            // row's selection.
            get { return Row.Selected; }
            set { Row.Selected = value; }
        }

        public bool IsInEditMode { get { return Grid != null && Grid.IsCellInEditMode(this); } }

        /// <summary>True when the cell may be edited: the row's band allows updates and neither cell nor column forbids it.</summary>
        public bool CanEnterEditMode
        {
            get
            {
                if (Row.IsRemoved) return false;
                var a = Activation;
                if (a == Activation.NoEdit || a == Activation.Disabled || a == Activation.ActivateOnly) return false;
                if (Column.IsBound && Column.Property.IsReadOnly) return false;
                return true;
            }
        }

        /// <summary>True while the cell is edited and its text differs from its value.</summary>
        public bool DataChanged { get { return IsInEditMode && Grid.IsEditDirty; } }

        /// <summary>The editor that edits this cell: its editor control's, or its column's.</summary>
        public EmbeddableEditorBase EditorResolved
        {
            get
            {
                if (_editorControl is IProvidesEmbeddableEditor provider)
                {
                    if (_editor == null)
                    {
                        _editor = provider.Editor is EditorWithMask ? new EditorWithMask() : provider.Editor is DateTimeEditor ? new DateTimeEditor() : (EmbeddableEditorBase)new EditorWithText();
                        _editor.Host = new CellEditorHost(this);
                    }
                    return _editor;
                }
                var style = StyleResolved;
                if (style != Column.StyleResolved)
                {
                    if (_editor == null)
                    {
                        _editor = style == ColumnStyle.Date || style == ColumnStyle.DropDownCalendar ? new DateTimeEditor() : style == ColumnStyle.CheckBox ? new EmbeddableEditorBase() : (EmbeddableEditorBase)new EditorWithText();
                        _editor.Host = new CellEditorHost(this);
                    }
                    return _editor;
                }
                return Column.Editor;
            }
        }

        internal string Format
        {
            get { return (_editorControl as IProvidesEmbeddableEditor)?.FormatString ?? Column.Format; }
        }
        internal IFormatProvider FormatProvider
        {
            get { return (_editorControl as IProvidesEmbeddableEditor)?.FormatProvider ?? Column.FormatInfo; }
        }
        internal string Mask
        {
            get { return (_editorControl as IProvidesEmbeddableEditor)?.MaskInput ?? Column.MaskInput; }
        }

        public int SelStart
        {
            get { var box = EditTextBox; return box == null ? 0 : box.SelectionStart; }
            set { var box = EditTextBox; if (box != null) box.SelectionStart = Math.Max(0, Math.Min(value, box.TextLength)); }
        }
        public int SelLength
        {
            get { var box = EditTextBox; return box == null ? 0 : box.SelectionLength; }
            set { var box = EditTextBox; if (box != null) box.SelectionLength = Math.Max(0, Math.Min(value, box.TextLength - box.SelectionStart)); }
        }
        /// <summary>The selected text while editing; otherwise the whole text.</summary>
        public string SelText
        {
            get { var box = EditTextBox; return box == null ? Text : box.SelectedText; }
            set
            {
                var box = EditTextBox;
                if (box != null) box.SelectedText = value ?? "";
                else Value = value;
            }
        }

        internal TextBoxBase EditTextBox { get { return IsInEditMode ? Grid.EditTextBox : null; } }

        internal object EditValue
        {
            get { return IsInEditMode ? Grid.GetEditValue(this) : Value; }
            set { Value = value; }
        }
        internal bool EditValueIsValid
        {
            get
            {
                if (!IsInEditMode) return true;
                try { Grid.GetEditValue(this); return true; } catch { return false; }
            }
        }
        internal bool ExitEditMode(bool applyChanges)
        {
            if (!IsInEditMode) return true;
            return Grid.EndCellEdit(applyChanges);
        }

        /// <summary>Drops what was typed into the cell since it entered edit mode.</summary>
        public void CancelUpdate()
        {
            if (IsInEditMode) Grid.EndCellEdit(false);
            Grid?.OnRowChanged(Row);
        }

    }

    internal class CellEditorHost : IEditorHost
    {
        private readonly UltraGridCell _cell;
        public CellEditorHost(UltraGridCell cell) { _cell = cell; }
        public bool IsInEditMode { get { return _cell.IsInEditMode; } }
        public TextBoxBase EditTextBox { get { return _cell.EditTextBox; } }
        public object EditValue { get { return _cell.EditValue; } set { _cell.EditValue = value; } }
        public bool EditValueIsValid { get { return _cell.EditValueIsValid; } }
        public string Mask { get { return _cell.Mask; } }
        public bool ExitEditMode(bool forceExit, bool applyChanges) { return _cell.ExitEditMode(applyChanges); }
    }

    /// <summary>Editor controls that a cell may use (UltraGridCell.EditorControl) give their format, mask and editor.</summary>
    internal interface IProvidesEmbeddableEditor
    {
        EmbeddableEditorBase Editor { get; }
        string FormatString { get; }
        IFormatProvider FormatProvider { get; }
        string MaskInput { get; }
    }

    public class SelectedRowsCollection : IEnumerable<UltraGridRow>
    {
        private readonly List<UltraGridRow> _rows = new List<UltraGridRow>();
        private readonly UltraGridBase _grid;
        internal SelectedRowsCollection(UltraGridBase grid) { _grid = grid; }
        internal List<UltraGridRow> List { get { return _rows; } }

        public int Count { get { return _rows.Count; } }
        public UltraGridRow this[int index] { get { return _rows[index]; } }
        internal bool Contains(UltraGridRow row) { return _rows.Contains(row); }

        /// <summary>Selects row too; a band that allows one selected row drops the others first.</summary>
        public void Add(UltraGridRow row)
        {
            if (row == null || _rows.Contains(row)) return;
            var select = row.Band.RowSelect;
            if (select == SelectType.None) return;
            if (select == SelectType.Single || row.Band.MaxRows == 1 || _rows.Any(r => r.Band != row.Band)) _rows.Clear();
            var max = row.Band.MaxRows;
            if (max > 0 && _rows.Count >= max) return;
            _rows.Add(row);
            _grid.OnSelectionChanged(typeof(UltraGridRow));
        }
        public void AddRange(UltraGridRow[] rows)
        {
            foreach (var row in rows)
            {
                if (row == null || _rows.Contains(row) || row.Band.RowSelect == SelectType.None) continue;
                var max = row.Band.MaxRows;
                if (max > 0 && _rows.Count >= max) break;
                _rows.Add(row);
            }
            _grid.OnSelectionChanged(typeof(UltraGridRow));
        }
        internal void Remove(UltraGridRow row)
        {
            if (_rows.Remove(row)) _grid.OnSelectionChanged(typeof(UltraGridRow));
        }
        public void Clear()
        {
            if (_rows.Count == 0) return;
            _rows.Clear();
            _grid.OnSelectionChanged(typeof(UltraGridRow));
        }
        internal void Set(IEnumerable<UltraGridRow> rows)
        {
            var list = rows.ToList();
            if (list.SequenceEqual(_rows)) return;
            _rows.Clear();
            _rows.AddRange(list);
            _grid.OnSelectionChanged(typeof(UltraGridRow), false);
        }
        internal void RemoveQuiet(UltraGridRow row) { _rows.Remove(row); }

        public IEnumerator<UltraGridRow> GetEnumerator() { return _rows.ToList().GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    /// <summary>What is selected in the grid: whole rows.</summary>
    public class SelectedItems
    {
        /// <summary>
        /// Only Rows is kept here, while Infragistics' Selected also holds Cells and Columns
        /// collections.
        /// </summary>
        internal SelectedItems(UltraGridBase grid) { Rows = new SelectedRowsCollection(grid); }
        public SelectedRowsCollection Rows { get; private set; }
    }

    /// <summary>The horizontal scrolling of the grid.</summary>
    public class ColScrollRegion
    {
        private readonly UltraGridBase _grid;
        internal ColScrollRegion(UltraGridBase grid) { _grid = grid; }
        internal int Position
        {
            get { return _grid.HorizontalOffset; }
            set { _grid.HorizontalOffset = value; }
        }
        /// <summary>Scrolls the columns by a step of 40 pixels to the left or right.</summary>
        public void Scroll(ColScrollAction action)
        {
            const int step = 40;
            Position = action == ColScrollAction.LineLeft ? Math.Max(0, Position - step) : Position + step;
        }
    }
}
