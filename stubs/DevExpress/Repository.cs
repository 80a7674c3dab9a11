// Stand-in for DevExpress WinForms (not served by any registry): DevExpress.XtraEditors.Repository, the "Properties"
// objects of the editors and the repository items of grid columns. An editor applies what is set here to its
// Windows Forms control; the grid uses the items to choose how a cell shows its value.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.LookAndFeel;
using DevExpress.Utils;
using DevExpress.XtraEditors.Controls;

namespace DevExpress.XtraEditors.Repository
{
    public class MaskProperties
    {
        public bool ShowPlaceHolders { get; set; }
    }

    public class RepositoryItem : Component, ISupportInitialize
    {
        bool readOnly; BorderStyles borderStyle;
        internal event EventHandler PropertiesChanged;
        public RepositoryItem()
        {
            Appearance = new AppearanceObject(); AppearanceDisabled = new AppearanceObject();
            AppearanceReadOnly = new AppearanceObject();
            LookAndFeel = new UserLookAndFeel(this); AutoHeight = true; AllowFocused = true;
            Appearance.AppearanceChanged += (s, e) => OnPropertiesChanged();
        }
        public string Name { get; set; }
        public bool AutoHeight { get; set; }
        public bool AllowFocused { get; set; }
        public bool ReadOnly { get { return readOnly; } set { readOnly = value; OnPropertiesChanged(); } }
        public BorderStyles BorderStyle { get { return borderStyle; } set { borderStyle = value; OnPropertiesChanged(); } }
        public AppearanceObject Appearance { get; private set; }
        public AppearanceObject AppearanceDisabled { get; private set; }
        public AppearanceObject AppearanceReadOnly { get; private set; }
        public UserLookAndFeel LookAndFeel { get; private set; }
        public event EventHandler DoubleClick;
        internal void RaiseDoubleClick(object sender) { DoubleClick?.Invoke(sender, EventArgs.Empty); }
        protected void OnPropertiesChanged() { PropertiesChanged?.Invoke(this, EventArgs.Empty); }
        public void BeginInit() { }
        public void EndInit() { OnPropertiesChanged(); }
    }

    public class RepositoryItemTextEdit : RepositoryItem
    {
        char passwordChar; int maxLength; CharacterCasing casing;
        public RepositoryItemTextEdit() { Mask = new MaskProperties(); }
        public char PasswordChar { get { return passwordChar; } set { passwordChar = value; OnPropertiesChanged(); } }
        public int MaxLength { get { return maxLength; } set { maxLength = value; OnPropertiesChanged(); } }
        public CharacterCasing CharacterCasing { get { return casing; } set { casing = value; OnPropertiesChanged(); } }
        public MaskProperties Mask { get; private set; }
    }

    public class RepositoryItemButtonEdit : RepositoryItemTextEdit
    {
        TextEditStyles style;
        public RepositoryItemButtonEdit()
        {
            Buttons = new EditorButtonCollection();
            Buttons.Changed += (s, e) => OnPropertiesChanged();
        }
        public EditorButtonCollection Buttons { get; private set; }
        public TextEditStyles TextEditStyle { get { return style; } set { style = value; OnPropertiesChanged(); } }
    }

    public class RepositoryItemMemoEdit : RepositoryItemTextEdit { }

    public class RepositoryItemHyperLinkEdit : RepositoryItemButtonEdit { }

    public class RepositoryItemComboBox : RepositoryItemButtonEdit
    {
        public RepositoryItemComboBox()
        {
            Items = new ComboBoxItemCollection(); AppearanceDropDown = new AppearanceObject();
            Items.Changed += (s, e) => OnPropertiesChanged();
        }
        public ComboBoxItemCollection Items { get; private set; }
        public AppearanceObject AppearanceDropDown { get; private set; }
    }

    public class RepositoryItemImageComboBox : RepositoryItemButtonEdit
    {
        public RepositoryItemImageComboBox()
        {
            Items = new ImageComboBoxItemCollection(); AppearanceDropDown = new AppearanceObject();
            Items.Changed += (s, e) => OnPropertiesChanged();
        }
        public ImageComboBoxItemCollection Items { get; private set; }
        public AppearanceObject AppearanceDropDown { get; private set; }
    }

    public class RepositoryItemCheckEdit : RepositoryItem
    {
        string caption = "";
        public string Caption { get { return caption; } set { caption = value; OnPropertiesChanged(); } }
    }

    public class RepositoryItemRadioGroup : RepositoryItem
    {
        public RepositoryItemRadioGroup()
        {
            Items = new RadioGroupItemCollection();
            Items.Changed += (s, e) => OnPropertiesChanged();
        }
        public RadioGroupItemCollection Items { get; private set; }
    }

    public class RepositoryItemPictureEdit : RepositoryItem
    {
        public PictureStoreMode PictureStoreMode { get; set; }
        public double ZoomAccelerationFactor { get; set; }
    }

    public class RepositoryItemImageEdit : RepositoryItemButtonEdit
    {
        public PictureStoreMode PictureStoreMode { get; set; }
    }

    public class RepositoryItemProgressBar : RepositoryItem
    {
        int minimum, maximum = 100, step = 10; ProgressViewStyle viewStyle; Color startColor = Color.Empty, endColor = Color.Empty;
        public int Minimum { get { return minimum; } set { minimum = value; OnPropertiesChanged(); } }
        public int Maximum { get { return maximum; } set { maximum = value; OnPropertiesChanged(); } }
        public int Step { get { return step; } set { step = value; OnPropertiesChanged(); } }
        public ProgressViewStyle ProgressViewStyle { get { return viewStyle; } set { viewStyle = value; OnPropertiesChanged(); } }
        public Color StartColor { get { return startColor; } set { startColor = value; OnPropertiesChanged(); } }
        public Color EndColor { get { return endColor; } set { endColor = value; OnPropertiesChanged(); } }
        public bool ShowTitle { get; set; }

        /// <summary>Draws a bar for the value into a cell's bounds.</summary>
        internal void Draw(Graphics g, Rectangle bounds, object value)
        {
            int v; try { v = Convert.ToInt32(value); } catch { v = minimum; }
            int range = Math.Max(1, maximum - minimum);
            double part = Math.Max(0, Math.Min(1, (v - minimum) / (double)range));
            var inner = Rectangle.Inflate(bounds, -2, -2);
            using (var b = new SolidBrush(startColor.IsEmpty ? SystemColors.Highlight : startColor))
                g.FillRectangle(b, inner.X, inner.Y, (int)(inner.Width * part), inner.Height);
            g.DrawRectangle(SystemPens.ControlDark, inner);
            if (ShowTitle)
                TextRenderer.DrawText(g, ((int)(part * 100)) + "%", Control.DefaultFont, inner, SystemColors.ControlText,
                    TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
        }
    }

    public class RepositoryItemCollection : System.Collections.ObjectModel.Collection<RepositoryItem>
    {
        public void AddRange(RepositoryItem[] items) { foreach (var i in items) Add(i); }
    }
}
