// Stand-in for the Infragistics WinForms toolbars (Infragistics.Win.UltraWinToolbars). The
// manager shows each toolbar as a ToolStrip in the dock area (or the container) on its side;
// each tool is a ToolStrip item, and clicking it, or pressing its shortcut, raises ToolClick.
// Written from the calls that 003, 006 and 008 make; it is not the vendor's code.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win;

namespace Infragistics.Win.UltraWinToolbars
{
    /// <summary>
    /// Mimics the Infragistics toolbar manager by rebuilding plain ToolStrips from its tool
    /// definitions. Setting DockWithinContainer, registering a dock area, adding toolbars or root
    /// tools, changing a toolbar's text or side, and EndInit all call Rebuild, which does nothing
    /// between BeginInit and EndInit. Each rebuild clears a toolbar's items, creates one item per
    /// tool instance tagged with that instance, and moves the strip into the first dock area
    /// registered for that side, or else into the container. Toolbar instances read SharedProps
    /// from the root tool whose key matches, ignoring case. A change to any tool's settings calls
    /// OnToolChanged, which reapplies the settings to every item of that key without a rebuild.
    /// Shortcut keys go through an application message filter that is installed only while a
    /// container is set and some root tool has a shortcut.
    /// </summary>
    public enum DockedPosition { Left, Right, Top, Bottom }
    public enum ToolbarStyle { Default }
    /// <summary>Default shows the image when there is one, else the caption; any other value shows both.</summary>
    public enum ToolDisplayStyle { Default }

    public class AppearancesSmall
    {
        public Appearance Appearance { get; set; } = new Appearance();
    }

    /// <summary>The settings a tool shares with every instance of it (same key) on the toolbars.</summary>
    public class SharedProps
    {
        private string _caption = "", _toolTipText;
        private bool _visible = true, _enabled = true;
        private Shortcut _shortcut;
        private ToolDisplayStyle _displayStyle;

        internal event EventHandler Changed;
        private void OnChanged() { Changed?.Invoke(this, EventArgs.Empty); }

        public SharedProps() { AppearancesSmall = new AppearancesSmall(); }

        public string Caption { get { return _caption; } set { _caption = value ?? ""; OnChanged(); } }
        public string ToolTipText { get { return _toolTipText; } set { _toolTipText = value; OnChanged(); } }
        public bool Visible { get { return _visible; } set { _visible = value; OnChanged(); } }
        public bool Enabled { get { return _enabled; } set { _enabled = value; OnChanged(); } }
        public Shortcut Shortcut { get { return _shortcut; } set { _shortcut = value; OnChanged(); } }
        public ToolDisplayStyle DisplayStyle { get { return _displayStyle; } set { _displayStyle = value; OnChanged(); } }
        public AppearancesSmall AppearancesSmall { get; private set; }
    }

    /// <summary>
    /// A tool. Tools in the manager's Tools are the shared definitions; a toolbar holds
    /// instances, which read SharedProps from the definition with the same key.
    /// </summary>
    public abstract class ToolBase
    {
        private readonly SharedProps _own = new SharedProps();

        protected ToolBase(string key)
        {
            Key = key;
            _own.Changed += (s, e) => Manager?.OnToolChanged(Key);
            _own.AppearancesSmall.Appearance.Changed += (s, e) => Manager?.OnToolChanged(Key);
        }

        public string Key { get; private set; }
        internal UltraToolbarsManager Manager { get; set; }
        internal bool IsRoot { get; set; }

        /// <summary>The definition's settings (the manager's tool of this key), else this tool's own.</summary>
        public SharedProps SharedProps
        {
            get
            {
                if (!IsRoot && Manager != null)
                {
                    var root = Manager.Tools.Find(Key);
                    if (root != null && root != this) return root.SharedPropsInternal;
                }
                return _own;
            }
        }

        /// <summary>This tool's own settings, as the designer writes them.</summary>
        public SharedProps SharedPropsInternal { get { return _own; } }

        public Shortcut ShortcutResolved { get { return SharedProps.Shortcut; } }

        internal abstract ToolStripItem CreateItem(bool inMenu);

