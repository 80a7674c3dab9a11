// Stand-in for DevExpress WinForms (not served by any registry): DevExpress.XtraGrid (GridControl, GridColumn, summary
// items), XtraGrid.Views.Base/Grid/Layout/Grid.ViewInfo (BaseView, ColumnView, GridView, LayoutView, GridHitInfo and the
// event arguments). GridControl hosts a Windows Forms DataGridView that shows the DataSource rows through the columns
// of its view; a row handle is the DataGridView row index. Layouts are saved to and restored from a stream as XML.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml;
using DevExpress.Data;
using DevExpress.LookAndFeel;
using DevExpress.Utils;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraGrid.Views.Grid.ViewInfo;

namespace DevExpress.XtraGrid
{
    public class GridSummaryItem
    {
        // The views show no footer, so a summary is only kept.
        internal readonly SummaryItemType SummaryType;
        public GridSummaryItem(SummaryItemType type) { SummaryType = type; }
    }

    public class GridColumnSummaryItem : GridSummaryItem
    {
        public GridColumnSummaryItem(SummaryItemType type) : base(type) { }
    }

    public class GridColumnSummaryItemCollection : Collection<GridSummaryItem>
    {
        public void AddRange(GridSummaryItem[] items) { foreach (var i in items) Add(i); }
    }

    public class ViewRepositoryCollection : Collection<BaseView>
    {
        public void AddRange(BaseView[] views) { foreach (var v in views) Add(v); }
    }

    public class EmbeddedNavigator
    {
        public Padding Margin { get; set; }
    }

    /// <summary>Hosts a DataGridView; its MainView decides the columns, the DataSource gives the rows.</summary>
    public class GridControl : UserControl, ISupportInitialize
    {
        public const int InvalidRowHandle = -2147483648;
        internal readonly DataGridView Grid;
        internal readonly Panel FilterPanel;
        BaseView mainView; object dataSource; ToolTipController toolTip;

        public GridControl()
        {
            Grid = new DataGridView
            {
                Dock = DockStyle.Fill, AutoGenerateColumns = false, AllowUserToAddRows = false, AllowUserToDeleteRows = false,
                SelectionMode = DataGridViewSelectionMode.FullRowSelect, MultiSelect = false, RowHeadersWidth = 20,
                BackgroundColor = SystemColors.Window, BorderStyle = BorderStyle.None,
            };
            FilterPanel = new Panel { Dock = DockStyle.Top, Height = 22, Visible = false };
            Controls.Add(Grid);
            Controls.Add(FilterPanel);
            Grid.Click += (s, e) => OnClick(e);
            Grid.DoubleClick += (s, e) => OnDoubleClick(e);
            Grid.MouseDown += (s, e) => OnMouseDown(e);
            Grid.MouseUp += (s, e) => OnMouseUp(e);
            Grid.KeyDown += (s, e) => OnKeyDown(e);
            Grid.DataError += (s, e) => e.ThrowException = false;
            ViewCollection = new ViewRepositoryCollection();
            RepositoryItems = new RepositoryItemCollection();
            EmbeddedNavigator = new EmbeddedNavigator();
            LookAndFeel = new UserLookAndFeel(this);
        }

        public BaseView MainView
        {
            get { return mainView; }
            set { mainView = value; if (value != null) { value.GridControl = this; value.Bind(); } }
        }
        public BaseView FocusedView { get { return mainView; } }
        public ViewRepositoryCollection ViewCollection { get; private set; }
        public RepositoryItemCollection RepositoryItems { get; private set; }
        public EmbeddedNavigator EmbeddedNavigator { get; private set; }
        public UserLookAndFeel LookAndFeel { get; private set; }
        public object MenuManager { get; set; }

        public object DataSource
        {
            get { return dataSource; }
            set { dataSource = value; mainView?.Bind(); }
        }

        public ToolTipController ToolTipController
        {
            get { return toolTip; }
            set { toolTip = value; value?.Attach(this, Grid); }
        }

        public void BeginInit() { }
        public void EndInit() { mainView?.Bind(); }
    }
}

namespace DevExpress.XtraGrid.Columns
{
    public enum AutoFilterCondition { Default, Like, Equals, Contains }

