// Stand-in for the Infragistics WinForms misc controls (Infragistics.Win.Misc): button, label,
// panel and splitter, each built on the matching WinForms control. Written from the calls that
// 003, 006 and 008 make; it is not the vendor's code.
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;

namespace Infragistics.Win.Misc
{
    /// <summary>A button; its Appearance gives the image, colours and alignment it shows.</summary>
    public class UltraButton : Button
    {
        private Appearance _appearance;
        private EventHandler _handler;

        public Appearance Appearance
        {
            get { return _appearance ?? (_appearance = Look.Swap(null, new Appearance(), Handler)); }
            set { _appearance = Look.Swap(_appearance, value, Handler); }
        }

        private EventHandler Handler { get { return _handler ?? (_handler = (s, e) => Apply((Appearance)s)); } }

        private void Apply(Appearance a)
        {
            Look.Colors(this, a);
            Image = a.ImageValue;
            if (Image != null) ImageAlign = Util.Align(a.ImageHAlign, a.ImageVAlign, ContentAlignment.MiddleCenter);
            if (a.TextHAlign != HAlign.Default || a.TextVAlign != VAlign.Default) TextAlign = Util.Align(a.TextHAlign, a.TextVAlign, ContentAlignment.MiddleCenter);
            if (Image != null && !string.IsNullOrEmpty(Text)) TextImageRelation = TextImageRelation.ImageBeforeText;
        }

        public Appearance HotTrackAppearance { get; set; } = new Appearance();
        public UIElementButtonStyle ButtonStyle { get; set; }
        public Color BackColorInternal { get; set; }
        public Size ImageSize { get; set; }
        public bool ShowFocusRect { get; set; } = true;
        public bool ShowOutline { get; set; } = true;
        public bool UseAppStyling { get; set; } = true;
        public DefaultableBoolean UseHotTracking { get; set; }
        public DefaultableBoolean UseOsThemes { get; set; }
    }

    /// <summary>A label; its Appearance gives colours and text alignment.</summary>
    public class UltraLabel : Label
    {
        private Appearance _appearance;
        private EventHandler _handler;
        private UIElementBorderStyle _borderStyleInner;

        public Appearance Appearance
        {
            get { return _appearance ?? (_appearance = Look.Swap(null, new Appearance(), Handler)); }
            set { _appearance = Look.Swap(_appearance, value, Handler); }
        }

        private EventHandler Handler { get { return _handler ?? (_handler = (s, e) => Apply((Appearance)s)); } }

        private void Apply(Appearance a)
        {
            Look.Colors(this, a);
            TextAlign = Util.Align(a.TextHAlign, a.TextVAlign, ContentAlignment.TopLeft);
            if (a.ImageValue != null) Image = a.ImageValue;
        }

        /// <summary>A solid inner border draws a single line round the label.</summary>
        public UIElementBorderStyle BorderStyleInner
        {
            get { return _borderStyleInner; }
            set
            {
                _borderStyleInner = value;
                BorderStyle = value == UIElementBorderStyle.Solid ? BorderStyle.FixedSingle : BorderStyle.None;
            }
        }

    }

    /// <summary>A panel whose child controls go into its ClientArea, a panel filling it.</summary>
    public class UltraPanel : Panel
    {
        private Appearance _appearance;
        private EventHandler _handler;

        public UltraPanel()
        {
            ClientArea = new Panel { Dock = DockStyle.Fill, Name = "ClientArea" };
            Controls.Add(ClientArea);
        }

        public Panel ClientArea { get; private set; }

        /// <summary>The client area takes the panel's size at once, before docking lays it out, so anchored children keep their places.</summary>
        protected override void OnSizeChanged(EventArgs e)
        {
            ClientArea.Size = ClientSize;
            base.OnSizeChanged(e);
        }

        public Appearance Appearance
        {
            get { return _appearance ?? (_appearance = Look.Swap(null, new Appearance(), Handler)); }
            set { _appearance = Look.Swap(_appearance, value, Handler); }
        }

        private EventHandler Handler
        {
            get
            {
                return _handler ?? (_handler = (s, e) =>
                {
                    var a = (Appearance)s;
                    Look.Colors(this, a);
                    if (a.ImageValue != null) BackgroundImage = a.ImageValue;
                });
            }
        }

        public bool UseAppStyling { get; set; } = true;
    }

    /// <summary>
    /// A splitter that can be collapsed: collapsing hides the control it sizes, expanding shows
    /// it again at RestoreExtent (when set).
    /// </summary>
    public class UltraSplitter : Splitter
    {
        private bool _collapsed;

        public int RestoreExtent { get; set; }

        public bool Collapsed
        {
            get { return _collapsed; }
            set
            {
                if (_collapsed == value) return;
                _collapsed = value;
                var target = Target();
                if (target == null) return;
                if (value)
                {
                    if (Dock == DockStyle.Left || Dock == DockStyle.Right) RestoreExtent = RestoreExtent > 0 ? RestoreExtent : target.Width;
                    else RestoreExtent = RestoreExtent > 0 ? RestoreExtent : target.Height;
                    target.Visible = false;
                }
                else
                {
                    target.Visible = true;
                    if (RestoreExtent > 0)
                    {
                        if (Dock == DockStyle.Left || Dock == DockStyle.Right) target.Width = RestoreExtent;
                        else target.Height = RestoreExtent;
                    }
                }
            }
        }

        /// <summary>The control this splitter sizes: the one docked to the same side just before it.</summary>
        private Control Target()
        {
            if (Parent == null) return null;
            var controls = Parent.Controls.Cast<Control>().ToList();
            int index = controls.IndexOf(this);
            return controls.Skip(index + 1).FirstOrDefault(c => c.Dock == Dock);
        }
    }
}