        internal void ApplyTo(ToolStripItem item, bool inMenu)
        {
            var props = SharedProps;
            item.Text = props.Caption;
            item.ToolTipText = props.ToolTipText ?? props.Caption;
            var image = props.AppearancesSmall.Appearance.ImageValue;
            item.Image = image;
            if (!inMenu)
            {
                var style = props.DisplayStyle;
                item.DisplayStyle = image == null ? ToolStripItemDisplayStyle.Text
                    : style == ToolDisplayStyle.Default ? ToolStripItemDisplayStyle.Image : ToolStripItemDisplayStyle.ImageAndText;
            }
            item.Visible = props.Visible;
            item.Enabled = props.Enabled;
            if (item is ToolStripMenuItem menu && props.Shortcut != Shortcut.None) menu.ShortcutKeyDisplayString = TypeDescriptor.GetConverter(typeof(Keys)).ConvertToString((Keys)props.Shortcut);
        }

        internal void Click()
        {
            Manager?.RaiseToolClick(new ToolClickEventArgs(this));
        }

    }

    public class ButtonTool : ToolBase
    {
        public ButtonTool(string key) : base(key) { }

        internal override ToolStripItem CreateItem(bool inMenu)
        {
            ToolStripItem item = inMenu ? (ToolStripItem)new ToolStripMenuItem() : new ToolStripButton();
            item.Name = Key;
            item.Tag = this;
            item.Click += (s, e) => Click();
            ApplyTo(item, inMenu);
            return item;
        }
    }

    /// <summary>A tool that opens a menu of further tools.</summary>
    public class PopupMenuTool : ToolBase
    {
        /// <summary>
        /// The menu's tool collection has no toolbar owner, so adding or removing its tools starts
        /// no rebuild in this stub; the drop-down shows the change only after something else calls
        /// Rebuild. Infragistics updates the menu's tools on its own.
        /// </summary>
        public PopupMenuTool(string key) : base(key) { Tools = new ToolsCollection(null); }

        public ToolsCollection Tools { get; private set; }

        internal override ToolStripItem CreateItem(bool inMenu)
        {
            ToolStripDropDownItem item = inMenu ? (ToolStripDropDownItem)new ToolStripMenuItem() : new ToolStripDropDownButton();
            item.Name = Key;
            item.Tag = this;
            ApplyTo(item, inMenu);
            foreach (var tool in Tools)
            {
                tool.Manager = Manager;
                item.DropDownItems.Add(tool.CreateItem(true));
            }
            return item;
        }
    }

    /// <summary>A combo box on a toolbar.</summary>
    public class ComboBoxTool : ToolBase
    {
        private ToolStripComboBox _item;

        public ComboBoxTool(string key) : base(key) { }

        /// <summary>Setting it to true puts the focus in the combo box.</summary>
        public bool IsInEditMode
        {
            get { return _item != null && _item.Focused; }
            set { if (value && _item != null) _item.Focus(); }
        }

        internal override ToolStripItem CreateItem(bool inMenu)
        {
            _item = new ToolStripComboBox { Name = Key, Tag = this };
            ApplyTo(_item, inMenu);
            return _item;
        }
    }

    public class ToolEnumerator : IEnumerator<ToolBase>
    {
        private readonly IList<ToolBase> _list;
        private int _index = -1;
        internal ToolEnumerator(IList<ToolBase> list) { _list = list; }
        public ToolBase Current { get { return _list[_index]; } }
        object IEnumerator.Current { get { return Current; } }
        public bool MoveNext() { return ++_index < _list.Count; }
        public void Reset() { _index = -1; }
        public void Dispose() { }
    }

    /// <summary>Tools by key or index.</summary>
    public class ToolsCollection : IEnumerable<ToolBase>
    {
        internal readonly List<ToolBase> List = new List<ToolBase>();
        internal ToolsCollection(UltraToolbar owner) { Owner = owner; }
        internal UltraToolbar Owner { get; private set; }
        internal virtual UltraToolbarsManager Manager { get { return Owner?.Manager; } }

        public int Count { get { return List.Count; } }
        public ToolBase this[string key]
        {
            get
            {
                var tool = Find(key);
                if (tool == null) throw new ArgumentException("No tool has the key '" + key + "'.", nameof(key));
                return tool;
            }
        }