    public class OptionsColumn
    {
        public bool AllowEdit { get; set; } = true;
        public bool AllowFocus { get; set; } = true;
        public bool AllowGroup { get; set; } = true;
        public bool AllowIncrementalSearch { get; set; } = true;
        public bool AllowMove { get; set; } = true;
        public bool AllowShowHide { get; set; } = true;
        public bool AllowSize { get; set; } = true;
        public bool AllowSort { get; set; } = true;
        public bool ShowCaption { get; set; } = true;
        public bool ShowInCustomizationForm { get; set; } = true;
        public bool TabStop { get; set; } = true;
    }

    public class OptionsColumnFilter
    {
        public AutoFilterCondition AutoFilterCondition { get; set; }
    }

    public class GridColumn : Component
    {
        string caption = "", fieldName = ""; int visibleIndex = -1, width = 75, groupIndex = -1; RepositoryItem columnEdit;
        internal ColumnView View;
        public GridColumn()
        {
            OptionsColumn = new OptionsColumn(); OptionsFilter = new OptionsColumnFilter();
            Summary = new GridColumnSummaryItemCollection();
            AppearanceCell = new AppearanceObject();
        }
        public string Name { get; set; }
        public string Caption { get { return caption; } set { caption = value ?? ""; Changed(); } }
        public string CustomizationCaption { get; set; }
        public string FieldName { get { return fieldName; } set { fieldName = value ?? ""; Changed(); } }
        public bool Visible
        {
            get { return visibleIndex >= 0; }
            set { if (value == Visible) return; visibleIndex = value ? (View?.Columns.Count(c => c.Visible) ?? 0) : -1; Changed(); }
        }
        public int VisibleIndex { get { return visibleIndex; } set { visibleIndex = value; Changed(); } }
        public int Width { get { return width; } set { width = value; Changed(); } }
        public int MinWidth { get; set; }
        public int MaxWidth { get; set; }
        internal int GroupIndex { get { return groupIndex; } set { groupIndex = value; Changed(); } }
        public void Group() { if (groupIndex < 0) GroupIndex = View?.Columns.Max(c => c.GroupIndex) + 1 ?? 0; }
        public RepositoryItem ColumnEdit { get { return columnEdit; } set { columnEdit = value; Changed(); } }
        public OptionsColumn OptionsColumn { get; private set; }
        public OptionsColumnFilter OptionsFilter { get; private set; }
        public GridColumnSummaryItemCollection Summary { get; private set; }
        public AppearanceObject AppearanceCell { get; private set; }
        void Changed() { View?.Bind(); }
        public override string ToString() { return caption.Length > 0 ? caption : fieldName; }
    }

    public class GridColumnCollection : Collection<GridColumn>
    {
        readonly ColumnView view;
        internal GridColumnCollection(ColumnView view) { this.view = view; }
        public void AddRange(GridColumn[] columns) { foreach (var c in columns) Add(c); }
        protected override void InsertItem(int index, GridColumn item) { item.View = view; base.InsertItem(index, item); view.Bind(); }
        protected override void RemoveItem(int index) { this[index].View = null; base.RemoveItem(index); view.Bind(); }
        protected override void ClearItems() { foreach (var c in this) c.View = null; base.ClearItems(); view.Bind(); }
    }
}

namespace DevExpress.XtraGrid.Views.Base
{
    public enum GridAnimationType { Default, AnimateAllContent, AnimateFocusedItem, NeverAnimate }

    public class FocusedRowChangedEventArgs : EventArgs
    {
        public FocusedRowChangedEventArgs(int focusedRowHandle) { FocusedRowHandle = focusedRowHandle; }
        public int FocusedRowHandle { get; private set; }
    }
    public delegate void FocusedRowChangedEventHandler(object sender, FocusedRowChangedEventArgs e);

    public class RowCellCustomDrawEventArgs : EventArgs
    {
        internal RowCellCustomDrawEventArgs(int rowHandle, GridColumn column, AppearanceObject appearance) { RowHandle = rowHandle; Column = column; Appearance = appearance; }
        public int RowHandle { get; private set; }
        public GridColumn Column { get; private set; }
        public AppearanceObject Appearance { get; private set; }
    }
    public delegate void RowCellCustomDrawEventHandler(object sender, RowCellCustomDrawEventArgs e);

