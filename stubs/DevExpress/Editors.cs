// Stand-in for DevExpress WinForms (not served by any registry): DevExpress.XtraEditors, the forms, buttons, editors,
// labels, panels and list boxes, each built on the Windows Forms control that does the same work (XtraForm is a Form,
// TextEdit a TextBox, ComboBoxEdit a ComboBox, CheckEdit a CheckBox ...), with the Properties/EditValue/events the
// product's code uses; XtraMessageBox shows a Windows Forms MessageBox.
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using DevExpress.LookAndFeel;
using DevExpress.Utils;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors
{
    public enum LabelAutoSizeMode { Default, None, Horizontal, Vertical }
    public enum ImageLocation { Default, TopLeft, TopCenter, TopRight, MiddleLeft, MiddleCenter, MiddleRight, BottomLeft, BottomCenter, BottomRight }

    internal static class Styles
    {
        internal static BorderStyle ToWinForms(BorderStyles s)
        {
            switch (s)
            {
                case BorderStyles.NoBorder: return BorderStyle.None;
                case BorderStyles.Style3D: return BorderStyle.Fixed3D;
                default: return BorderStyle.FixedSingle;
            }
        }

        /// <summary>Puts the non-combo buttons of an editor on its right edge as small Windows Forms buttons.</summary>
        internal static void LayoutButtons(Control owner, EditorButtonCollection buttons, Action<EditorButton> click)
        {
            for (int i = owner.Controls.Count - 1; i >= 0; i--)
                if (owner.Controls[i].Tag is EditorButton) owner.Controls[i].Dispose();
            int right = owner is ComboBox ? 18 : 0;
            for (int i = buttons.Count - 1; i >= 0; i--)
            {
                EditorButton b = buttons[i];
                if (b.Kind == ButtonPredefines.Combo || !b.Visible) continue;
                var btn = new EditorButtonView(b) { Height = Math.Max(14, owner.ClientSize.Height), Anchor = AnchorStyles.Top | AnchorStyles.Right };
                right += btn.Width;
                btn.Location = new Point(owner.ClientSize.Width - right, 0);
                btn.Click += (s, e) => click(b);
                if (!string.IsNullOrEmpty(b.ToolTip)) new ToolTip().SetToolTip(btn, b.ToolTip);
                owner.Controls.Add(btn);
            }
        }
    }

    public class FormIconOptions
    {
        readonly Form form;
        internal FormIconOptions(Form form) { this.form = form; }
        public bool ShowIcon { get { return form.ShowIcon; } set { form.ShowIcon = value; } }
    }

    /// <summary>Draws one editor button (its image, else its caption, else "...") inside the editor.</summary>
    internal class EditorButtonView : Control
    {
        readonly EditorButton button; bool pressed;
        internal EditorButtonView(EditorButton button)
        {
            this.button = button; Tag = button; Enabled = button.Enabled; Cursor = Cursors.Default;
            SetStyle(ControlStyles.Selectable, false);
            SetStyle(ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer, true);
            Width = button.Width > 0 ? button.Width : button.Image == null && Label.Length > 3 ? TextRenderer.MeasureText(Label, Font).Width + 8 : 20;
            button.Changed += OnButtonChanged;
        }
        void OnButtonChanged(object sender, EventArgs e) { Enabled = button.Enabled; Visible = button.Visible; Invalidate(); }
        protected override void Dispose(bool disposing) { button.Changed -= OnButtonChanged; base.Dispose(disposing); }
        string Label { get { return string.IsNullOrEmpty(button.Caption) ? "..." : button.Caption; } }
        protected override void OnMouseDown(MouseEventArgs e) { pressed = true; Invalidate(); base.OnMouseDown(e); }
        protected override void OnMouseUp(MouseEventArgs e) { pressed = false; Invalidate(); base.OnMouseUp(e); }
        protected override void OnPaint(PaintEventArgs e)
        {
            ControlPaint.DrawButton(e.Graphics, ClientRectangle, pressed ? ButtonState.Pushed : Enabled ? ButtonState.Normal : ButtonState.Inactive);
            if (button.Image != null)
                e.Graphics.DrawImage(button.Image, (Width - button.Image.Width) / 2, (Height - button.Image.Height) / 2, button.Image.Width, button.Image.Height);
            else
                TextRenderer.DrawText(e.Graphics, Label, Font, ClientRectangle, Enabled ? SystemColors.ControlText : SystemColors.GrayText,
                    TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter | TextFormatFlags.NoPadding);
        }
    }

    public class XtraForm : Form
    {
        public XtraForm() { LookAndFeel = new UserLookAndFeel(this); Appearance = new AppearanceObject(this); IconOptions = new FormIconOptions(this); }
        public UserLookAndFeel LookAndFeel { get; private set; }
        public AppearanceObject Appearance { get; private set; }
        public FormIconOptions IconOptions { get; private set; }

        // Mono ignores WM_CLOSE to a form while another, modal form is active (as 006's main window is, shown
        // with ShowDialog), so a wait box that is Close()d would stay up. Such a form closes here as on
        // Windows: its closing events, then Dispose.
        protected override void WndProc(ref Message m)
        {
            const int WM_CLOSE = 0x10;
            Form active = ActiveForm;
            if (m.Msg == WM_CLOSE && !Modal && active != null && active != this && active.Modal)
            {
                var closing = new FormClosingEventArgs(CloseReason.UserClosing, false);
                OnFormClosing(closing);
                if (closing.Cancel) return;
                OnFormClosed(new FormClosedEventArgs(CloseReason.UserClosing));
                Dispose();
                return;
            }
            base.WndProc(ref m);
        }
    }

    public class XtraUserControl : UserControl
    {
        public XtraUserControl() { LookAndFeel = new UserLookAndFeel(this); Appearance = new AppearanceObject(this); }
        public UserLookAndFeel LookAndFeel { get; private set; }
        public AppearanceObject Appearance { get; private set; }
    }

    public class StyleController : Component, ISupportInitialize
    {
        public StyleController() { LookAndFeel = new UserLookAndFeel(this); Appearance = new AppearanceObject(); }
        public StyleController(IContainer container) : this() { container?.Add(this); }
        public UserLookAndFeel LookAndFeel { get; private set; }
        public AppearanceObject Appearance { get; private set; }
        public void BeginInit() { }
        public void EndInit() { }
    }

    public static class XtraMessageBox
    {
        public static DialogResult Show(string text) { return OnOwnerThread(null, () => MessageBox.Show(text)); }
        public static DialogResult Show(string text, string caption) { return OnOwnerThread(null, () => MessageBox.Show(text, caption)); }
        public static DialogResult Show(string text, string caption, MessageBoxButtons buttons) { return OnOwnerThread(null, () => MessageBox.Show(text, caption, buttons)); }
        public static DialogResult Show(string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon) { return OnOwnerThread(null, () => MessageBox.Show(text, caption, buttons, icon)); }
        public static DialogResult Show(string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon, MessageBoxDefaultButton defaultButton) { return OnOwnerThread(null, () => MessageBox.Show(text, caption, buttons, icon, defaultButton)); }
        public static DialogResult Show(IWin32Window owner, string text) { return OnOwnerThread(owner, () => MessageBox.Show(owner, text)); }
        public static DialogResult Show(IWin32Window owner, string text, string caption) { return OnOwnerThread(owner, () => MessageBox.Show(owner, text, caption)); }
        public static DialogResult Show(IWin32Window owner, string text, string caption, MessageBoxButtons buttons) { return OnOwnerThread(owner, () => MessageBox.Show(owner, text, caption, buttons)); }
        public static DialogResult Show(IWin32Window owner, string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon) { return OnOwnerThread(owner, () => MessageBox.Show(owner, text, caption, buttons, icon)); }
        public static DialogResult Show(IWin32Window owner, string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon, MessageBoxDefaultButton defaultButton) { return OnOwnerThread(owner, () => MessageBox.Show(owner, text, caption, buttons, icon, defaultButton)); }
        public static DialogResult Show(UserLookAndFeel lookAndFeel, string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon) { return OnOwnerThread(null, () => MessageBox.Show(text, caption, buttons, icon)); }
        public static DialogResult Show(UserLookAndFeel lookAndFeel, IWin32Window owner, string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon) { return OnOwnerThread(owner, () => MessageBox.Show(owner, text, caption, buttons, icon)); }

        // Mono's Windows Forms is not safe across threads: a box shown from a background worker (as 006's
        // UpdateFiles shows them) would disable and repaint the forms of the UI thread from the worker. The box
        // is shown on the thread of its owner (or of the first open form) instead, modal to it as on Windows.
        static DialogResult OnOwnerThread(IWin32Window owner, Func<DialogResult> show)
        {
            Control ui = owner as Control ?? (Application.OpenForms.Count > 0 ? Application.OpenForms[0] : null);
            if (ui != null && !ui.IsDisposed && ui.IsHandleCreated && ui.InvokeRequired) return (DialogResult)ui.Invoke(show);
            return show();
        }
    }

    public class SimpleButton : Button
    {
        public SimpleButton() { LookAndFeel = new UserLookAndFeel(this); Appearance = new AppearanceObject(this); }
        public UserLookAndFeel LookAndFeel { get; private set; }
        public AppearanceObject Appearance { get; private set; }
    }

    /// <summary>A button whose right part drops down its popup menu; the rest raises Click.</summary>
    public class DropDownButton : SimpleButton
    {
        const int ArrowWidth = 16;
        bool onArrow;
        public object DropDownControl { get; set; }
        public object MenuManager { get; set; }
        protected override void OnMouseDown(MouseEventArgs e) { onArrow = DropDownControl != null && e.X >= Width - ArrowWidth; base.OnMouseDown(e); }
        protected override void OnClick(EventArgs e)
        {
            var menu = DropDownControl as XtraBars.PopupMenu;
            if (onArrow && menu != null) { onArrow = false; menu.ShowPopup(PointToScreen(new Point(0, Height))); return; }
            base.OnClick(e);
        }
        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (DropDownControl == null) return;
            int x = Width - ArrowWidth / 2 - 4, y = Height / 2 - 1;
            e.Graphics.DrawLine(SystemPens.ControlDark, Width - ArrowWidth, 4, Width - ArrowWidth, Height - 5);
            e.Graphics.FillPolygon(Enabled ? SystemBrushes.ControlText : SystemBrushes.GrayText,
                new[] { new Point(x, y), new Point(x + 8, y), new Point(x + 4, y + 4) });
        }
    }

    public class LabelControl : Label
    {
        LabelAutoSizeMode mode; BorderStyles border = BorderStyles.Default;
        public LabelControl() { AutoSize = true; Appearance = new AppearanceObject(this); }
        public AppearanceObject Appearance { get; private set; }
        public LabelAutoSizeMode AutoSizeMode
        {
            get { return mode; }
            set { mode = value; AutoSize = value == LabelAutoSizeMode.Default || value == LabelAutoSizeMode.Horizontal; }
        }
        public new BorderStyles BorderStyle
        {
            get { return border; }
            set { border = value; base.BorderStyle = value == BorderStyles.Default ? System.Windows.Forms.BorderStyle.None : Styles.ToWinForms(value); }
        }
    }

    public class PanelControl : Panel, ISupportInitialize
    {
        BorderStyles border = BorderStyles.Default;
        public PanelControl() { LookAndFeel = new UserLookAndFeel(this); Appearance = new AppearanceObject(this); base.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle; }
        public UserLookAndFeel LookAndFeel { get; private set; }
        public AppearanceObject Appearance { get; private set; }
        public new BorderStyles BorderStyle { get { return border; } set { border = value; base.BorderStyle = Styles.ToWinForms(value); } }
        public void BeginInit() { }
        public void EndInit() { }
    }

    /// <summary>A GroupBox; without its caption it draws only its frame.</summary>
    public class GroupControl : GroupBox, ISupportInitialize
    {
        bool showCaption = true;
        public GroupControl() { LookAndFeel = new UserLookAndFeel(this); Appearance = new AppearanceObject(this); }
        public UserLookAndFeel LookAndFeel { get; private set; }
        public AppearanceObject Appearance { get; private set; }
        public BorderStyles BorderStyle { get; set; }
        public bool ShowCaption { get { return showCaption; } set { showCaption = value; Invalidate(); } }
        protected override void OnPaint(PaintEventArgs e)
        {
            if (showCaption) { base.OnPaint(e); return; }
            if (BorderStyle != BorderStyles.NoBorder)
                ControlPaint.DrawBorder(e.Graphics, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid);
        }
        public void BeginInit() { }
        public void EndInit() { }
    }

    public class SplitterControl : Splitter { }

    /// <summary>TextBox with EditValue, EditValueChanging/EditValueChanged and the text Properties.</summary>
    public class TextEdit : TextBox, ISupportInitialize
    {
        object editValue; string lastText = ""; bool reverting;
        readonly RepositoryItemTextEdit properties;
        public TextEdit()
        {
            properties = CreateProperties();
            properties.Appearance.Target = this;
            properties.PropertiesChanged += (s, e) => ApplyProperties();
        }
        internal virtual RepositoryItemTextEdit CreateProperties() { return new RepositoryItemTextEdit(); }
        public RepositoryItemTextEdit Properties { get { return properties; } }
        public object StyleController { get; set; }
        public object MenuManager { get; set; }
        public event EventHandler EditValueChanged;
        public event ChangingEventHandler EditValueChanging;

        ErrorProvider errors;
        /// <summary>Shown as an error icon beside the editor while not empty.</summary>
        public string ErrorText
        {
            get { return errors == null ? "" : errors.GetError(this); }
            set { if (errors == null) errors = new ErrorProvider { BlinkStyle = ErrorBlinkStyle.NeverBlink }; errors.SetError(this, value ?? ""); }
        }

        public virtual object EditValue
        {
            get { return editValue; }
            set { editValue = value; string t = value == null || value is DBNull ? "" : Convert.ToString(value); if (Text != t) Text = t; }
        }

        protected override void OnTextChanged(EventArgs e)
        {
            if (reverting) return;
            if (EditValueChanging != null)
            {
                var args = new ChangingEventArgs();
                EditValueChanging(this, args);
                if (args.Cancel) { reverting = true; Text = lastText; SelectionStart = Text.Length; reverting = false; return; }
            }
            if (editValue == null || editValue is DBNull ? Text.Length > 0 : Convert.ToString(editValue) != Text) editValue = Text;
            lastText = Text;
            base.OnTextChanged(e);
            EditValueChanged?.Invoke(this, EventArgs.Empty);
        }

        internal virtual void ApplyProperties()
        {
            PasswordChar = properties.PasswordChar;
            MaxLength = properties.MaxLength > 0 ? properties.MaxLength : 32767;
            CharacterCasing = properties.CharacterCasing;
            ReadOnly = properties.ReadOnly;
            if (properties.BorderStyle != BorderStyles.Default) BorderStyle = Styles.ToWinForms(properties.BorderStyle);
        }

        public void BeginInit() { }
        public void EndInit() { ApplyProperties(); }
    }

    public class ButtonEdit : TextEdit
    {
        internal override RepositoryItemTextEdit CreateProperties() { return new RepositoryItemButtonEdit(); }
        public new RepositoryItemButtonEdit Properties { get { return (RepositoryItemButtonEdit)base.Properties; } }
        public event ButtonPressedEventHandler ButtonClick;
        public event ButtonPressedEventHandler ButtonPressed;
        internal override void ApplyProperties()
        {
            base.ApplyProperties();
            if (Properties.TextEditStyle != TextEditStyles.Standard) ReadOnly = true;
            Styles.LayoutButtons(this, Properties.Buttons, b =>
            {
                ButtonPressed?.Invoke(this, new ButtonPressedEventArgs(b));
                ButtonClick?.Invoke(this, new ButtonPressedEventArgs(b));
            });
        }
        protected override void OnSizeChanged(EventArgs e) { base.OnSizeChanged(e); if (Created) ApplyProperties(); }
    }

    public class MemoEdit : TextEdit
    {
        public MemoEdit() { Multiline = true; ScrollBars = ScrollBars.Vertical; AcceptsReturn = true; }
        internal override RepositoryItemTextEdit CreateProperties() { return new RepositoryItemMemoEdit(); }
        public new RepositoryItemMemoEdit Properties { get { return (RepositoryItemMemoEdit)base.Properties; } }
    }

    /// <summary>Shows its value as a link; a click raises OpenLink and, unless handled, opens the link.</summary>
    public class HyperLinkEdit : TextEdit
    {
        public HyperLinkEdit() { ReadOnly = true; Cursor = Cursors.Hand; ForeColor = Color.Blue; Font = new Font(Font, FontStyle.Underline); }
        internal override RepositoryItemTextEdit CreateProperties() { return new RepositoryItemHyperLinkEdit(); }
        public new RepositoryItemHyperLinkEdit Properties { get { return (RepositoryItemHyperLinkEdit)base.Properties; } }
        public event OpenLinkEventHandler OpenLink;
        internal override void ApplyProperties()
        {
            base.ApplyProperties();
            ReadOnly = true;
            if (Properties.Appearance.HasFont) Font = new Font(Properties.Appearance.Font, FontStyle.Underline);
            if (!Properties.Appearance.Options.UseForeColor) ForeColor = Color.Blue;
        }
        protected override void OnClick(EventArgs e)
        {
            base.OnClick(e);
            var args = new OpenLinkEventArgs(EditValue ?? Text);
            OpenLink?.Invoke(this, args);
            string link = Convert.ToString(args.EditValue);
            if (!args.Handled && link.Length > 0)
                try { System.Diagnostics.Process.Start(link); } catch (Exception) { }
        }
    }

    /// <summary>Common part of ComboBoxEdit and ImageComboBoxEdit: a ComboBox whose extra editor buttons raise ButtonClick.</summary>
    public abstract class ComboEditBase : ComboBox, ISupportInitialize
    {
        internal ComboEditBase() { }
        public object StyleController { get; set; }
        public object MenuManager { get; set; }
        public event ButtonPressedEventHandler ButtonClick;
        public event EventHandler EditValueChanged;
        internal abstract RepositoryItemButtonEdit ButtonProperties { get; }
        internal abstract IList SourceItems { get; }

        internal void ApplyProperties()
        {
            var p = ButtonProperties;
            DropDownStyle = p.TextEditStyle == TextEditStyles.Standard && !p.ReadOnly ? ComboBoxStyle.DropDown : ComboBoxStyle.DropDownList;
            bool same = Items.Count == SourceItems.Count;
            for (int i = 0; same && i < Items.Count; i++) same = ReferenceEquals(Items[i], SourceItems[i]);
            if (!same)
            {
                object selected = SelectedItem;
                BeginUpdate();
                Items.Clear();
                foreach (object o in SourceItems) Items.Add(o);
                EndUpdate();
                if (selected != null && Items.Contains(selected)) SelectedItem = selected;
            }
            Styles.LayoutButtons(this, p.Buttons, b => ButtonClick?.Invoke(this, new ButtonPressedEventArgs(b)));
        }

        protected override void OnSelectedIndexChanged(EventArgs e) { base.OnSelectedIndexChanged(e); EditValueChanged?.Invoke(this, EventArgs.Empty); }
        protected override void OnTextChanged(EventArgs e) { base.OnTextChanged(e); if (SelectedIndex < 0) EditValueChanged?.Invoke(this, EventArgs.Empty); }
        protected override void OnDropDown(EventArgs e)
        {
            base.OnDropDown(e);
            foreach (EditorButton b in ButtonProperties.Buttons)
                if (b.Kind == ButtonPredefines.Combo) ButtonClick?.Invoke(this, new ButtonPressedEventArgs(b));
        }
        public void BeginInit() { }
        public void EndInit() { ApplyProperties(); }
    }

    public class ComboBoxEdit : ComboEditBase
    {
        readonly RepositoryItemComboBox properties = new RepositoryItemComboBox();
        public ComboBoxEdit() { properties.Appearance.Target = this; properties.PropertiesChanged += (s, e) => ApplyProperties(); }
        public RepositoryItemComboBox Properties { get { return properties; } }
        internal override RepositoryItemButtonEdit ButtonProperties { get { return properties; } }
        internal override IList SourceItems { get { return properties.Items; } }
        public object EditValue
        {
            get { return SelectedItem ?? (DropDownStyle == ComboBoxStyle.DropDownList ? null : Text); }
            set
            {
                int i = value == null ? -1 : Items.IndexOf(value);
                if (i < 0 && value != null) for (int k = 0; k < Items.Count; k++) if (Convert.ToString(Items[k]) == Convert.ToString(value)) i = k;
                if (i >= 0) SelectedIndex = i;
                else { SelectedIndex = -1; if (DropDownStyle != ComboBoxStyle.DropDownList) Text = Convert.ToString(value); }
            }
        }
    }

    public class ImageComboBoxEdit : ComboEditBase
    {
        readonly RepositoryItemImageComboBox properties = new RepositoryItemImageComboBox();
        public ImageComboBoxEdit() { properties.Appearance.Target = this; properties.TextEditStyle = TextEditStyles.DisableTextEditor; properties.PropertiesChanged += (s, e) => ApplyProperties(); }
        public RepositoryItemImageComboBox Properties { get { return properties; } }
        internal override RepositoryItemButtonEdit ButtonProperties { get { return properties; } }
        internal override IList SourceItems { get { return properties.Items; } }
        public object EditValue
        {
            get { return (SelectedItem as ImageComboBoxItem)?.Value; }
            set { SelectedItem = properties.Items.GetItem(value); }
        }
    }

    public class CheckEdit : CheckBox, ISupportInitialize
    {
        readonly RepositoryItemCheckEdit properties = new RepositoryItemCheckEdit();
        SuperToolTip superTip; ToolTip tip;
        public CheckEdit()
        {
            properties.Appearance.Target = this;
            properties.PropertiesChanged += (s, e) => { if (properties.Caption.Length > 0) Text = properties.Caption; AutoCheck = !properties.ReadOnly; };
        }
        public RepositoryItemCheckEdit Properties { get { return properties; } }
        public object StyleController { get; set; }
        public object MenuManager { get; set; }
        public event EventHandler EditValueChanged;
        public object EditValue { get { return Checked; } set { Checked = value != null && !(value is DBNull) && Convert.ToBoolean(value); } }
        public SuperToolTip SuperTip
        {
            get { return superTip; }
            set { superTip = value; if (tip == null) tip = new ToolTip(); tip.SetToolTip(this, value?.ToText() ?? ""); }
        }
        protected override void OnCheckedChanged(EventArgs e) { base.OnCheckedChanged(e); EditValueChanged?.Invoke(this, EventArgs.Empty); }
        public void BeginInit() { }
        public void EndInit() { }
    }

    public class PictureEdit : PictureBox, ISupportInitialize
    {
        readonly RepositoryItemPictureEdit properties = new RepositoryItemPictureEdit();
        public PictureEdit()
        {
            SizeMode = PictureBoxSizeMode.CenterImage;
            properties.Appearance.Target = this;
            properties.PropertiesChanged += (s, e) => { if (properties.BorderStyle != BorderStyles.Default) BorderStyle = Styles.ToWinForms(properties.BorderStyle); };
        }
        public RepositoryItemPictureEdit Properties { get { return properties; } }
        public object MenuManager { get; set; }
        public event EventHandler EditValueChanged;
        public object EditValue
        {
            get
            {
                if (Image == null || properties.PictureStoreMode != PictureStoreMode.ByteArray) return Image;
                using (var ms = new MemoryStream()) { Image.Save(ms, System.Drawing.Imaging.ImageFormat.Png); return ms.ToArray(); }
            }
            set
            {
                if (value is byte[] && ((byte[])value).Length > 0) Image = System.Drawing.Image.FromStream(new MemoryStream((byte[])value));
                else Image = value as Image;
                EditValueChanged?.Invoke(this, EventArgs.Empty);
            }
        }
        public void BeginInit() { }
        public void EndInit() { }
    }

    public class ProgressBarControl : ProgressBar, ISupportInitialize
    {
        readonly RepositoryItemProgressBar properties = new RepositoryItemProgressBar();
        public ProgressBarControl()
        {
            properties.PropertiesChanged += (s, e) =>
            {
                int min = Math.Max(0, properties.Minimum), max = Math.Max(min, properties.Maximum);
                if (max < Minimum) { Minimum = min; Maximum = max; } else { Maximum = max; Minimum = min; }
                Step = properties.Step;
                if (!properties.StartColor.IsEmpty) ForeColor = properties.StartColor;
            };
        }
        public RepositoryItemProgressBar Properties { get { return properties; } }
        public object MenuManager { get; set; }
        public event EventHandler EditValueChanged;
        public object EditValue { get { return Value; } set { Position = value == null || value is DBNull ? Minimum : Convert.ToInt32(value); } }
        public int Position
        {
            get { return Value; }
            set { Value = Math.Max(Minimum, Math.Min(Maximum, value)); EditValueChanged?.Invoke(this, EventArgs.Empty); }
        }
        public void Decrement(int value) { Position = Value - value; }
        public void BeginInit() { }
        public void EndInit() { }
    }

    public class RadioGroup : Panel, ISupportInitialize
    {
        readonly RepositoryItemRadioGroup properties = new RepositoryItemRadioGroup();
        int selected = -1;
        public RadioGroup()
        {
            properties.Appearance.Target = this;
            properties.PropertiesChanged += (s, e) => BuildButtons();
        }
        public RepositoryItemRadioGroup Properties { get { return properties; } }
        public object MenuManager { get; set; }
        public event EventHandler SelectedIndexChanged;
        public event EventHandler EditValueChanged;
        public int SelectedIndex
        {
            get { return selected; }
            set
            {
                if (value == selected) return;
                selected = value;
                for (int i = 0; i < Controls.Count; i++) ((RadioButton)Controls[i]).Checked = i == value;
                SelectedIndexChanged?.Invoke(this, EventArgs.Empty);
                EditValueChanged?.Invoke(this, EventArgs.Empty);
            }
        }
        public object EditValue
        {
            get { return selected >= 0 && selected < properties.Items.Count ? properties.Items[selected].Value : null; }
            set { for (int i = 0; i < properties.Items.Count; i++) if (Equals(properties.Items[i].Value, value)) SelectedIndex = i; }
        }
        void BuildButtons()
        {
            BorderStyle = properties.BorderStyle == BorderStyles.NoBorder ? System.Windows.Forms.BorderStyle.None : System.Windows.Forms.BorderStyle.FixedSingle;
            Controls.Clear();
            int n = properties.Items.Count;
            bool vertical = n > 0 && ClientSize.Height >= n * 22;
            for (int i = 0; i < n; i++)
            {
                int index = i;
                var rb = new RadioButton { Text = properties.Items[i].Description, Enabled = properties.Items[i].Enabled, Checked = i == selected, AutoSize = false };
                if (vertical) rb.Bounds = new Rectangle(4, 2 + i * 22, ClientSize.Width - 8, 22);
                else rb.Bounds = new Rectangle(4 + i * (ClientSize.Width - 8) / n, Math.Max(0, (ClientSize.Height - 22) / 2), (ClientSize.Width - 8) / n, 22);
                rb.CheckedChanged += (s, e) => { if (rb.Checked) SelectedIndex = index; };
                Controls.Add(rb);
            }
        }
        protected override void OnSizeChanged(EventArgs e) { base.OnSizeChanged(e); if (properties.Items.Count > 0) BuildButtons(); }
        public void BeginInit() { }
        public void EndInit() { BuildButtons(); }
    }

    /// <summary>A list box that draws each ImageListBoxItem with its image from the ImageList (an ImageCollection or ImageList).</summary>
    public class ImageListBoxControl : ListBox, ISupportInitialize
    {
        public ImageListBoxControl() { DrawMode = DrawMode.OwnerDrawFixed; ItemHeight = 18; }
        public object ImageList { get; set; }
        protected override void OnDrawItem(DrawItemEventArgs e)
        {
            e.DrawBackground();
            if (e.Index < 0 || e.Index >= Items.Count) return;
            object item = Items[e.Index];
            var ili = item as ImageListBoxItem;
            Image img = null;
            if (ili != null && ili.ImageIndex >= 0)
            {
                var coll = ImageList as ImageCollection;
                var list = ImageList as ImageList;
                img = coll != null ? coll.Images[ili.ImageIndex] : list != null && ili.ImageIndex < list.Images.Count ? list.Images[ili.ImageIndex] : null;
            }
            int x = e.Bounds.X + 2;
            if (img != null) { e.Graphics.DrawImage(img, new Rectangle(x, e.Bounds.Y + 1, 16, 16)); }
            x += 20;
            TextRenderer.DrawText(e.Graphics, Convert.ToString(item), e.Font, new Rectangle(x, e.Bounds.Y, e.Bounds.Right - x, e.Bounds.Height),
                e.ForeColor, TextFormatFlags.VerticalCenter | TextFormatFlags.Left | TextFormatFlags.EndEllipsis);
            e.DrawFocusRectangle();
        }
        public void BeginInit() { }
        public void EndInit() { }
    }

    public class BaseCheckedListBoxControl : CheckedListBox, ISupportInitialize
    {
        public new class CheckedItemCollection : IEnumerable
        {
            readonly CheckedListBox.CheckedItemCollection items;
            internal CheckedItemCollection(CheckedListBox.CheckedItemCollection items) { this.items = items; }
            public int Count { get { return items.Count; } }
            public object this[int index] { get { return items[index]; } }
            public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
        }
        public new CheckedItemCollection CheckedItems { get { return new CheckedItemCollection(base.CheckedItems); } }
        public void BeginInit() { }
        public void EndInit() { }
    }

    public class CheckedListBoxControl : BaseCheckedListBoxControl { }
}
