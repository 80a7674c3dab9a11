// Stand-in for DevExpress WinForms (not served by any registry): DevExpress.XtraBars. A BarManager turns its main-menu
// bar into a Windows Forms MenuStrip and its status bar into a StatusStrip (inside the matching BarDockControl, or on the
// form), built from the bars' LinksPersistInfo; PopupMenu is a ContextMenuStrip. Clicking an item raises ItemClick, a
// check item toggles and raises CheckedChanged; Caption/Enabled/Visibility/Checked set later reach every menu entry.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraEditors.Controls;

namespace DevExpress.XtraBars
{
    public enum BarItemVisibility { Always, Never, OnlyInCustomizing, OnlyInRuntime }
    [Flags] public enum BarCanDockStyle { None = 0, Floating = 1, Left = 2, Top = 4, Right = 8, Bottom = 16, Standalone = 32, All = 63 }
    public enum BarDockStyle { None, Left, Top, Right, Bottom, Standalone }
    public enum BarItemLinkAlignment { Default, Left, Right }
    public enum BarItemPaintStyle { Standard, Caption, CaptionInMenu, CaptionGlyph }
    public enum BarStaticItemSize { None, Content, Spring }

    public class ItemClickEventArgs : EventArgs
    {
        public ItemClickEventArgs(BarItem item) { Item = item; }
        public BarItem Item { get; private set; }
    }
    public delegate void ItemClickEventHandler(object sender, ItemClickEventArgs e);

    public class LinkPersistInfo
    {
        public LinkPersistInfo(BarItem item) : this(item, false) { }
        public LinkPersistInfo(BarItem item, bool beginGroup) { Item = item; BeginGroup = beginGroup; }
        public BarItem Item { get; private set; }
        public bool BeginGroup { get; set; }
    }

    public class LinksInfo : Collection<LinkPersistInfo>
    {
        public void AddRange(LinkPersistInfo[] links) { foreach (var l in links) Add(l); }
    }

    public class BarItemAppearance
    {
        public BarItemAppearance() { Normal = new AppearanceObject(); }
        public AppearanceObject Normal { get; private set; }
    }

    /// <summary>An item of a bar or menu; it keeps the Windows Forms entries that show it up to date.</summary>
    public class BarItem : Component
    {
        string caption = ""; bool enabled = true; BarItemVisibility visibility; string hint;
        internal readonly List<ToolStripItem> Views = new List<ToolStripItem>();
        public BarItem() { ItemAppearance = new BarItemAppearance(); }
        public string Name { get; set; }
        public int Id { get; set; }
        public BarManager Manager { get; set; }
        public BarItemPaintStyle PaintStyle { get; set; }
        public BarItemLinkAlignment Alignment { get; set; }
        public BarItemAppearance ItemAppearance { get; private set; }
        public string AccessibleName { get; set; }
        public string Caption { get { return caption; } set { caption = value ?? ""; Update(); } }
        public bool Enabled { get { return enabled; } set { enabled = value; Update(); } }
        public BarItemVisibility Visibility { get { return visibility; } set { visibility = value; Update(); } }
        public string Hint { get { return hint; } set { hint = value; Update(); } }
        public event ItemClickEventHandler ItemClick;

        internal virtual void OnClick() { ItemClick?.Invoke(this, new ItemClickEventArgs(this)); }

        internal virtual ToolStripItem CreateView(bool inStatusBar)
        {
            ToolStripItem v = inStatusBar ? (ToolStripItem)new ToolStripStatusLabel() : new ToolStripMenuItem();
            v.Click += (s, e) => OnClick();
            return v;
        }

        internal ToolStripItem NewView(bool inStatusBar)
        {
            var v = CreateView(inStatusBar);
            v.Disposed += (s, e) => Views.Remove(v);
            Views.Add(v);
            UpdateView(v);
            return v;
        }

        internal void Update() { foreach (var v in Views.ToArray()) UpdateView(v); }