    public class GridViewAppearances : BaseAppearanceCollection
    {
        public AppearanceObject Empty { get { return Get("Empty"); } }
        public AppearanceObject Row { get { return Get("Row"); } }
        public AppearanceObject EvenRow { get { return Get("EvenRow"); } }
        public AppearanceObject OddRow { get { return Get("OddRow"); } }
        public AppearanceObject FocusedRow { get { return Get("FocusedRow"); } }
        public AppearanceObject FocusedCell { get { return Get("FocusedCell"); } }
        public AppearanceObject HeaderPanel { get { return Get("HeaderPanel"); } }
    }

    public abstract class BaseView : Component, ISupportInitialize
    {
        internal bool Initializing;
        public GridControl GridControl { get; set; }
        public string Name { get; set; }
        public object Tag { get; set; }
        internal abstract void Bind();
        public void BeginInit() { Initializing = true; }
        public void EndInit() { Initializing = false; Bind(); }
    }

    /// <summary>Fills the DataGridView of its GridControl with its columns and answers for the rows by handle.</summary>
    public abstract class ColumnView : BaseView
    {
        readonly GridViewAppearances appearance = new GridViewAppearances();
        int focusedRow = GridControl.InvalidRowHandle; GridControl boundTo; bool binding;

        protected ColumnView()
        {
            Columns = new GridColumnCollection(this);
            appearance.Changed += (s, e) => Bind();
        }
        public GridColumnCollection Columns { get; private set; }
        public GridViewAppearances Appearance { get { return appearance; } }
        public event FocusedRowChangedEventHandler FocusedRowChanged;
        public event EventHandler DoubleClick;
        public event EventHandler Click;
        internal DataGridView Grid { get { return GridControl?.Grid; } }

        internal virtual void ApplyOptions(DataGridView g) { }

        internal override void Bind()
        {
            var gc = GridControl;
            if (gc == null || Initializing || binding || gc.MainView != this) return;
            int keep = FocusedRowHandle;
            binding = true;
            try
            {
                var g = gc.Grid;
                if (boundTo != gc) { Hook(gc); boundTo = gc; }
                if (Columns.Count == 0 && gc.DataSource != null) PopulateColumns();
                g.DataSource = null;
                g.Columns.Clear();
                foreach (GridColumn c in Columns.Where(c => c.Visible && c.GroupIndex < 0).OrderBy(c => c.VisibleIndex))
                {
                    DataGridViewColumn dc;
                    if (c.ColumnEdit is RepositoryItemCheckEdit) dc = new DataGridViewCheckBoxColumn();
                    else if (c.ColumnEdit is RepositoryItemPictureEdit || c.ColumnEdit is RepositoryItemImageEdit)
                        dc = new DataGridViewImageColumn { ImageLayout = DataGridViewImageCellLayout.Zoom, DefaultCellStyle = { NullValue = null } };
                    else dc = new DataGridViewTextBoxColumn();
                    dc.Tag = c; dc.Name = c.Name ?? c.FieldName; dc.DataPropertyName = c.FieldName; dc.HeaderText = c.OptionsColumn.ShowCaption ? c.ToString() : "";
                    dc.Width = Math.Max(c.Width, Math.Max(c.MinWidth, 5));
                    if (c.MinWidth > 2) dc.MinimumWidth = c.MinWidth;
                    dc.ReadOnly = !c.OptionsColumn.AllowEdit;
                    dc.SortMode = c.OptionsColumn.AllowSort ? DataGridViewColumnSortMode.Automatic : DataGridViewColumnSortMode.NotSortable;
                    dc.Resizable = c.OptionsColumn.AllowSize ? DataGridViewTriState.True : DataGridViewTriState.False;
                    if (c.AppearanceCell.Options.UseBackColor) dc.DefaultCellStyle.BackColor = c.AppearanceCell.BackColor;
                    if (c.AppearanceCell.Options.UseForeColor) dc.DefaultCellStyle.ForeColor = c.AppearanceCell.ForeColor;
                    g.Columns.Add(dc);
                }
                if (g.Columns.Count > 0) g.Columns[g.Columns.Count - 1].AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
                if (appearance.Row.Options.UseFont) g.DefaultCellStyle.Font = appearance.Row.Font;
                if (appearance.HeaderPanel.Options.UseFont) g.ColumnHeadersDefaultCellStyle.Font = appearance.HeaderPanel.Font;
                ApplyOptions(g);
                g.DataSource = gc.DataSource;
                SortByGroups();
                if (keep >= 0 && keep < g.Rows.Count) FocusedRowHandle = keep;
                RaiseFocusedRowChanged();
                BuildFilterRow();
            }
            finally { binding = false; }
        }

