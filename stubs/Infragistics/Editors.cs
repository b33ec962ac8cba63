// Stand-in for the Infragistics WinForms editors (Infragistics.Win.UltraWinEditors and
// Infragistics.Win.UltraWinMaskedEdit): text, combo, numeric, date, check and masked editors,
// each built on the matching WinForms control. Written from the calls that 003, 006 and 008
// make; it is not the vendor's code.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinMaskedEdit;

namespace Infragistics.Win.UltraWinEditors
{
    public enum NumericType { Integer, Double, Decimal, Currency }

    internal static class Look
    {
        /// <summary>Moves the change handler from the old appearance to the new one and applies the new one now.</summary>
        public static Appearance Swap(Appearance old, Appearance value, EventHandler handler)
        {
            if (old != null) old.Changed -= handler;
            if (value != null)
            {
                value.Changed += handler;
                handler(value, EventArgs.Empty);
            }
            return value;
        }

        public static void Colors(Control control, Appearance a)
        {
            if (!a.ForeColor.IsEmpty) control.ForeColor = a.ForeColor;
            // A transparent BackColor is not applied in this stub, because a WinForms TextBox
            // throws on one. Infragistics editors accept a transparent appearance background.
            if (!a.BackColor.IsEmpty && a.BackColor != Color.Transparent) control.BackColor = a.BackColor;
        }
    }

    /// <summary>Editor controls whose value is an object (a number, a date, a DataValue or text).</summary>
    internal interface IValueControl
    {
        object Value { get; set; }
    }

    /// <summary>A text box whose Value is its text.</summary>
    public class UltraTextEditor : TextBox, ISupportInitialize, IValueControl
    {
        private Appearance _appearance;
        private EventHandler _appearanceHandler;

        public event EventHandler ValueChanged;

        public object Value
        {
            get { return Text; }
            set { Text = value == null || value is DBNull ? "" : Convert.ToString(value); }
        }

        public Appearance Appearance
        {
            get { return _appearance ?? (_appearance = Look.Swap(null, new Appearance(), AppearanceHandler)); }
            set { _appearance = Look.Swap(_appearance, value, AppearanceHandler); }
        }

        private EventHandler AppearanceHandler { get { return _appearanceHandler ?? (_appearanceHandler = (s, e) => Apply((Appearance)s)); } }

        private void Apply(Appearance a)
        {
            Look.Colors(this, a);
            if (a.TextHAlign != HAlign.Default) TextAlign = Util.HAlignment(a.TextHAlign);
        }

        /// <summary>
        /// UseFlatMode and DisplayStyle are stored but never read in this stub. In Infragistics
        /// they change how the editor is drawn.
        /// </summary>
        public DefaultableBoolean UseFlatMode { get; set; }
        public EmbeddableElementDisplayStyle DisplayStyle { get; set; }

        public void BeginInit() { }
        public void EndInit() { }

        protected override void OnTextChanged(EventArgs e)
        {
            base.OnTextChanged(e);
            ValueChanged?.Invoke(this, EventArgs.Empty);
        }
    }

    /// <summary>
    /// A combo box of ValueListItems: Value is the selected item's DataValue (or, for a
    /// DropDown style, the typed text), and setting Value selects the item holding it.
    /// </summary>
    public class UltraComboEditor : ComboBox, ISupportInitialize, IValueControl
    {
        private readonly ValueListItemsCollection _items = new ValueListItemsCollection();
        private Appearance _appearance;
        private EventHandler _appearanceHandler;
        private object _lastValue;
        private bool _settingValue;

        public event EventHandler ValueChanged;
        public event EventHandler SelectionChanged;

        public UltraComboEditor()
        {
            SetStyle(ControlStyles.SupportsTransparentBackColor, true);
            base.DropDownStyle = ComboBoxStyle.DropDown;
            _items.ListChanged += (s, e) => SyncItems();
        }

        public new ValueListItemsCollection Items { get { return _items; } }

        public new DropDownStyle DropDownStyle
        {
            get { return base.DropDownStyle == ComboBoxStyle.DropDownList ? Infragistics.Win.DropDownStyle.DropDownList : Infragistics.Win.DropDownStyle.DropDown; }
            set { base.DropDownStyle = value == Infragistics.Win.DropDownStyle.DropDownList ? ComboBoxStyle.DropDownList : ComboBoxStyle.DropDown; }
        }

