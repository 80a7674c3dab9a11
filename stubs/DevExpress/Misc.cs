// Stand-in for DevExpress WinForms (not served by any registry): DevExpress.XtraTab (a TabControl whose pages can be
// hidden), DevExpress.XtraLayout (a panel that labels its controls with their layout items' text),
// DevExpress.XtraSplashScreen (shows and closes a wait form), DevExpress.XtraVerticalGrid (a grid that shows its data
// source one field a row), and the layout save/restore of these and of DevExpress.XtraTreeList and XtraPivotGrid.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml;
using DevExpress.Utils;

namespace DevExpress.XtraTab
{
    /// <summary>All pages, hidden ones too; the TabControl itself holds only the visible ones.</summary>
    public class XtraTabPageCollection : IEnumerable<XtraTabPage>
    {
        readonly XtraTabControl owner;
        readonly List<XtraTabPage> pages = new List<XtraTabPage>();
        internal XtraTabPageCollection(XtraTabControl owner) { this.owner = owner; }
        public XtraTabPage this[int index] { get { return pages[index]; } }
        public int Count { get { return pages.Count; } }
        public int IndexOf(XtraTabPage page) { return pages.IndexOf(page); }
        public void Add(XtraTabPage page) { page.Owner = owner; pages.Add(page); owner.Sync(); }
        public void AddRange(XtraTabPage[] pages) { foreach (var p in pages) Add(p); }
        public void Remove(XtraTabPage page) { pages.Remove(page); page.Owner = null; owner.Sync(); }
        public IEnumerator<XtraTabPage> GetEnumerator() { return pages.GetEnumerator(); }
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() { return pages.GetEnumerator(); }
    }

    public class XtraTabControl : TabControl, ISupportInitialize
    {
        public XtraTabControl() { TabPages = new XtraTabPageCollection(this); }
        public new XtraTabPageCollection TabPages { get; private set; }
        XtraTabPage pendingSelection;
        public XtraTabPage SelectedTabPage
        {
            get { return SelectedTab as XtraTabPage; }
            set { pendingSelection = value; if (value != null && base.TabPages.Contains(value)) SelectedTab = value; }
        }

        internal void Sync()
        {
            var visible = TabPages.Where(p => p.PageVisible).ToList();
            foreach (TabPage p in base.TabPages.Cast<TabPage>().ToList())
                if (!visible.Contains(p)) base.TabPages.Remove(p);
            for (int i = 0; i < visible.Count; i++)
            {
                if (i < base.TabPages.Count && base.TabPages[i] == visible[i]) continue;
                if (base.TabPages.Contains(visible[i])) base.TabPages.Remove(visible[i]);
                base.TabPages.Insert(i, visible[i]);
            }
            if (pendingSelection != null && base.TabPages.Contains(pendingSelection)) SelectedTab = pendingSelection;
        }

        public void BeginInit() { }
        public void EndInit() { }
    }

    public class XtraTabPage : TabPage
    {
        bool pageVisible = true;
        internal XtraTabControl Owner;
        public bool PageVisible { get { return pageVisible; } set { pageVisible = value; Owner?.Sync(); } }
    }
}

namespace DevExpress.XtraLayout.Utils
{
    public struct Padding
    {
        public Padding(int left, int right, int top, int bottom) : this() { Left = left; Right = right; Top = top; Bottom = bottom; }
        public int Left { get; set; }
        public int Right { get; set; }
        public int Top { get; set; }
        public int Bottom { get; set; }
    }
}

namespace DevExpress.XtraLayout
{
    public enum SizeConstraintsType { Default, SupportHorzAlignment, Custom }

    public class OptionsItemText { public int TextToControlDistance { get; set; } }
    public class OptionsCustomizationForm { public Rectangle DesignTimeCustomizationFormPositionAndSize { get; set; } }

    public class BaseLayoutItem : Component, ISupportInitialize
    {
        public BaseLayoutItem() { TextVisible = true; Text = ""; }
        public string Name { get; set; }
        public string Text { get; set; }
        public string CustomizationFormText { get; set; }
        public bool TextVisible { get; set; }
        public Point Location { get; set; }
        public Size Size { get; set; }
        public Utils.Padding Padding { get; set; }
        public void BeginInit() { }
        public void EndInit() { }
    }

    public class LayoutControlItem : BaseLayoutItem
    {
        public Control Control { get; set; }
        public Size MinSize { get; set; }
        public Size TextSize { get; set; }
        public SizeConstraintsType SizeConstraintsType { get; set; }
        internal Label Caption;
    }

    public class LayoutItemCollection : Collection<BaseLayoutItem>
    {
        public void AddRange(BaseLayoutItem[] items) { foreach (var i in items) Add(i); }
    }

    public class LayoutControlGroup : BaseLayoutItem, ISupportInitialize
    {
        public LayoutControlGroup() { Items = new LayoutItemCollection(); OptionsItemText = new OptionsItemText(); }
        public LayoutItemCollection Items { get; private set; }
        public bool AllowDrawBackground { get; set; }
        public bool GroupBordersVisible { get; set; }
        public OptionsItemText OptionsItemText { get; private set; }
        internal IEnumerable<LayoutControlItem> AllItems()
        {
            foreach (var i in Items)
            {
                if (i is LayoutControlItem) yield return (LayoutControlItem)i;
                var g = i as LayoutControlGroup;
                if (g != null) foreach (var x in g.AllItems()) yield return x;
            }
        }
    }