        /// <summary>Grouped columns are not shown; their rows are kept together by sorting on them.</summary>
        void SortByGroups()
        {
            var gc = GridControl;
            var view = gc.DataSource == null ? null : ListBindingHelper.GetList(gc.DataSource, "") as DataView;
            var groups = Columns.Where(c => c.GroupIndex >= 0 && view != null && view.Table.Columns.Contains(c.FieldName)).OrderBy(c => c.GroupIndex).ToList();
            if (groups.Count > 0) view.Sort = string.Join(", ", groups.Select(c => "[" + c.FieldName + "]").ToArray());
        }

        void PopulateColumns()
        {
            var gc = GridControl;
            int i = 0;
            foreach (PropertyDescriptor p in ListBindingHelper.GetListItemProperties(gc.DataSource, "", null))
                Columns.Add(new GridColumn { FieldName = p.Name, Name = "col" + p.Name, Caption = p.Name, VisibleIndex = i++ });
        }

        void Hook(GridControl gc)
        {
            var g = gc.Grid;
            // While the DataGridView rebinds it drops its current cell for a moment; that is not a focus change.
            g.CurrentCellChanged += (s, e) => { if (!binding && gc.MainView == this && (g.CurrentCell != null || g.Rows.Count == 0)) RaiseFocusedRowChanged(); };
            g.DoubleClick += (s, e) => { if (gc.MainView == this) DoubleClick?.Invoke(this, e); };
            g.Click += (s, e) => { if (gc.MainView == this) Click?.Invoke(this, e); };
            g.CellDoubleClick += (s, e) => { if (gc.MainView == this) CellEdit(e.RowIndex, e.ColumnIndex)?.RaiseDoubleClick(this); };
            g.CurrentCellDirtyStateChanged += (s, e) => { if (g.CurrentCell is DataGridViewCheckBoxCell) g.CommitEdit(DataGridViewDataErrorContexts.Commit); };
            g.CellFormatting += (s, e) => { if (gc.MainView == this) FormatCell(e); };
            g.CellPainting += (s, e) => { if (gc.MainView == this) PaintCell(e); };
            g.ColumnWidthChanged += (s, e) => PlaceFilterBoxes();
            g.Scroll += (s, e) => PlaceFilterBoxes();
        }

        internal GridColumn ColumnAt(int columnIndex)
        {
            var g = Grid;
            return g != null && columnIndex >= 0 && columnIndex < g.Columns.Count ? g.Columns[columnIndex].Tag as GridColumn : null;
        }

        internal virtual RepositoryItem CellEdit(int rowHandle, int columnIndex)
        {
            return rowHandle < 0 ? null : ColumnAt(columnIndex)?.ColumnEdit;
        }

        void FormatCell(DataGridViewCellFormattingEventArgs e)
        {
            if (e.ColumnIndex >= 0 && Grid.Columns[e.ColumnIndex] is DataGridViewImageColumn)
            {
                // A picture cell shows an Image or image bytes; any other value shows nothing.
                var bytes = e.Value as byte[];
                try { e.Value = bytes != null && bytes.Length > 0 ? Image.FromStream(new MemoryStream(bytes)) : e.Value as Image; }
                catch (ArgumentException) { e.Value = null; }
                e.FormattingApplied = true;
                return;
            }
            var combo = CellEdit(e.RowIndex, e.ColumnIndex) as RepositoryItemImageComboBox;
            if (combo == null) return;
            var item = combo.Items.GetItem(e.Value);
            if (item != null) { e.Value = item.Description; e.FormattingApplied = true; }
        }

