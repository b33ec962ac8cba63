// Stand-in for the Infragistics WinForms library (Infragistics.Win): appearances, value lists,
// the embeddable editors that grid cells and editor controls expose, and the shared enums.
// Written from the calls that 003, 006 and 008 make; it is not the vendor's code.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace Infragistics.Win
{
    public enum DefaultableBoolean { Default, True, False }
    public enum HAlign { Default, Left, Center, Right }
    public enum VAlign { Default, Middle }
    public enum DropDownStyle { DropDown, DropDownList }
    public enum EmbeddableElementDisplayStyle { Default, VisualStudio2005 }
    public enum UIElementButtonStyle { Default, Borderless, Button, Flat, FlatBorderless, Office2003Button, VisualStudio2005ButtonFill, Office2007RibbonButton }
    public enum GradientStyle { Default, None }
    public enum TextTrimming { Default, Word, EllipsisCharacter }
    public enum UIElementBorderStyle { Default, Solid }

    internal static class Util
    {
        public static bool Bool(DefaultableBoolean value, bool whenDefault)
        {
            return value == DefaultableBoolean.Default ? whenDefault : value == DefaultableBoolean.True;
        }

        public static ContentAlignment Align(HAlign h, VAlign v, ContentAlignment whenDefault)
        {
            int row = v == VAlign.Middle ? 1 : -1;
            int col = h == HAlign.Left ? 0 : h == HAlign.Right ? 2 : h == HAlign.Center ? 1 : -1;
            if (row < 0 && col < 0) return whenDefault;
            var all = new[,] {
                { ContentAlignment.TopLeft, ContentAlignment.TopCenter, ContentAlignment.TopRight },
                { ContentAlignment.MiddleLeft, ContentAlignment.MiddleCenter, ContentAlignment.MiddleRight },
                { ContentAlignment.BottomLeft, ContentAlignment.BottomCenter, ContentAlignment.BottomRight } };
            if (row < 0) row = 1;
            if (col < 0) col = 0;
            return all[row, col];
        }

        public static HorizontalAlignment HAlignment(HAlign h)
        {
            return h == HAlign.Right ? HorizontalAlignment.Right : h == HAlign.Center ? HorizontalAlignment.Center : HorizontalAlignment.Left;
        }
    }

    /// <summary>
    /// Colours, image and alignment for a control, cell, header or button. Controls that use an
    /// appearance apply it when it is assigned and again whenever one of its values changes.
    /// </summary>
    public class Appearance : IDisposable
    {
        private Color _backColor = Color.Empty, _foreColor = Color.Empty, _borderColor = Color.Empty;
        private Color _backColorDisabled = Color.Empty, _foreColorDisabled = Color.Empty;
        private object _image;
        private HAlign _textHAlign, _imageHAlign;
        private VAlign _textVAlign, _imageVAlign;
        private TextTrimming _textTrimming;
        private GradientStyle _backGradientStyle;

        internal event EventHandler Changed;

        public Color BackColor { get { return _backColor; } set { _backColor = value; OnChanged(); } }
        public Color BackColorDisabled { get { return _backColorDisabled; } set { _backColorDisabled = value; OnChanged(); } }
        public Color ForeColor { get { return _foreColor; } set { _foreColor = value; OnChanged(); } }
        public Color ForeColorDisabled { get { return _foreColorDisabled; } set { _foreColorDisabled = value; OnChanged(); } }
        public Color BorderColor { get { return _borderColor; } set { _borderColor = value; OnChanged(); } }
        public GradientStyle BackGradientStyle { get { return _backGradientStyle; } set { _backGradientStyle = value; OnChanged(); } }
        /// <summary>An Image, or anything else the caller stored; only an Image is drawn.</summary>
        public object Image { get { return _image; } set { _image = value; OnChanged(); } }
        public HAlign ImageHAlign { get { return _imageHAlign; } set { _imageHAlign = value; OnChanged(); } }
        public VAlign ImageVAlign { get { return _imageVAlign; } set { _imageVAlign = value; OnChanged(); } }
        public HAlign TextHAlign { get { return _textHAlign; } set { _textHAlign = value; OnChanged(); } }
        public VAlign TextVAlign { get { return _textVAlign; } set { _textVAlign = value; OnChanged(); } }
        public TextTrimming TextTrimming { get { return _textTrimming; } set { _textTrimming = value; OnChanged(); } }

        /// <summary>TextHAlign by its name, as layout files store it.</summary>
        public string TextHAlignAsString
        {
            get { return TextHAlign.ToString(); }
            set { TextHAlign = string.IsNullOrEmpty(value) ? HAlign.Default : (HAlign)Enum.Parse(typeof(HAlign), value, true); }
        }

        internal Image ImageValue { get { return _image as Image; } }

        private void OnChanged() { Changed?.Invoke(this, EventArgs.Empty); }

        public void Dispose() { Changed = null; }
    }

    /// <summary>One choice of a value list or combo editor: the stored value and the text shown.</summary>
    public class ValueListItem
    {
        public ValueListItem() { }
        public ValueListItem(object dataValue) : this(dataValue, null) { }
        public ValueListItem(object dataValue, string displayText)
        {
            DataValue = dataValue;
            DisplayText = displayText;
        }

        public object DataValue { get; set; }
        private string _displayText;
        /// <summary>Falls back to the data value's text when no display text was given.</summary>
        public string DisplayText
        {
            get { return _displayText ?? (DataValue == null || DataValue is DBNull ? "" : DataValue.ToString()); }
            set { _displayText = value; }
        }
        public Appearance Appearance { get; set; }
        internal ValueListItemsCollection Owner { get; set; }
        public int Index { get { return Owner == null ? -1 : Owner.IndexOf(this); } }
        public override string ToString() { return DisplayText; }
    }

    /// <summary>
    /// The items of a value list or combo editor. Add, Remove and Clear raise ListChanged, which
    /// a combo editor follows to keep its drop-down in step.
    /// </summary>
    public class ValueListItemsCollection : IList, IEnumerable<ValueListItem>
    {
        private readonly List<ValueListItem> _items = new List<ValueListItem>();
        internal event EventHandler ListChanged;

        private void Changed() { ListChanged?.Invoke(this, EventArgs.Empty); }

        public int Count { get { return _items.Count; } }
        public ValueListItem this[int index] { get { return _items[index]; } }

        public ValueListItem Add(object dataValue) { return Add(dataValue, null); }
        public ValueListItem Add(object dataValue, string displayText) { return Add(new ValueListItem(dataValue, displayText)); }
        public ValueListItem Add(ValueListItem item)
        {
            item.Owner = this;
            _items.Add(item);
            Changed();
            return item;
        }
        public void AddRange(ValueListItem[] items)
        {
            foreach (var item in items) { item.Owner = this; _items.Add(item); }
            Changed();
        }
        internal void Insert(int index, ValueListItem item)
        {
            item.Owner = this;
            _items.Insert(index, item);
            Changed();
        }
        internal void Remove(ValueListItem item)
        {
            if (_items.Remove(item)) { item.Owner = null; Changed(); }
        }
        public void RemoveAt(int index)
        {
            _items[index].Owner = null;
            _items.RemoveAt(index);
            Changed();
        }
        public void Clear()
        {
            foreach (var item in _items) item.Owner = null;
            _items.Clear();
            Changed();
        }
        /// <summary>True for an item of this collection, or for a value that an item holds as its DataValue.</summary>
        public bool Contains(object itemOrValue)
        {
            var item = itemOrValue as ValueListItem;
            return item != null ? _items.Contains(item) : FindByDataValue(itemOrValue) != null;
        }
        internal int IndexOf(ValueListItem item) { return _items.IndexOf(item); }

        /// <summary>The first item whose data value equals value, or null.</summary>
        internal ValueListItem FindByDataValue(object value)
        {
            if (value == null || value is DBNull) return null;
            foreach (var item in _items)
                if (ValuesEqual(item.DataValue, value)) return item;
            return null;
        }

        internal ValueListItem FindByDisplayText(string text)
        {
            foreach (var item in _items)
                if (string.Equals(item.DisplayText, text, StringComparison.CurrentCultureIgnoreCase)) return item;
            return null;
        }

        internal static bool ValuesEqual(object a, object b)
        {
            if (a == null || a is DBNull) return b == null || b is DBNull;
            if (b == null || b is DBNull) return false;
            if (a.Equals(b)) return true;
            if (a is IConvertible && b is IConvertible && !(a is string) && !(b is string))
            {
                try { return Convert.ToDecimal(a) == Convert.ToDecimal(b); } catch { return false; }
            }
            return string.Equals(a.ToString(), b.ToString(), StringComparison.Ordinal);
        }

        public IEnumerator<ValueListItem> GetEnumerator() { return _items.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return _items.GetEnumerator(); }

        int IList.Add(object value) { Add((ValueListItem)value); return _items.Count - 1; }
        bool IList.Contains(object value) { return Contains(value); }
        int IList.IndexOf(object value) { return _items.IndexOf(value as ValueListItem); }
        void IList.Insert(int index, object value) { Insert(index, (ValueListItem)value); }
        void IList.Remove(object value) { Remove(value as ValueListItem); }
        bool IList.IsFixedSize { get { return false; } }
        bool IList.IsReadOnly { get { return false; } }
        object IList.this[int index] { get { return _items[index]; } set { _items[index] = (ValueListItem)value; Changed(); } }
        void ICollection.CopyTo(Array array, int index) { ((ICollection)_items).CopyTo(array, index); }
        bool ICollection.IsSynchronized { get { return false; } }
        object ICollection.SyncRoot { get { return this; } }
    }

    /// <summary>A named list of choices; a grid column with a value list shows it as a drop-down.</summary>
    public class ValueList
    {
        public ValueList() { ValueListItems = new ValueListItemsCollection(); }
        public ValueListItemsCollection ValueListItems { get; private set; }

        /// <summary>The display text for a stored value; the value's own text when no item holds it.</summary>
        internal string GetText(object dataValue)
        {
            var item = ValueListItems.FindByDataValue(dataValue);
            if (item != null) return item.DisplayText;
            return dataValue == null || dataValue is DBNull ? "" : dataValue.ToString();
        }
    }

    /// <summary>The value lists of a grid layout.</summary>
    public class ValueListsCollection : IEnumerable<ValueList>
    {
        private readonly List<ValueList> _lists = new List<ValueList>();

        public int Count { get { return _lists.Count; } }

        /// <summary>A new, empty list, kept with the layout's lists.</summary>
        public ValueList Add()
        {
            var list = new ValueList();
            _lists.Add(list);
            return list;
        }

        public IEnumerator<ValueList> GetEnumerator() { return _lists.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return _lists.GetEnumerator(); }
    }

    /// <summary>
    /// A spot on a control under the pointer. GetContext answers with the grid row, cell or
    /// column found at that spot, or null.
    /// </summary>
    public class UIElement
    {
        private readonly Dictionary<Type, object> _context = new Dictionary<Type, object>();

        internal UIElement(Rectangle rect) { Rect = rect; }

        internal Rectangle Rect { get; private set; }

        internal void SetContext(Type type, object value) { if (value != null) _context[type] = value; }

        public object GetContext(Type type)
        {
            object value;
            if (_context.TryGetValue(type, out value)) return value;
            foreach (var pair in _context)
                if (type.IsAssignableFrom(pair.Key)) return pair.Value;
            return null;
        }

        /// <summary>This element when the point is in it, otherwise null.</summary>
        public virtual UIElement ElementFromPoint(Point point) { return Rect.Contains(point) ? this : null; }
    }

    /// <summary>One position of a masked text: the character there, or '\0' when it is empty.</summary>
    public class DisplayChar
    {
        internal DisplayChar(char c) { Char = c; }
        public char Char { get; private set; }
    }

    public class DisplayCharsCollection : IEnumerable<DisplayChar>
    {
        private readonly List<DisplayChar> _chars;
        internal DisplayCharsCollection(IEnumerable<DisplayChar> chars) { _chars = chars.ToList(); }
        public int Count { get { return _chars.Count; } }
        public DisplayChar this[int index] { get { return _chars[index]; } }
        public IEnumerator<DisplayChar> GetEnumerator() { return _chars.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return _chars.GetEnumerator(); }
    }

    /// <summary>
    /// What an editor needs from the place it edits in: a grid cell or an editor control. The
    /// host answers with its current text box (while editing) and its value.
    /// </summary>
    internal interface IEditorHost
    {
        bool IsInEditMode { get; }
        TextBoxBase EditTextBox { get; }
        object EditValue { get; set; }
        bool EditValueIsValid { get; }
        string Mask { get; }
        bool ExitEditMode(bool forceExit, bool applyChanges);
    }

    /// <summary>
    /// The editor of a grid column, a grid cell or an editor control. It reads and changes the
    /// value and the text selection of whatever its host is editing now.
    /// </summary>
    public class EmbeddableEditorBase
    {
        internal IEditorHost Host { get; set; }

        public EmbeddableEditorBase() { }

        public bool IsInEditMode { get { return Host != null && Host.IsInEditMode; } }

        /// <summary>While editing, the value typed so far; otherwise the host's value.</summary>
        public object Value
        {
            get { return Host == null ? null : Host.EditValue; }
            set { if (Host != null) Host.EditValue = value; }
        }

        /// <summary>True when the text being edited converts to the host's data type.</summary>
        public bool IsValid { get { return Host == null || Host.EditValueIsValid; } }

        public virtual bool SupportsSelectableText { get { return Host != null && Host.EditTextBox != null; } }

        public int SelectionStart
        {
            get { var box = Host?.EditTextBox; return box == null ? 0 : box.SelectionStart; }
            set { var box = Host?.EditTextBox; if (box != null) box.SelectionStart = Math.Max(0, Math.Min(value, box.TextLength)); }
        }

        public int SelectionLength
        {
            get { var box = Host?.EditTextBox; return box == null ? 0 : box.SelectionLength; }
            set { var box = Host?.EditTextBox; if (box != null) box.SelectionLength = Math.Max(0, Math.Min(value, box.TextLength - box.SelectionStart)); }
        }

        /// <summary>Leaves edit mode, keeping the typed value when applyChanges is true.</summary>
        public bool ExitEditMode(bool forceExit, bool applyChanges)
        {
            return Host == null || Host.ExitEditMode(forceExit, applyChanges);
        }
    }

    /// <summary>A plain text editor. TextBox holds text-box settings, such as PasswordChar, that the host applies.</summary>
    public class EditorWithText : EmbeddableEditorBase
    {
        private readonly TextBox _settings = new TextBox();
        public TextBox TextBox { get { return _settings; } }
    }

    /// <summary>A masked editor: its DisplayChars are the positions of the text being edited.</summary>
    public class EditorWithMask : EditorWithText
    {
        public DisplayCharsCollection DisplayChars
        {
            get
            {
                var text = Host?.EditTextBox?.Text ?? (Host?.EditValue == null ? "" : Convert.ToString(Host.EditValue));
                return Masks.DisplayChars(Host?.Mask, text);
            }
        }
    }

    /// <summary>The date editor of a date column or date editor control.</summary>
    public class DateTimeEditor : EmbeddableEditorBase { }

    /// <summary>
    /// Input masks. n, 9 and # stand for a digit, A and a for a letter or digit, &amp; and C for any
    /// character, L and ? for a letter, &gt; and &lt; change case, \ makes the next character literal,
    /// and every other character is a literal. A mask of only n, digits' separators and a sign is
    /// numeric; {…} groups are dropped.
    /// </summary>
    internal static class Masks
    {
        public static string Clean(string mask)
        {
            if (string.IsNullOrEmpty(mask)) return mask;
            var sb = new System.Text.StringBuilder();
            bool inBrace = false;
            foreach (var c in mask)
            {
                if (c == '{') { inBrace = true; continue; }
                if (c == '}') { inBrace = false; continue; }
                if (!inBrace) sb.Append(c);
            }
            return sb.ToString();
        }

        public static bool IsNumeric(string mask)
        {
            mask = Clean(mask);
            if (string.IsNullOrEmpty(mask)) return false;
            return mask.Any(c => c == 'n') && mask.All(c => c == 'n' || c == '-' || c == '+' || c == ',' || c == '.' || c == '$' || c == ' ' || c == '*');
        }

        /// <summary>The mask in the syntax of System.ComponentModel.MaskedTextProvider.</summary>
        public static string ToProviderMask(string mask)
        {
            mask = Clean(mask);
            if (string.IsNullOrEmpty(mask)) return null;
            var sb = new System.Text.StringBuilder();
            for (int i = 0; i < mask.Length; i++)
            {
                char c = mask[i];
                switch (c)
                {
                    case 'n': case '9': case '#': sb.Append('9'); break;
                    case 'A': sb.Append('A'); break;
                    case 'a': sb.Append('a'); break;
                    case '&': sb.Append('&'); break;
                    case 'C': sb.Append('C'); break;
                    case 'L': sb.Append('L'); break;
                    case '?': sb.Append('?'); break;
                    case '>': case '<': sb.Append(c); break;
                    case '\\':
                        if (i + 1 < mask.Length) { sb.Append('\\').Append(mask[++i]); }
                        break;
                    default:
                        if ("0L?&CAa.,:/$<>|\\".IndexOf(c) >= 0) sb.Append('\\');
                        sb.Append(c);
                        break;
                }
            }
            return sb.ToString();
        }

        public static System.ComponentModel.MaskedTextProvider Provider(string mask, char promptChar)
        {
            var providerMask = ToProviderMask(mask);
            if (string.IsNullOrEmpty(providerMask) || IsNumeric(mask)) return null;
            try
            {
                return new System.ComponentModel.MaskedTextProvider(providerMask, System.Globalization.CultureInfo.CurrentCulture, true, promptChar == '\0' ? '_' : promptChar, '\0', false);
            }
            catch (ArgumentException) { return null; }
        }

        /// <summary>The characters of raw text placed into the mask's positions, with the literals.</summary>
        public static string Apply(string mask, string raw, bool includeLiterals, bool includePrompt, char promptChar)
        {
            var provider = Provider(mask, promptChar);
            if (provider == null) return raw ?? "";
            Fill(provider, raw);
            return provider.ToString(includePrompt, includeLiterals);
        }

        /// <summary>Puts text into the provider: characters that match a literal in place are taken as that literal.</summary>
        public static void Fill(System.ComponentModel.MaskedTextProvider provider, string text)
        {
            provider.Clear();
            if (string.IsNullOrEmpty(text)) return;
            int pos = 0;
            foreach (var c in text)
            {
                if (pos >= provider.Length) break;
                while (pos < provider.Length && !provider.IsEditPosition(pos))
                {
                    if (provider[pos] == c) break;
                    pos++;
                }
                if (pos >= provider.Length) break;
                if (!provider.IsEditPosition(pos)) { pos++; continue; }
                int testPosition; System.ComponentModel.MaskedTextResultHint hint;
                if (provider.VerifyChar(c, pos, out hint) && provider.Replace(c, pos, out testPosition, out hint)) pos++;
                else if (c == provider.PromptChar || c == ' ') pos++;
            }
        }

        public static DisplayCharsCollection DisplayChars(string mask, string text)
        {
            var provider = Provider(mask, '_');
            if (provider == null)
                return new DisplayCharsCollection((text ?? "").Select(c => new DisplayChar(c)));
            Fill(provider, text);
            var list = new List<DisplayChar>();
            for (int i = 0; i < provider.Length; i++)
            {
                bool filled = !provider.IsEditPosition(i) || !provider.IsAvailablePosition(i);
                list.Add(new DisplayChar(filled ? provider[i] : '\0'));
            }
            return new DisplayCharsCollection(list);
        }
    }
}

namespace Infragistics.Win.IGControls
{
    public enum MenuStyle { Default }

    /// <summary>A context menu that also holds a drawing style.</summary>
    public class IGContextMenu : ContextMenu
    {
        public MenuStyle Style { get; set; }
    }
}