        internal virtual void UpdateView(ToolStripItem v)
        {
            v.Text = caption;
            v.Enabled = enabled;
            v.Visible = visibility != BarItemVisibility.Never && visibility != BarItemVisibility.OnlyInCustomizing;
            v.ToolTipText = hint;
            v.Alignment = Alignment == BarItemLinkAlignment.Right ? ToolStripItemAlignment.Right : ToolStripItemAlignment.Left;
            if (ItemAppearance.Normal.Options.UseFont) v.Font = ItemAppearance.Normal.Font;
            if (ItemAppearance.Normal.Options.UseForeColor) v.ForeColor = ItemAppearance.Normal.ForeColor;
        }
    }

    public class BarButtonItem : BarItem { }

    public class BarCheckItem : BarItem
    {
        bool isChecked;
        public bool Checked
        {
            get { return isChecked; }
            set { if (isChecked == value) return; isChecked = value; Update(); CheckedChanged?.Invoke(this, new ItemClickEventArgs(this)); }
        }
        public event ItemClickEventHandler CheckedChanged;
        internal override void OnClick() { Checked = !Checked; base.OnClick(); }
        internal override void UpdateView(ToolStripItem v)
        {
            base.UpdateView(v);
            var m = v as ToolStripMenuItem;
            if (m != null) m.Checked = isChecked;
        }
    }

    public class BarStaticItem : BarItem
    {
        public BarStaticItemSize AutoSize { get; set; } = BarStaticItemSize.Content;
        public int Width { get; set; }
        public Size Size { get; set; }
        public StringAlignment TextAlignment { get; set; }
        public BorderStyles Border { get; set; }
        internal override ToolStripItem CreateView(bool inStatusBar)
        {
            ToolStripItem v = inStatusBar ? new ToolStripStatusLabel() : new ToolStripLabel();
            v.Click += (s, e) => OnClick();
            return v;
        }
        internal override void UpdateView(ToolStripItem v)
        {
            base.UpdateView(v);
            var label = v as ToolStripStatusLabel;
            if (label != null) label.Spring = AutoSize == BarStaticItemSize.Spring;
            v.AutoSize = AutoSize != BarStaticItemSize.None || Width <= 0;
            if (!v.AutoSize) v.Width = Width;
            v.TextAlign = TextAlignment == StringAlignment.Far ? ContentAlignment.MiddleRight : TextAlignment == StringAlignment.Center ? ContentAlignment.MiddleCenter : ContentAlignment.MiddleLeft;
        }
    }

    public class BarSubItem : BarItem
    {
        public BarSubItem() { LinksPersistInfo = new LinksInfo(); }
        public LinksInfo LinksPersistInfo { get; private set; }
        internal override ToolStripItem CreateView(bool inStatusBar)
        {
            var m = new ToolStripMenuItem();
            m.Click += (s, e) => OnClick();
            BarManager.AddLinks(m.DropDownItems, LinksPersistInfo, false);
            return m;
        }
    }

    public class BarOptions
    {
        public bool AllowQuickCustomization { get; set; } = true;
        public bool DisableCustomization { get; set; }
        public bool MultiLine { get; set; }
        public bool UseWholeRow { get; set; }
        public bool DrawDragBorder { get; set; } = true;
    }

    public class Bar
    {
        public Bar() { LinksPersistInfo = new LinksInfo(); OptionsBar = new BarOptions(); }
        public string BarName { get; set; }
        public string Text { get; set; }
        public BarCanDockStyle CanDockStyle { get; set; }
        public BarDockStyle DockStyle { get; set; }
        public int DockCol { get; set; }
        public int DockRow { get; set; }
        public Point FloatLocation { get; set; }
        public LinksInfo LinksPersistInfo { get; private set; }
        public BarOptions OptionsBar { get; private set; }
        internal ToolStrip Strip;
    }