        internal virtual void PaintCell(DataGridViewCellPaintingEventArgs e)
        {
            if (e.RowIndex < 0 || e.ColumnIndex < 0) return;
            if (Grid.Columns[e.ColumnIndex] is DataGridViewImageColumn)
            {
                // Drawn here so that an empty picture cell stays empty.
                e.PaintBackground(e.ClipBounds, (e.State & DataGridViewElementStates.Selected) != 0);
                var img = e.FormattedValue as Image;
                if (img != null)
                {
                    float scale = Math.Min(1f, Math.Min((e.CellBounds.Width - 2) / (float)img.Width, (e.CellBounds.Height - 2) / (float)img.Height));
                    int w = (int)(img.Width * scale), h = (int)(img.Height * scale);
                    e.Graphics.DrawImage(img, e.CellBounds.X + (e.CellBounds.Width - w) / 2, e.CellBounds.Y + (e.CellBounds.Height - h) / 2, w, h);
                }
                e.Handled = true;
                return;
            }
            var bar = CellEdit(e.RowIndex, e.ColumnIndex) as RepositoryItemProgressBar;
            if (bar == null) return;
            e.PaintBackground(e.ClipBounds, (e.State & DataGridViewElementStates.Selected) != 0);
            bar.Draw(e.Graphics, e.CellBounds, e.Value);
            e.Handled = true;
        }

        // ---- rows by handle ----
        public int RowCount { get { return Grid?.Rows.Count ?? 0; } }

        public int FocusedRowHandle
        {
            get { var g = Grid; return g?.CurrentCell != null ? g.CurrentCell.RowIndex : (g != null && g.Rows.Count > 0 && focusedRow >= 0 && focusedRow < g.Rows.Count ? focusedRow : GridControl.InvalidRowHandle); }
            set
            {
                var g = Grid;
                if (g == null || value < 0 || value >= g.Rows.Count) { focusedRow = value; return; }
                var cell = g.Rows[value].Cells.Cast<DataGridViewCell>().FirstOrDefault(c => c.Visible);
                if (cell != null) g.CurrentCell = cell;
                g.Rows[value].Selected = true;
            }
        }

        void RaiseFocusedRowChanged()
        {
            int now = Grid?.CurrentCell?.RowIndex ?? GridControl.InvalidRowHandle;
            if (now == focusedRow) return;
            focusedRow = now;
            FocusedRowChanged?.Invoke(this, new FocusedRowChangedEventArgs(now));
        }

        internal object GetRow(int rowHandle)
        {
            var g = Grid;
            return g != null && rowHandle >= 0 && rowHandle < g.Rows.Count ? g.Rows[rowHandle].DataBoundItem : null;
        }

        public DataRow GetDataRow(int rowHandle) { return (GetRow(rowHandle) as DataRowView)?.Row; }

        public object GetRowCellValue(int rowHandle, string fieldName)
        {
            object item = GetRow(rowHandle);
            var drv = item as DataRowView;
            if (drv != null) return drv.Row.Table.Columns.Contains(fieldName) ? drv.Row[fieldName] : null;
            if (item == null) return null;
            var p = TypeDescriptor.GetProperties(item)[fieldName];
            return p?.GetValue(item);
        }

        public object GetRowCellValue(int rowHandle, GridColumn column) { return column == null ? null : GetRowCellValue(rowHandle, column.FieldName); }

        public void SetRowCellValue(int rowHandle, string fieldName, object value)
        {
            object item = GetRow(rowHandle);
            var drv = item as DataRowView;
            if (drv != null) drv.Row[fieldName] = value ?? DBNull.Value;
            else if (item != null) TypeDescriptor.GetProperties(item)[fieldName]?.SetValue(item, value);
            if (item != null) Grid?.InvalidateRow(rowHandle);   // a handle with no row sets nothing
        }

        public void SetRowCellValue(int rowHandle, GridColumn column, object value) { SetRowCellValue(rowHandle, column.FieldName, value); }