    /// <summary>A panel: each control of a layout item gets a label with the item's text at its left, and stretches with the panel.</summary>
    public class LayoutControl : Panel, ISupportInitialize
    {
        public LayoutControl() { OptionsCustomizationForm = new OptionsCustomizationForm(); Appearance = new BaseAppearanceCollection(); }
        public BaseAppearanceCollection Appearance { get; private set; }
        public LayoutControlGroup Root { get; set; }
        public bool AllowCustomization { get; set; }
        public OptionsCustomizationForm OptionsCustomizationForm { get; private set; }
        public void BeginInit() { }
        public void EndInit() { Arrange(); }

        void Arrange()
        {
            if (Root == null) return;
            foreach (var item in Root.AllItems())
            {
                if (item.Control == null) continue;
                item.Control.Anchor = AnchorStyles.Left | AnchorStyles.Top | AnchorStyles.Right;
                if (item.Caption == null) { item.Caption = new Label { AutoSize = true }; Controls.Add(item.Caption); }
                item.Caption.Text = item.Text;
                item.Caption.Visible = item.TextVisible && !string.IsNullOrEmpty(item.Text);
                item.Caption.Location = new Point(item.Location.X + item.Padding.Left, item.Control.Top + 3);
                if (item.Caption.Visible && item.Caption.Right + 2 > item.Control.Left)
                {
                    int right = item.Control.Right;
                    item.Control.Left = item.Caption.Right + 2;
                    item.Control.Width = Math.Max(20, right - item.Control.Left);
                }
            }
        }

        public void SaveLayoutToStream(Stream stream)
        {
            LayoutStream.Save(stream, "LayoutControl", w =>
            {
                if (Root == null) return;
                foreach (var item in Root.AllItems())
                {
                    w.WriteStartElement("Item");
                    w.WriteAttributeString("name", item.Name);
                    w.WriteAttributeString("text", item.Text);
                    w.WriteAttributeString("textVisible", item.TextVisible.ToString());
                    w.WriteAttributeString("bounds", item.Control == null ? "" : new RectangleConverter().ConvertToInvariantString(item.Control.Bounds));
                    w.WriteEndElement();
                }
            });
        }

        public void RestoreLayoutFromStream(Stream stream)
        {
            var root = LayoutStream.Load(stream);
            if (Root == null) return;
            foreach (XmlElement e in root.SelectNodes("Item"))
            {
                var item = Root.AllItems().FirstOrDefault(i => (i.Name ?? "") == e.GetAttribute("name"));
                if (item == null) continue;
                item.Text = e.GetAttribute("text");
                item.TextVisible = bool.Parse(e.GetAttribute("textVisible"));
                if (item.Control != null && e.GetAttribute("bounds").Length > 0)
                    item.Control.Bounds = (Rectangle)new RectangleConverter().ConvertFromInvariantString(e.GetAttribute("bounds"));
            }
            Arrange();
        }
    }
}

namespace DevExpress.XtraSplashScreen
{
    public enum SplashFormStartPosition { Default, Manual }

    /// <summary>Shows a wait form of the given type over its parent form and closes it again.</summary>
    public class SplashScreenManager : Component
    {
        readonly Form parent; readonly Type formType; readonly SplashFormStartPosition position; readonly Point location;
        Form waitForm;
        public SplashScreenManager(Form parentForm, Type splashFormType, bool useFadeIn, bool useFadeOut)
            : this(parentForm, splashFormType, useFadeIn, useFadeOut, SplashFormStartPosition.Default, Point.Empty) { }
        public SplashScreenManager(Form parentForm, Type splashFormType, bool useFadeIn, bool useFadeOut, SplashFormStartPosition startPos, Point location)
        { parent = parentForm; formType = splashFormType; position = startPos; this.location = location; }
        public int ClosingDelay { get; set; }
        public bool IsSplashFormVisible { get { return waitForm != null && !waitForm.IsDisposed && waitForm.Visible; } }

        public void ShowWaitForm()
        {
            if (IsSplashFormVisible) return;
            waitForm = (Form)Activator.CreateInstance(formType);
            waitForm.ShowInTaskbar = false;
            waitForm.TopMost = true;
            if (position == SplashFormStartPosition.Manual) { waitForm.StartPosition = FormStartPosition.Manual; waitForm.Location = location; }
            else if (parent != null && parent.Visible)
            {
                waitForm.StartPosition = FormStartPosition.Manual;
                waitForm.Location = new Point(parent.Left + (parent.Width - waitForm.Width) / 2, parent.Top + (parent.Height - waitForm.Height) / 2);
            }
            else waitForm.StartPosition = FormStartPosition.CenterScreen;
            waitForm.Show();
            waitForm.Refresh();
        }