        public object Value
        {
            get
            {
                if (SelectedItem is ValueListItem item) return item.DataValue;
                if (base.DropDownStyle != ComboBoxStyle.DropDownList && !string.IsNullOrEmpty(Text)) return Text;
                return null;
            }
            set
            {
                _settingValue = true;
                try
                {
                    var item = _items.FindByDataValue(value);
                    if (item != null) SelectedItem = item;
                    else
                    {
                        SelectedIndex = -1;
                        if (base.DropDownStyle != ComboBoxStyle.DropDownList) Text = value == null || value is DBNull ? "" : Convert.ToString(value);
                    }
                }
                finally { _settingValue = false; }
                RaiseValueChanged();
            }
        }

        /// <summary>Keeps typed text to the items' texts: leaving with other text puts back the selected item's.</summary>
        public bool LimitToList { get; set; }
        /// <summary>
        /// ButtonAppearance and UseAppStyling are kept but never applied in this stub. In
        /// Infragistics they style the drop-down button and switch application styling on or off.
        /// </summary>
        public Appearance ButtonAppearance { get; set; } = new Appearance();
        public bool UseAppStyling { get; set; }

        public Appearance Appearance
        {
            get { return _appearance ?? (_appearance = Look.Swap(null, new Appearance(), AppearanceHandler)); }
            set { _appearance = Look.Swap(_appearance, value, AppearanceHandler); }
        }

        private EventHandler AppearanceHandler { get { return _appearanceHandler ?? (_appearanceHandler = (s, e) => Look.Colors(this, (Appearance)s)); } }

        public void BeginInit() { }
        public void EndInit() { }

        /// <summary>Opens the list.</summary>
        public new void DropDown() { DroppedDown = true; }

        /// <summary>Clears the selection and the text.</summary>
        public void Clear()
        {
            SelectedIndex = -1;
            if (base.DropDownStyle != ComboBoxStyle.DropDownList) Text = "";
            RaiseValueChanged();
        }

        private void SyncItems()
        {
            var value = Value;
            BeginUpdate();
            try
            {
                base.Items.Clear();
                base.Items.AddRange(_items.Cast<object>().ToArray());
            }
            finally { EndUpdate(); }
            var item = _items.FindByDataValue(value);
            if (item != null) SelectedItem = item;
        }

        private void RaiseValueChanged()
        {
            var value = Value;
            if (ValueListItemsCollection.ValuesEqual(value, _lastValue)) return;
            _lastValue = value;
            ValueChanged?.Invoke(this, EventArgs.Empty);
        }

        protected override void OnSelectedIndexChanged(EventArgs e)
        {
            base.OnSelectedIndexChanged(e);
            SelectionChanged?.Invoke(this, EventArgs.Empty);
            if (!_settingValue) RaiseValueChanged();
        }

        protected override void OnTextChanged(EventArgs e)
        {
            base.OnTextChanged(e);
            if (!_settingValue && base.DropDownStyle != ComboBoxStyle.DropDownList) RaiseValueChanged();
        }

        /// <summary>A see-through colour stays on the combo: Mono's ComboBox would hand it on to its inner text box, which refuses it.</summary>
        protected override void OnBackColorChanged(EventArgs e)
        {
            if (BackColor.A == 255) base.OnBackColorChanged(e);
        }

        protected override void OnValidating(CancelEventArgs e)
        {
            if (LimitToList && base.DropDownStyle != ComboBoxStyle.DropDownList && !(SelectedItem is ValueListItem))
            {
                var match = _items.FindByDisplayText(Text);
                if (match != null) SelectedItem = match;
                else if (Text.Length > 0) Text = "";
            }
            base.OnValidating(e);
        }
    }

    /// <summary>
    /// A numeric text box. Value is a number of NumericType; the text shows it with FormatString
    /// when the box is not being edited. Keys other than digits, the sign and the decimal
    /// separator are refused.
    /// </summary>
    public class UltraNumericEditor : TextBox, ISupportInitialize, IProvidesEmbeddableEditor, IValueControl
    {
        private object _value = 0;
        private bool _settingText;
        private Appearance _appearance;
        private EventHandler _appearanceHandler;
        private readonly EditorWithMask _editor = new EditorWithMask();
        private NumericType _numericType = NumericType.Integer;
        private string _formatString;