        public string GetRowCellDisplayText(int rowHandle, string fieldName)
        {
            var g = Grid;
            if (g != null && rowHandle >= 0 && rowHandle < g.Rows.Count)
                foreach (DataGridViewColumn dc in g.Columns)
                    if (((GridColumn)dc.Tag).FieldName == fieldName) return Convert.ToString(g.Rows[rowHandle].Cells[dc.Index].FormattedValue);
            object v = GetRowCellValue(rowHandle, fieldName);
            return v == null || v is DBNull ? "" : Convert.ToString(v);
        }

        public string GetRowCellDisplayText(int rowHandle, GridColumn column) { return GetRowCellDisplayText(rowHandle, column.FieldName); }

        public void MakeRowVisible(int rowHandle)
        {
            var g = Grid;
            if (g != null && rowHandle >= 0 && rowHandle < g.Rows.Count) g.FirstDisplayedScrollingRowIndex = rowHandle;
        }

        public void ExpandAllGroups() { }

        // ---- auto filter row ----
        internal virtual bool ShowFilterRow { get { return false; } }

        void BuildFilterRow()
        {
            var gc = GridControl;
            if (gc == null) return;
            var panel = gc.FilterPanel;
            panel.Visible = ShowFilterRow;
            var keep = panel.Controls.Cast<Control>().ToDictionary(c => (GridColumn)c.Tag, c => c.Text);
            panel.Controls.Clear();
            if (!ShowFilterRow) { ApplyFilter(); return; }
            foreach (DataGridViewColumn dc in gc.Grid.Columns)
            {
                var col = (GridColumn)dc.Tag;
                string text;
                var box = new TextBox { Tag = col, Text = keep.TryGetValue(col, out text) ? text : "" };
                box.TextChanged += (s, e) => ApplyFilter();
                panel.Controls.Add(box);
            }
            PlaceFilterBoxes();
            ApplyFilter();
        }

        void PlaceFilterBoxes()
        {
            var gc = GridControl;
            if (gc == null || !gc.FilterPanel.Visible) return;
            var g = gc.Grid;
            foreach (TextBox box in gc.FilterPanel.Controls)
            {
                var dc = g.Columns.Cast<DataGridViewColumn>().FirstOrDefault(c => c.Tag == box.Tag);
                if (dc == null) continue;
                var r = g.GetColumnDisplayRectangle(dc.Index, false);
                box.Visible = r.Width > 0;
                box.SetBounds(r.X, 0, r.Width, gc.FilterPanel.Height);
            }
        }

        void ApplyFilter()
        {
            var gc = GridControl;
            var view = gc == null || gc.DataSource == null ? null : ListBindingHelper.GetList(gc.DataSource, "") as DataView;
            if (view == null) return;
            var parts = new List<string>();
            foreach (TextBox box in gc.FilterPanel.Controls)
            {
                var col = (GridColumn)box.Tag;
                if (box.Text.Length == 0 || !view.Table.Columns.Contains(col.FieldName)) continue;
                string like = col.OptionsFilter.AutoFilterCondition == AutoFilterCondition.Contains ? "%{0}%" : "{0}%";
                string text = box.Text.Replace("'", "''").Replace("[", "[[]").Replace("%", "[%]").Replace("*", "[*]");
                parts.Add(string.Format("CONVERT([{0}], 'System.String') LIKE '" + like + "'", col.FieldName.Replace("]", "\\]"), text));
            }
            view.RowFilter = string.Join(" AND ", parts.ToArray());
        }

        public void ClearColumnsFilter()
        {
            var gc = GridControl;
            if (gc == null) return;
            foreach (Control c in gc.FilterPanel.Controls) c.Text = "";
            ApplyFilter();
        }

        // ---- layout ----
        public void SaveLayoutToStream(Stream stream) { SaveLayoutToStream(stream, OptionsLayoutBase.FullLayout); }
        public void SaveLayoutToStream(Stream stream, OptionsLayoutBase options)
        {
            LayoutStream.Save(stream, GetType().Name, w =>
            {
                foreach (GridColumn c in Columns)
                {
                    w.WriteStartElement("Column");
                    w.WriteAttributeString("name", c.Name ?? c.FieldName);
                    w.WriteAttributeString("field", c.FieldName);
                    w.WriteAttributeString("caption", c.Caption);
                    w.WriteAttributeString("visibleIndex", c.VisibleIndex.ToString());
                    w.WriteAttributeString("width", (Grid?.Columns.Cast<DataGridViewColumn>().FirstOrDefault(d => d.Tag == c)?.Width ?? c.Width).ToString());
                    w.WriteEndElement();
                }
            });
        }