        public void CloseWaitForm()
        {
            if (waitForm == null) return;
            if (!waitForm.IsDisposed) waitForm.Close();
            waitForm = null;
        }

        public void SetWaitFormDescription(string description) { CallOnForm("SetDescription", description); }

        void CallOnForm(string method, string text)
        {
            if (waitForm == null || waitForm.IsDisposed) return;
            var m = waitForm.GetType().GetMethod(method, new[] { typeof(string) });
            if (m != null) m.Invoke(waitForm, new object[] { text });
            waitForm.Refresh();
        }
    }
}

namespace DevExpress.XtraTreeList
{
    /// <summary>Only its layout persistence is used: it saves and restores its bounds and visibility.</summary>
    public class TreeList : TreeView, ISupportInitialize
    {
        public void SaveLayoutToStream(Stream stream) { SaveLayoutToStream(stream, OptionsLayoutBase.FullLayout); }
        public void SaveLayoutToStream(Stream stream, OptionsLayoutBase options) { ControlLayout.Save(this, stream); }
        public void RestoreLayoutFromStream(Stream stream) { RestoreLayoutFromStream(stream, OptionsLayoutBase.FullLayout); }
        public void RestoreLayoutFromStream(Stream stream, OptionsLayoutBase options) { ControlLayout.Restore(this, stream); }
        public void BeginInit() { }
        public void EndInit() { }
    }
}

namespace DevExpress.XtraPivotGrid
{
    /// <summary>Only its layout persistence is used: it saves and restores its bounds and visibility.</summary>
    public class PivotGridControl : Control, ISupportInitialize
    {
        public void SaveLayoutToStream(Stream stream) { SaveLayoutToStream(stream, OptionsLayoutBase.FullLayout); }
        public void SaveLayoutToStream(Stream stream, OptionsLayoutBase options) { ControlLayout.Save(this, stream); }
        public void RestoreLayoutFromStream(Stream stream) { RestoreLayoutFromStream(stream, OptionsLayoutBase.FullLayout); }
        public void RestoreLayoutFromStream(Stream stream, OptionsLayoutBase options) { ControlLayout.Restore(this, stream); }
        public void BeginInit() { }
        public void EndInit() { }
    }
}

namespace DevExpress.XtraVerticalGrid
{
    /// <summary>Shows its DataSource turned on its side: one row per field, one column per record.</summary>
    public class VGridControl : UserControl, ISupportInitialize
    {
        readonly DataGridView grid = new DataGridView
        {
            Dock = DockStyle.Fill, ReadOnly = true, AllowUserToAddRows = false, AllowUserToDeleteRows = false, RowHeadersVisible = false,
            BackgroundColor = System.Drawing.SystemColors.Window, AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells,
        };
        object dataSource;
        public VGridControl() { Controls.Add(grid); }
        public object DataSource
        {
            get { return dataSource; }
            set
            {
                dataSource = value;
                var table = new System.Data.DataTable();
                table.Columns.Add("Field");
                var list = value == null ? null : ListBindingHelper.GetList(value) as System.Collections.IList;
                var props = value == null ? new PropertyDescriptorCollection(null) : ListBindingHelper.GetListItemProperties(value);
                int records = list?.Count ?? 0;
                for (int r = 0; r < records; r++) table.Columns.Add("Record " + (r + 1));
                foreach (PropertyDescriptor p in props)
                {
                    var row = table.NewRow();
                    row[0] = p.Name;
                    for (int r = 0; r < records; r++) row[r + 1] = Convert.ToString(p.GetValue(list[r]));
                    table.Rows.Add(row);
                }
                grid.DataSource = table;
            }
        }
        public void SaveLayoutToStream(Stream stream) { SaveLayoutToStream(stream, OptionsLayoutBase.FullLayout); }
        public void SaveLayoutToStream(Stream stream, OptionsLayoutBase options) { ControlLayout.Save(this, stream); }
        public void RestoreLayoutFromStream(Stream stream) { RestoreLayoutFromStream(stream, OptionsLayoutBase.FullLayout); }
        public void RestoreLayoutFromStream(Stream stream, OptionsLayoutBase options) { ControlLayout.Restore(this, stream); }
        public void BeginInit() { }
        public void EndInit() { }
    }
}

namespace DevExpress.Utils
{
    internal static class ControlLayout
    {
        internal static void Save(Control c, Stream stream)
        {
            LayoutStream.Save(stream, c.GetType().Name, w =>
            {
                w.WriteStartElement("Control");
                w.WriteAttributeString("bounds", new RectangleConverter().ConvertToInvariantString(c.Bounds));
                w.WriteAttributeString("visible", c.Visible.ToString());
                w.WriteEndElement();
            });
        }

        internal static void Restore(Control c, Stream stream)
        {
            var e = LayoutStream.Load(stream).SelectSingleNode("Control") as XmlElement;
            if (e == null) return;
            c.Bounds = (Rectangle)new RectangleConverter().ConvertFromInvariantString(e.GetAttribute("bounds"));
            c.Visible = bool.Parse(e.GetAttribute("visible"));
        }
    }
}