        public event EventHandler ValueChanged;

        public UltraNumericEditor()
        {
            TextAlign = HorizontalAlignment.Right;
            _editor.Host = new ControlEditorHost(this, () => MaskInput);
            ShowValue();
        }

        public NumericType NumericType
        {
            get { return _numericType; }
            set { _numericType = value; _value = ToType(_value); ShowValue(); }
        }

        public string FormatString { get { return _formatString; } set { _formatString = value; ShowValue(); } }
        public IFormatProvider FormatProvider { get; set; }
        public string MaskInput { get; set; }
        /// <summary>
        /// PromptChar is stored but never shown in this stub. In Infragistics it marks the unfilled
        /// positions of the input mask.
        /// </summary>
        public char PromptChar { get; set; } = '_';
        public object MinValue { get; set; }
        public object MaxValue { get; set; }
        public Appearance ButtonAppearance { get; set; } = new Appearance();
        public DefaultableBoolean UseFlatMode { get; set; }
        public MaskedEditTabNavigation TabNavigation { get; set; }
        public EmbeddableEditorBase Editor { get { return _editor; } }

        public void BeginInit() { }
        public void EndInit() { }

        public Appearance Appearance
        {
            get { return _appearance ?? (_appearance = Look.Swap(null, new Appearance(), AppearanceHandler)); }
            set { _appearance = Look.Swap(_appearance, value, AppearanceHandler); }
        }

        private EventHandler AppearanceHandler { get { return _appearanceHandler ?? (_appearanceHandler = (s, e) => Apply((Appearance)s)); } }

        private void Apply(Appearance a)
        {
            Look.Colors(this, a);
            if (a.TextHAlign != HAlign.Default) TextAlign = Util.HAlignment(a.TextHAlign);
        }

        private CultureInfo Culture { get { return FormatProvider as CultureInfo ?? CultureInfo.CurrentCulture; } }

        /// <summary>The number, of the NumericType; an empty box holds zero.</summary>
        public object Value
        {
            get { return _value; }
            set
            {
                var v = ToType(value);
                bool changed = !Equals(v, _value);
                _value = v;
                ShowValue();
                if (changed) ValueChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Null, DBNull and empty or unparsable text all become zero in this stub, which has no
        /// Nullable setting. An Infragistics UltraNumericEditor with Nullable set keeps an empty
        /// value instead.
        /// </summary>
        private object ToType(object value)
        {
            decimal d = 0;
            if (value is string s) decimal.TryParse(s, NumberStyles.Any, Culture, out d);
            else if (value != null && !(value is DBNull)) d = Convert.ToDecimal(value, Culture);
            if (MinValue != null && !(MinValue is DBNull)) d = Math.Max(d, Convert.ToDecimal(MinValue));
            if (MaxValue != null && !(MaxValue is DBNull)) d = Math.Min(d, Convert.ToDecimal(MaxValue));
            switch (_numericType)
            {
                case NumericType.Integer: return (int)Math.Round(d);
                case NumericType.Double: return (double)d;
                default: return d;
            }
        }

        private void ShowValue()
        {
            _settingText = true;
            try
            {
                if (Focused) Text = Convert.ToString(_value, Culture);
                else if (!string.IsNullOrEmpty(_formatString) && _value is IFormattable f) Text = f.ToString(_formatString, FormatProvider ?? Culture);
                else Text = Convert.ToString(_value, Culture);
            }
            finally { _settingText = false; }
        }

        protected override void OnTextChanged(EventArgs e)
        {
            base.OnTextChanged(e);
            if (_settingText) return;
            var nf = Culture.NumberFormat;
            var text = Text.Replace(nf.CurrencySymbol, "").Replace(nf.NumberGroupSeparator, "").Trim();
            decimal d;
            if (text.Length == 0) d = 0;
            else if (!decimal.TryParse(text, NumberStyles.Any, Culture, out d)) return;
            var v = ToType(d);
            if (Equals(v, _value)) return;
            _value = v;
            ValueChanged?.Invoke(this, EventArgs.Empty);
        }

        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            base.OnKeyPress(e);
            if (e.Handled || char.IsControl(e.KeyChar) || char.IsDigit(e.KeyChar)) return;
            var nf = Culture.NumberFormat;
            var c = e.KeyChar.ToString();
            bool allowed = c == nf.NegativeSign || c == nf.PositiveSign || (_numericType != NumericType.Integer && c == nf.NumberDecimalSeparator);
            if (!allowed) e.Handled = true;
        }