        public void RestoreLayoutFromStream(Stream stream) { RestoreLayoutFromStream(stream, OptionsLayoutBase.FullLayout); }
        public void RestoreLayoutFromStream(Stream stream, OptionsLayoutBase options)
        {
            var root = LayoutStream.Load(stream);
            Initializing = true;
            try
            {
                foreach (XmlElement e in root.SelectNodes("Column"))
                {
                    var c = Columns.FirstOrDefault(x => (x.Name ?? x.FieldName) == e.GetAttribute("name"))
                        ?? Columns.FirstOrDefault(x => x.FieldName == e.GetAttribute("field"));
                    if (c == null) { c = new GridColumn { Name = e.GetAttribute("name"), FieldName = e.GetAttribute("field") }; Columns.Add(c); }
                    c.Caption = e.GetAttribute("caption");
                    c.VisibleIndex = int.Parse(e.GetAttribute("visibleIndex"));
                    c.Width = int.Parse(e.GetAttribute("width"));
                }
            }
            finally { Initializing = false; }
            Bind();
        }
    }
}

namespace DevExpress.XtraGrid.Views.Grid
{
    public enum DrawFocusRectStyle { None, CellFocus, RowFocus, RowFullFocus }

    public class GridOptionsView
    {
        internal GridView View;
        bool autoFilter, showIndicator = true, showHeaders = true;
        public bool ShowAutoFilterRow { get { return autoFilter; } set { autoFilter = value; View?.Bind(); } }
        public bool ShowIndicator { get { return showIndicator; } set { showIndicator = value; View?.Bind(); } }
        public bool ShowColumnHeaders { get { return showHeaders; } set { showHeaders = value; View?.Bind(); } }
        public bool ShowGroupPanel { get; set; } = true;
        public bool ShowHorzLines { get; set; } = true;
        public bool ShowVertLines { get; set; } = true;
        public bool ShowPreviewLines { get; set; } = true;
        public bool EnableAppearanceEvenRow { get; set; }
        public bool EnableAppearanceOddRow { get; set; }
        public GridAnimationType AnimationType { get; set; }
    }

    public class GridOptionsBehavior
    {
        internal GridView View;
        bool editable = true;
        public bool Editable { get { return editable; } set { editable = value; View?.Bind(); } }
        public bool AllowAddRows { get; set; }
        public bool AllowDeleteRows { get; set; }
    }

    public class GridOptionsCustomization
    {
        public bool AllowColumnMoving { get; set; } = true;
        public bool AllowFilter { get; set; } = true;
        public bool AllowGroup { get; set; } = true;
        public bool AllowQuickHideColumns { get; set; } = true;
        public bool AllowSort { get; set; } = true;
    }

    public class GridOptionsMenu
    {
        public bool EnableColumnMenu { get; set; } = true;
        public bool EnableFooterMenu { get; set; } = true;
        public bool EnableGroupPanelMenu { get; set; } = true;
        public bool ShowAutoFilterRowItem { get; set; } = true;
        public bool ShowDateTimeGroupIntervalItems { get; set; } = true;
        public bool ShowGroupSortSummaryItems { get; set; } = true;
    }

    public class GridOptionsSelection
    {
        public bool EnableAppearanceFocusedCell { get; set; } = true;
        public bool EnableAppearanceFocusedRow { get; set; } = true;
        public bool UseIndicatorForSelection { get; set; } = true;
    }

    public class CustomRowCellEditEventArgs : EventArgs
    {
        internal CustomRowCellEditEventArgs(int rowHandle, GridColumn column, RepositoryItem item) { RowHandle = rowHandle; Column = column; RepositoryItem = item; }
        public int RowHandle { get; private set; }
        public GridColumn Column { get; private set; }
        public RepositoryItem RepositoryItem { get; set; }
    }
    public delegate void CustomRowCellEditEventHandler(object sender, CustomRowCellEditEventArgs e);