    public class Bars : Collection<Bar>
    {
        public void AddRange(Bar[] bars) { foreach (var b in bars) Add(b); }
    }

    public class BarItems : Collection<BarItem>
    {
        public void AddRange(BarItem[] items) { foreach (var i in items) Add(i); }
    }

    public class BarDockControl : Panel
    {
        public BarManager Manager { get; set; }
    }

    public class BarManager : Component, ISupportInitialize
    {
        bool initializing;
        public BarManager() { Bars = new Bars(); Items = new BarItems(); DockControls = new List<BarDockControl>(); }
        public BarManager(IContainer container) : this() { container?.Add(this); }
        public Bars Bars { get; private set; }
        public BarItems Items { get; private set; }
        public List<BarDockControl> DockControls { get; private set; }
        public Control Form { get; set; }
        public Bar MainMenu { get; set; }
        public Bar StatusBar { get; set; }
        public int MaxItemId { get; set; }
        public bool AllowCustomization { get; set; }
        public bool AllowMoveBarOnToolbar { get; set; }
        public bool AllowQuickCustomization { get; set; }
        public bool AllowShowToolbarsPopup { get; set; }

        public void BeginInit() { initializing = true; }
        public void EndInit() { initializing = false; Build(); }

        internal static void AddLinks(ToolStripItemCollection target, LinksInfo links, bool inStatusBar)
        {
            foreach (var link in links)
            {
                if (link.Item == null) continue;
                var view = link.Item.NewView(inStatusBar);
                if (link.BeginGroup && target.Count > 0)
                {
                    // A group's separator shows while its first item does.
                    var separator = new ToolStripSeparator { Available = view.Available };
                    view.AvailableChanged += (s, e) => separator.Available = view.Available;
                    target.Add(separator);
                }
                target.Add(view);
            }
        }

        /// <summary>Makes a strip for each bar and docks it in the form.</summary>
        void Build()
        {
            if (initializing || Form == null) return;
            foreach (var bar in Bars)
            {
                if (bar.Strip != null) { bar.Strip.Dispose(); bar.Strip = null; }
                bool status = bar == StatusBar || (bar != MainMenu && bar.DockStyle == BarDockStyle.Bottom);
                ToolStrip strip = status ? new StatusStrip { SizingGrip = false } : bar == MainMenu ? new MenuStrip() : new ToolStrip();
                strip.Text = bar.Text;
                AddLinks(strip.Items, bar.LinksPersistInfo, status);
                bar.Strip = strip;
                DockStyle side = bar.DockStyle == BarDockStyle.Bottom ? DockStyle.Bottom : bar.DockStyle == BarDockStyle.Left ? DockStyle.Left
                    : bar.DockStyle == BarDockStyle.Right ? DockStyle.Right : DockStyle.Top;
                var host = DockControls.FirstOrDefault(d => d.Dock == side);
                if (host != null)
                {
                    strip.Dock = DockStyle.Fill;
                    host.Controls.Add(strip);
                    host.Height = strip.PreferredSize.Height;
                }
                else
                {
                    strip.Dock = side;
                    Form.Controls.Add(strip);
                }
                var form = Form as Form;
                if (bar == MainMenu && form != null) form.MainMenuStrip = (MenuStrip)strip;
            }
        }
    }

    public class PopupMenu : Component, ISupportInitialize
    {
        ContextMenuStrip menu;
        public PopupMenu() { LinksPersistInfo = new LinksInfo(); }
        public PopupMenu(IContainer container) : this() { container?.Add(this); }
        public LinksInfo LinksPersistInfo { get; private set; }
        public BarManager Manager { get; set; }
        public string Name { get; set; }
        internal void ShowPopup(Point screenPoint)
        {
            if (menu != null) menu.Dispose();
            menu = new ContextMenuStrip();
            BarManager.AddLinks(menu.Items, LinksPersistInfo, false);
            menu.Show(screenPoint);
        }
        public void BeginInit() { }
        public void EndInit() { }
    }
}