        protected override void OnEnter(EventArgs e)
        {
            base.OnEnter(e);
            ShowValue();
        }

        protected override void OnLeave(EventArgs e)
        {
            base.OnLeave(e);
            ShowValue();
        }

        EmbeddableEditorBase IProvidesEmbeddableEditor.Editor { get { return _editor; } }
        string IProvidesEmbeddableEditor.FormatString { get { return FormatString; } }
        IFormatProvider IProvidesEmbeddableEditor.FormatProvider { get { return FormatProvider; } }
        string IProvidesEmbeddableEditor.MaskInput { get { return MaskInput; } }
    }

    /// <summary>
    /// A date picker whose Value may also be empty (Nothing or DBNull, kept as given); an empty
    /// editor shows no date until one is picked.
    /// </summary>
    public class UltraDateTimeEditor : DateTimePicker, ISupportInitialize, IProvidesEmbeddableEditor, IValueControl
    {
        private object _value;
        private string _maskInput, _formatString;
        private bool _setting;
        private Appearance _appearance;
        private EventHandler _appearanceHandler;
        private readonly DateTimeEditor _editor = new DateTimeEditor();

        public event EventHandler AfterCloseUp;

        public UltraDateTimeEditor()
        {
            _value = base.Value.Date;
            Format = DateTimePickerFormat.Short;
            _editor.Host = new ControlEditorHost(this, () => MaskInput);
        }

        /// <summary>The date, or the empty value (Nothing or DBNull) it was given.</summary>
        public new object Value
        {
            get { return _value; }
            set
            {
                bool changed = !Equals(value, _value);
                _value = value;
                _setting = true;
                try
                {
                    if (value == null || value is DBNull) ShowEmpty();
                    else
                    {
                        var date = value is DateTime d ? d : Convert.ToDateTime(value, CultureInfo.CurrentCulture);
                        _value = date;
                        ApplyFormat();
                        if (base.Value != date) base.Value = date;
                    }
                    if (changed) OnValueChanged(EventArgs.Empty);
                }
                finally { _setting = false; }
            }
        }

        public override string Text
        {
            get { return _value == null || _value is DBNull ? "" : base.Text; }
            set
            {
                if (string.IsNullOrEmpty(value)) Value = DBNull.Value;
                else Value = DateTime.Parse(value, CultureInfo.CurrentCulture);
            }
        }

        /// <summary>A mask with a time part (":" or "h") also shows the time.</summary>
        public string MaskInput { get { return _maskInput; } set { _maskInput = value; ApplyFormat(); } }
        public string FormatString { get { return _formatString; } set { _formatString = value; ApplyFormat(); } }
        public IFormatProvider FormatProvider { get; set; }
        public Appearance ButtonAppearance { get; set; } = new Appearance();
        public bool UseAppStyling { get; set; }
        public MaskedEditTabNavigation TabNavigation { get; set; }

        public void BeginInit() { }
        public void EndInit() { }

        public Appearance Appearance
        {
            get { return _appearance ?? (_appearance = Look.Swap(null, new Appearance(), AppearanceHandler)); }
            set { _appearance = Look.Swap(_appearance, value, AppearanceHandler); }
        }

        private EventHandler AppearanceHandler { get { return _appearanceHandler ?? (_appearanceHandler = (s, e) => Look.Colors(this, (Appearance)s)); } }

        private void ShowEmpty()
        {
            Format = DateTimePickerFormat.Custom;
            CustomFormat = " ";
        }

        private void ApplyFormat()
        {
            if (_value == null || _value is DBNull) { ShowEmpty(); return; }
            if (!string.IsNullOrEmpty(_formatString))
            {
                Format = DateTimePickerFormat.Custom;
                CustomFormat = _formatString;
            }
            else if (!string.IsNullOrEmpty(_maskInput) && (_maskInput.Contains(":") || _maskInput.Contains("h")))
            {
                var dtf = CultureInfo.CurrentCulture.DateTimeFormat;
                Format = DateTimePickerFormat.Custom;
                CustomFormat = dtf.ShortDatePattern + " " + dtf.ShortTimePattern;
            }
            else Format = DateTimePickerFormat.Short;
        }