    public class GridView : ColumnView
    {
        public GridView()
        {
            OptionsView = new GridOptionsView { View = this }; OptionsBehavior = new GridOptionsBehavior { View = this };
            OptionsCustomization = new GridOptionsCustomization(); OptionsMenu = new GridOptionsMenu(); OptionsSelection = new GridOptionsSelection();
        }
        public GridOptionsView OptionsView { get; private set; }
        public GridOptionsBehavior OptionsBehavior { get; private set; }
        public GridOptionsCustomization OptionsCustomization { get; private set; }
        public GridOptionsMenu OptionsMenu { get; private set; }
        public GridOptionsSelection OptionsSelection { get; private set; }
        public DrawFocusRectStyle FocusRectStyle { get; set; }
        public int RowHeight { get; set; } = -1;
        public int PreviewIndent { get; set; }
        public int LevelIndent { get; set; }
        public int FixedLineWidth { get; set; }
        public int DetailHeight { get; set; }
        public object Images { get; set; }
        public event RowCellCustomDrawEventHandler CustomDrawCell;
        public event CustomRowCellEditEventHandler CustomRowCellEdit;

        internal override bool ShowFilterRow { get { return OptionsView.ShowAutoFilterRow; } }

        internal override void ApplyOptions(DataGridView g)
        {
            g.ReadOnly = !OptionsBehavior.Editable;
            g.RowHeadersVisible = OptionsView.ShowIndicator;
            g.ColumnHeadersVisible = OptionsView.ShowColumnHeaders;
            g.AllowUserToOrderColumns = OptionsCustomization.AllowColumnMoving;
            if (RowHeight > 0) g.RowTemplate.Height = RowHeight;
            if (OptionsView.EnableAppearanceEvenRow && Appearance.EvenRow.Options.UseBackColor) g.AlternatingRowsDefaultCellStyle.BackColor = Appearance.EvenRow.BackColor;
        }

        internal override RepositoryItem CellEdit(int rowHandle, int columnIndex)
        {
            var item = base.CellEdit(rowHandle, columnIndex);
            if (rowHandle < 0 || CustomRowCellEdit == null) return item;
            var args = new CustomRowCellEditEventArgs(rowHandle, ColumnAt(columnIndex), item);
            CustomRowCellEdit(this, args);
            return args.RepositoryItem;
        }

        /// <summary>CustomDrawCell handlers change the cell's appearance; the cell is then drawn with it.</summary>
        internal override void PaintCell(DataGridViewCellPaintingEventArgs e)
        {
            if (e.RowIndex >= 0 && e.ColumnIndex >= 0 && CustomDrawCell != null)
            {
                var app = new AppearanceObject();
                CustomDrawCell(this, new RowCellCustomDrawEventArgs(e.RowIndex, ColumnAt(e.ColumnIndex), app));
                if (app.Options.UseBackColor) e.CellStyle.BackColor = app.BackColor;
                if (app.Options.UseForeColor) e.CellStyle.ForeColor = app.ForeColor;
                if (app.Options.UseFont) e.CellStyle.Font = app.Font;
            }
            base.PaintCell(e);
        }

        public GridHitInfo CalcHitInfo(Point point)
        {
            var info = new GridHitInfo();
            var g = Grid;
            if (g == null) return info;
            var hit = g.HitTest(point.X, point.Y);
            info.RowHandle = hit.RowIndex >= 0 ? hit.RowIndex : GridControl.InvalidRowHandle;
            info.Column = ColumnAt(hit.ColumnIndex);
            info.InRowCell = hit.Type == DataGridViewHitTestType.Cell;
            return info;
        }

        public GridHitInfo CalcHitInfo(int x, int y) { return CalcHitInfo(new Point(x, y)); }
    }
}

namespace DevExpress.XtraGrid.Views.Grid.ViewInfo
{
    public class GridHitInfo
    {
        public int RowHandle { get; internal set; } = GridControl.InvalidRowHandle;
        public GridColumn Column { get; internal set; }
        public bool InRowCell { get; internal set; }
    }
}

namespace DevExpress.XtraGrid.Views.Layout
{
    /// <summary>A card view; here it shows its columns in the same DataGridView as a grid view.</summary>
    public class LayoutView : ColumnView { }
}