        internal ToolBase Find(string key) { return List.FirstOrDefault(t => string.Equals(t.Key, key, StringComparison.OrdinalIgnoreCase)); }
        public void AddRange(ToolBase[] tools)
        {
            foreach (var tool in tools) List.Add(tool);
            Changed();
        }

        public void Remove(ToolBase tool)
        {
            if (List.Remove(tool)) Changed();
        }

        internal virtual void Changed() { Manager?.Rebuild(); }

        public ToolEnumerator GetEnumerator() { return new ToolEnumerator(List.ToList()); }
        IEnumerator<ToolBase> IEnumerable<ToolBase>.GetEnumerator() { return GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    /// <summary>The manager's tool definitions.</summary>
    public class RootToolsCollection : ToolsCollection
    {
        private readonly UltraToolbarsManager _manager;
        internal RootToolsCollection(UltraToolbarsManager manager) : base(null) { _manager = manager; }
        internal override UltraToolbarsManager Manager { get { return _manager; } }

        internal override void Changed()
        {
            foreach (var tool in List) { tool.Manager = _manager; tool.IsRoot = true; }
            base.Changed();
        }
    }

    /// <summary>A toolbar: its tool instances and the side it is docked to.</summary>
    public class UltraToolbar
    {
        private bool _visible = true;
        private DockedPosition _dockedPosition = DockedPosition.Top;
        private string _text;

        public UltraToolbar(string key)
        {
            Key = key;
            Tools = new ToolsCollection(this);
        }

        public string Key { get; private set; }
        internal UltraToolbarsManager Manager { get; set; }
        internal ToolStrip Strip { get; set; }

        public ToolsCollection Tools { get; private set; }
        /// <summary>The tools this toolbar has of its own, as the designer adds them.</summary>
        public ToolsCollection NonInheritedTools { get { return Tools; } }

        public string Text { get { return _text ?? Key; } set { _text = value; Manager?.Rebuild(); } }
        public bool Visible { get { return _visible; } set { _visible = value; if (Strip != null) Strip.Visible = value; } }
        public DockedPosition DockedPosition { get { return _dockedPosition; } set { _dockedPosition = value; Manager?.Rebuild(); } }
        /// <summary>
        /// Stored only: Rebuild never reads the column or the row, so they have no effect on where
        /// a toolbar sits in this stub. Infragistics uses them to place each toolbar within its
        /// dock area.
        /// </summary>
        public int DockedColumn { get; set; }
        public int DockedRow { get; set; }

        private bool Vertical { get { return _dockedPosition == DockedPosition.Left || _dockedPosition == DockedPosition.Right; } }

        /// <summary>The length its tools need along the toolbar.</summary>
        public int Width { get { return Strip == null ? 0 : Vertical ? Strip.PreferredSize.Height : Strip.PreferredSize.Width; } }
        /// <summary>The toolbar's thickness across its tools.</summary>
        public int Height { get { return Strip == null ? 0 : Vertical ? Strip.PreferredSize.Width : Strip.PreferredSize.Height; } }
    }

    public class ToolbarsCollection : IEnumerable<UltraToolbar>
    {
        private readonly List<UltraToolbar> _list = new List<UltraToolbar>();
        private readonly UltraToolbarsManager _manager;
        internal ToolbarsCollection(UltraToolbarsManager manager) { _manager = manager; }

        public int Count { get { return _list.Count; } }
        public UltraToolbar this[int index] { get { return _list[index]; } }
        public UltraToolbar this[string key] { get { return _list.First(t => string.Equals(t.Key, key, StringComparison.OrdinalIgnoreCase)); } }

        public void AddRange(UltraToolbar[] toolbars)
        {
            foreach (var t in toolbars) { t.Manager = _manager; _list.Add(t); }
            _manager.Rebuild();
        }

        public IEnumerator<UltraToolbar> GetEnumerator() { return _list.ToList().GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class ToolClickEventArgs : EventArgs
    {
        public ToolClickEventArgs(ToolBase tool) { Tool = tool; }
        public ToolBase Tool { get; private set; }
    }

    public class BeforeShortcutKeyProcessedEventArgs : CancelEventArgs
    {
        public BeforeShortcutKeyProcessedEventArgs(ToolBase tool) { Tool = tool; }
        public ToolBase Tool { get; private set; }
    }

    public delegate void ToolClickEventHandler(object sender, ToolClickEventArgs e);
    public delegate void BeforeShortcutKeyProcessedEventHandler(object sender, BeforeShortcutKeyProcessedEventArgs e);

    /// <summary>
    /// Holds the toolbars and tool definitions of a form or control and shows the toolbars in
    /// DockWithinContainer. Clicks and shortcut keys raise ToolClick.
    /// </summary>
    public class UltraToolbarsManager : Component, ISupportInitialize, IMessageFilter
    {
        private Control _container;
        private readonly List<UltraToolbarsDockArea> _areas = new List<UltraToolbarsDockArea>();
        private bool _initializing, _filtering;

        public event ToolClickEventHandler ToolClick;
        /// <summary>Raised when the customize dialog closes; this manager has no such dialog, so never raised here.</summary>
        public event EventHandler AfterCustomizeDialogClosed;
        public event BeforeShortcutKeyProcessedEventHandler BeforeShortcutKeyProcessed;

        public UltraToolbarsManager()
        {
            Toolbars = new ToolbarsCollection(this);
            Tools = new RootToolsCollection(this);
        }

        public UltraToolbarsManager(IContainer container) : this()
        {
            container?.Add(this);
        }

        public ToolbarsCollection Toolbars { get; private set; }
        public RootToolsCollection Tools { get; private set; }
        public int DesignerFlags { get; set; }
        public bool LockToolbars { get; set; }
        public int ShowFullMenusDelay { get; set; }
        /// <summary>
        /// Kept but never read in this stub, so the toolbars keep the plain ToolStrip look. In
        /// Infragistics the style changes how the toolbars are drawn.
        /// </summary>
        public ToolbarStyle Style { get; set; }

        /// <summary>The control whose edges the toolbars dock to.</summary>
        public Control DockWithinContainer
        {
            get { return _container; }
            set { _container = value; Rebuild(); }
        }

        void ISupportInitialize.BeginInit() { _initializing = true; }
        void ISupportInitialize.EndInit() { _initializing = false; Rebuild(); }

        internal void Register(UltraToolbarsDockArea area)
        {
            if (!_areas.Contains(area)) _areas.Add(area);
            Rebuild();
        }

        internal void Unregister(UltraToolbarsDockArea area) { _areas.Remove(area); }

        /// <summary>Builds each toolbar's strip from its tools and puts it in place.</summary>
        internal void Rebuild()
        {
            if (_initializing) return;
            foreach (var tool in Tools) { tool.Manager = this; tool.IsRoot = true; }
            foreach (var toolbar in Toolbars)
            {
                var strip = toolbar.Strip;
                if (strip == null)
                {
                    strip = new ToolStrip { Name = toolbar.Key, CanOverflow = true };
                    toolbar.Strip = strip;
                }
                bool vertical = toolbar.DockedPosition == DockedPosition.Left || toolbar.DockedPosition == DockedPosition.Right;
                strip.SuspendLayout();
                strip.Items.Clear();
                strip.Text = toolbar.Text;
                strip.GripStyle = LockToolbars ? ToolStripGripStyle.Hidden : ToolStripGripStyle.Visible;
                strip.LayoutStyle = vertical ? ToolStripLayoutStyle.VerticalStackWithOverflow : ToolStripLayoutStyle.HorizontalStackWithOverflow;
                strip.Dock = DockOf(toolbar.DockedPosition);
                foreach (var tool in toolbar.Tools)
                {
                    tool.Manager = this;
                    tool.IsRoot = false;
                    strip.Items.Add(tool.CreateItem(false));
                }
                strip.Visible = toolbar.Visible;
                strip.ResumeLayout();
                var host = (Control)_areas.FirstOrDefault(a => a.DockedPosition == toolbar.DockedPosition) ?? _container;
                if (host != null && strip.Parent != host)
                {
                    strip.Parent?.Controls.Remove(strip);
                    host.Controls.Add(strip);
                }
                if (host is UltraToolbarsDockArea area) area.FitTo(strip);
            }
            UpdateFilter();
        }

        private static DockStyle DockOf(DockedPosition position)
        {
            switch (position)
            {
                case DockedPosition.Left: return DockStyle.Left;
                case DockedPosition.Right: return DockStyle.Right;
                case DockedPosition.Bottom: return DockStyle.Bottom;
                default: return DockStyle.Top;
            }
        }

        /// <summary>A tool's settings changed: every item of that key shows them.</summary>
        internal void OnToolChanged(string key)
        {
            foreach (var toolbar in Toolbars)
            {
                if (toolbar.Strip == null) continue;
                foreach (var item in AllItems(toolbar.Strip.Items))
                {
                    var tool = item.Tag as ToolBase;
                    if (tool != null && string.Equals(tool.Key, key, StringComparison.OrdinalIgnoreCase)) tool.ApplyTo(item, item.Owner is ToolStripDropDown);
                }
            }
            UpdateFilter();
        }

        private static IEnumerable<ToolStripItem> AllItems(ToolStripItemCollection items)
        {
            foreach (ToolStripItem item in items)
            {
                yield return item;
                if (item is ToolStripDropDownItem dd) foreach (var child in AllItems(dd.DropDownItems)) yield return child;
            }
        }

        internal void RaiseToolClick(ToolClickEventArgs e) { ToolClick?.Invoke(this, e); }

        /// <summary>Shortcut keys are watched only while some tool has one.</summary>
        private void UpdateFilter()
        {
            bool want = _container != null && Tools.Any(t => t.SharedPropsInternal.Shortcut != Shortcut.None);
            if (want && !_filtering) Application.AddMessageFilter(this);
            if (!want && _filtering) Application.RemoveMessageFilter(this);
            _filtering = want;
        }

        /// <summary>A key press in the container's form that is a tool's shortcut raises ToolClick for that tool.</summary>
        bool IMessageFilter.PreFilterMessage(ref Message m)
        {
            const int WM_KEYDOWN = 0x100, WM_SYSKEYDOWN = 0x104;
            if (m.Msg != WM_KEYDOWN && m.Msg != WM_SYSKEYDOWN || _container == null) return false;
            var target = Control.FromHandle(m.HWnd);
            var form = _container.FindForm();
            if (target == null || form == null || target.FindForm() != form || !form.ContainsFocus) return false;
            var keys = (Keys)(m.WParam.ToInt64() & 0xFFFF) | Control.ModifierKeys;
            var tool = Tools.FirstOrDefault(t => t.SharedPropsInternal.Shortcut != Shortcut.None && (Keys)t.SharedPropsInternal.Shortcut == keys);
            if (tool == null) return false;
            var e = new BeforeShortcutKeyProcessedEventArgs(tool);
            BeforeShortcutKeyProcessed?.Invoke(this, e);
            if (e.Cancel || !tool.SharedProps.Enabled) return false;
            RaiseToolClick(new ToolClickEventArgs(tool));
            return true;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && _filtering)
            {
                Application.RemoveMessageFilter(this);
                _filtering = false;
            }
            base.Dispose(disposing);
        }
    }

    /// <summary>The strip along one edge of the container that holds the toolbars docked there.</summary>
    public class UltraToolbarsDockArea : Panel
    {
        private UltraToolbarsManager _manager;
        private DockedPosition _position;

        public DockedPosition DockedPosition
        {
            get { return _position; }
            set
            {
                _position = value;
                Dock = value == DockedPosition.Left ? DockStyle.Left : value == DockedPosition.Right ? DockStyle.Right : value == DockedPosition.Bottom ? DockStyle.Bottom : DockStyle.Top;
                _manager?.Rebuild();
            }
        }

        public UltraToolbarsManager ToolbarsManager
        {
            get { return _manager; }
            set
            {
                _manager?.Unregister(this);
                _manager = value;
                _manager?.Register(this);
            }
        }

        /// <summary>Makes the area as thick as the strips it holds (none: zero).</summary>
        internal void FitTo(ToolStrip strip)
        {
            var strips = Controls.OfType<ToolStrip>().ToList();
            if (Dock == DockStyle.Left || Dock == DockStyle.Right) Width = strips.Count == 0 ? 0 : strips.Sum(s => s.PreferredSize.Width);
            else Height = strips.Count == 0 ? 0 : strips.Sum(s => s.PreferredSize.Height);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) _manager?.Unregister(this);
            base.Dispose(disposing);
        }
    }
}