        protected override void OnValueChanged(EventArgs eventargs)
        {
            if (!_setting && !(Equals(_value, base.Value)))
            {
                _value = base.Value;
                ApplyFormat();
            }
            base.OnValueChanged(eventargs);
        }

        protected override void OnCloseUp(EventArgs eventargs)
        {
            base.OnCloseUp(eventargs);
            if (_value == null || _value is DBNull) Value = base.Value;
            AfterCloseUp?.Invoke(this, EventArgs.Empty);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Delete || e.KeyCode == Keys.Back)
            {
                Value = DBNull.Value;
                e.Handled = true;
            }
            base.OnKeyDown(e);
        }

        EmbeddableEditorBase IProvidesEmbeddableEditor.Editor { get { return _editor; } }
        string IProvidesEmbeddableEditor.FormatString { get { return FormatString; } }
        IFormatProvider IProvidesEmbeddableEditor.FormatProvider { get { return FormatProvider; } }
        string IProvidesEmbeddableEditor.MaskInput { get { return MaskInput; } }
    }

    /// <summary>A check box.</summary>
    public class UltraCheckEditor : CheckBox, IProvidesEmbeddableEditor, IValueControl
    {
        private readonly EmbeddableEditorBase _editor = new EmbeddableEditorBase();
        public UltraCheckEditor() { _editor.Host = new ControlEditorHost(this, () => null); }
        object IValueControl.Value { get { return Checked; } set { Checked = value != null && !(value is DBNull) && Convert.ToBoolean(value); } }
        EmbeddableEditorBase IProvidesEmbeddableEditor.Editor { get { return _editor; } }
        string IProvidesEmbeddableEditor.FormatString { get { return null; } }
        IFormatProvider IProvidesEmbeddableEditor.FormatProvider { get { return null; } }
        string IProvidesEmbeddableEditor.MaskInput { get { return null; } }
    }

    /// <summary>An editor host for an editor control: its text box, value and mask.</summary>
    internal class ControlEditorHost : IEditorHost
    {
        private readonly Control _control;
        private readonly Func<string> _mask;
        public ControlEditorHost(Control control, Func<string> mask) { _control = control; _mask = mask; }
        public bool IsInEditMode { get { return _control.Focused; } }
        public TextBoxBase EditTextBox { get { return _control as TextBoxBase; } }
        public object EditValue
        {
            get { return _control is IValueControl v ? v.Value : _control.Text; }
            set { if (_control is IValueControl v) v.Value = value; else _control.Text = Convert.ToString(value); }
        }
        public bool EditValueIsValid { get { return true; } }
        public string Mask { get { return _mask(); } }
        public bool ExitEditMode(bool forceExit, bool applyChanges) { return true; }
    }
}

namespace Infragistics.Win.UltraWinMaskedEdit
{
    public enum MaskMode { Raw, IncludeLiterals }
    public enum MaskedEditTabNavigation { NextControl }
    public enum EditAsType { Number, UseSpecifiedMask }

    /// <summary>
    /// A masked text box. InputMask sets the mask; Value gives the text as DataMode says (Raw:
    /// without literals), Text as DisplayMode says. A numeric mask accepts a number instead.
    /// </summary>
    public class UltraMaskedEdit : MaskedTextBox, IProvidesEmbeddableEditor, Infragistics.Win.UltraWinEditors.IValueControl
    {
        private string _inputMask;
        private MaskMode _displayMode = MaskMode.Raw;
        private Appearance _appearance;
        private EventHandler _appearanceHandler;
        private readonly EditorWithMask _editor = new EditorWithMask();

        public event EventHandler ValueChanged;

        public UltraMaskedEdit()
        {
            _editor.Host = new Infragistics.Win.UltraWinEditors.ControlEditorHost(this, () => InputMask);
            TextMaskFormat = MaskFormat.ExcludePromptAndLiterals;
        }

        public string InputMask
        {
            get { return _inputMask; }
            set
            {
                var raw = Value;
                _inputMask = value;
                // A numeric mask sets no MaskedTextBox mask here, so its count of digits is not
                // enforced and only OnKeyPress filters the keys. Infragistics limits the digits
                // before and after the decimal point to those of the mask.
                Mask = Masks.IsNumeric(value) ? "" : Masks.ToProviderMask(value) ?? "";
                Value = raw;
            }
        }

        public MaskMode DataMode { get; set; } = MaskMode.Raw;

        public MaskMode DisplayMode
        {
            get { return _displayMode; }
            set { _displayMode = value; TextMaskFormat = Format(value); }
        }

        private static MaskFormat Format(MaskMode mode)
        {
            return mode == MaskMode.IncludeLiterals ? MaskFormat.IncludeLiterals : MaskFormat.ExcludePromptAndLiterals;
        }

        /// <summary>The text as DataMode says; setting it fills the mask's positions in order.</summary>
        public object Value
        {
            get
            {
                var provider = MaskedTextProvider;
                if (string.IsNullOrEmpty(Mask) || provider == null) return base.Text;
                return provider.ToString(false, DataMode == MaskMode.IncludeLiterals);
            }
            set
            {
                var text = value == null || value is DBNull ? "" : Convert.ToString(value);
                if (string.IsNullOrEmpty(Mask)) { base.Text = text; return; }
                var provider = MaskedTextProvider;
                if (provider == null) { base.Text = text; return; }
                Masks.Fill(provider, text);
                var keep = TextMaskFormat;
                TextMaskFormat = MaskFormat.IncludePromptAndLiterals;
                base.Text = provider.ToString(true, true);
                TextMaskFormat = keep;
            }
        }

        /// <summary>Every position of the mask with the character there, '\0' where nothing was typed.</summary>
        public DisplayCharsCollection DisplayChars
        {
            get
            {
                var provider = MaskedTextProvider;
                if (string.IsNullOrEmpty(Mask) || provider == null) return Masks.DisplayChars(null, base.Text);
                return new DisplayCharsCollection(Enumerable.Range(0, provider.Length).Select(i =>
                    new DisplayChar(!provider.IsEditPosition(i) || !provider.IsAvailablePosition(i) ? provider[i] : '\0')));
            }
        }

        /// <summary>
        /// EditAs, NonAutoSizeHeight and InsertMode are stored but have no effect in this stub;
        /// typing follows MaskedTextBox's own insert setting. In Infragistics, InsertMode false
        /// makes typing overwrite characters.
        /// </summary>
        public EditAsType EditAs { get; set; }
        public int NonAutoSizeHeight { get; set; }
        public bool InsertMode { get; set; } = true;
        public DefaultableBoolean UseFlatMode { get; set; }
        public MaskedEditTabNavigation TabNavigation { get; set; }
        public EmbeddableElementDisplayStyle DisplayStyle { get; set; }

        public Appearance Appearance
        {
            get { return _appearance ?? (_appearance = Infragistics.Win.UltraWinEditors.Look.Swap(null, new Appearance(), AppearanceHandler)); }
            set { _appearance = Infragistics.Win.UltraWinEditors.Look.Swap(_appearance, value, AppearanceHandler); }
        }

        private EventHandler AppearanceHandler { get { return _appearanceHandler ?? (_appearanceHandler = (s, e) => Apply((Appearance)s)); } }

        private void Apply(Appearance a)
        {
            Infragistics.Win.UltraWinEditors.Look.Colors(this, a);
            if (a.TextHAlign != HAlign.Default) TextAlign = Util.HAlignment(a.TextHAlign);
        }

        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            base.OnKeyPress(e);
            if (e.Handled || !Masks.IsNumeric(_inputMask) || char.IsControl(e.KeyChar) || char.IsDigit(e.KeyChar)) return;
            var nf = CultureInfo.CurrentCulture.NumberFormat;
            var c = e.KeyChar.ToString();
            if (!(c == nf.NegativeSign && _inputMask.Contains("-")) && !(c == nf.NumberDecimalSeparator && Masks.Clean(_inputMask).Contains("."))) e.Handled = true;
        }

        protected override void OnTextChanged(EventArgs e)
        {
            base.OnTextChanged(e);
            ValueChanged?.Invoke(this, EventArgs.Empty);
        }

        EmbeddableEditorBase IProvidesEmbeddableEditor.Editor { get { return _editor; } }
        string IProvidesEmbeddableEditor.FormatString { get { return null; } }
        IFormatProvider IProvidesEmbeddableEditor.FormatProvider { get { return null; } }
        string IProvidesEmbeddableEditor.MaskInput { get { return InputMask; } }
    }


}
