// Stand-in for DevExpress WinForms (not served by any registry): DevExpress.Utils (appearance objects, alignment enums,
// image collection, key shortcut, layout options, super tool tips, tool tip controller), DevExpress.LookAndFeel,
// DevExpress.Skins, DevExpress.UserSkins.OfficeSkins and DevExpress.Data.SummaryItemType. Look-and-feel and skins only
// keep the names they are given; appearance objects pass their font and colours on to the Windows Forms control.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using System.Xml;

namespace DevExpress.Utils
{
    public enum DefaultBoolean { True, False, Default }
    public enum HorzAlignment { Default, Near, Center, Far }
    public enum VertAlignment { Default, Top, Center, Bottom }
    public enum WordWrap { Default, Wrap, NoWrap }
    public enum ToolTipAnchor { Default, Object, Cursor }

    public class AppearanceOptions
    {
        public bool UseFont { get; set; }
        public bool UseForeColor { get; set; }
        public bool UseBackColor { get; set; }
        public bool UseTextOptions { get; set; }
        public void Reset() { UseFont = UseForeColor = UseBackColor = UseTextOptions = false; }
    }

    public class TextOptions
    {
        internal AppearanceObject Owner;
        HorzAlignment h; VertAlignment v; WordWrap w;
        public HorzAlignment HAlignment { get { return h; } set { h = value; Owner?.Changed(); } }
        public VertAlignment VAlignment { get { return v; } set { v = value; Owner?.Changed(); } }
        public WordWrap WordWrap { get { return w; } set { w = value; Owner?.Changed(); } }

        internal ContentAlignment ToContentAlignment()
        {
            int col = h == HorzAlignment.Center ? 1 : h == HorzAlignment.Far ? 2 : 0;
            int row = v == VertAlignment.Top ? 0 : v == VertAlignment.Bottom ? 2 : 1;
            return (ContentAlignment)(1 << (row * 4 + col));
        }
    }

    /// <summary>Font, colours and text options; when it belongs to a control, what is set is applied to it.</summary>
    public class AppearanceObject
    {
        Font font; Color fore = Color.Empty, back = Color.Empty;
        internal Control Target;
        internal event EventHandler AppearanceChanged;
        public AppearanceObject() { TextOptions = new TextOptions { Owner = this }; Options = new AppearanceOptions(); }
        internal AppearanceObject(Control target) : this() { Target = target; }

        public Font Font { get { return font ?? Target?.Font ?? Control.DefaultFont; } set { font = value; Options.UseFont = true; Changed(); } }
        public Color ForeColor { get { return fore; } set { fore = value; Options.UseForeColor = true; Changed(); } }
        public Color BackColor { get { return back; } set { back = value; Options.UseBackColor = true; Changed(); } }
        public Color BackColor2 { get; set; }
        public AppearanceOptions Options { get; private set; }
        public TextOptions TextOptions { get; private set; }
        internal bool HasFont { get { return font != null; } }

        public virtual void Reset() { font = null; fore = back = Color.Empty; Options.Reset(); Changed(); }

        internal void Changed()
        {
            if (Target != null)
            {
                if (font != null) Target.Font = font;
                if (!fore.IsEmpty) Target.ForeColor = fore;
                if (!back.IsEmpty)
                {
                    // A text box cannot be see-through: it takes the usual form colour instead.
                    try { Target.BackColor = back; }
                    catch (ArgumentException) { Target.BackColor = Color.FromArgb(255, Target.Parent?.BackColor ?? SystemColors.Control); }
                }
                if (Target is Label && (TextOptions.HAlignment != HorzAlignment.Default || TextOptions.VAlignment != VertAlignment.Default))
                    ((Label)Target).TextAlign = TextOptions.ToContentAlignment();
            }
            AppearanceChanged?.Invoke(this, EventArgs.Empty);
        }

        internal void WriteTo(XmlWriter w, string name)
        {
            w.WriteStartElement("Appearance");
            w.WriteAttributeString("name", name);
            if (font != null) w.WriteAttributeString("font", new FontConverter().ConvertToInvariantString(font));
            if (!fore.IsEmpty) w.WriteAttributeString("fore", ColorTranslator.ToHtml(fore));
            if (!back.IsEmpty) w.WriteAttributeString("back", ColorTranslator.ToHtml(back));
            w.WriteEndElement();
        }

        internal void ReadFrom(XmlElement e)
        {
            if (e.HasAttribute("font")) Font = (Font)new FontConverter().ConvertFromInvariantString(e.GetAttribute("font"));
            if (e.HasAttribute("fore")) ForeColor = ColorTranslator.FromHtml(e.GetAttribute("fore"));
            if (e.HasAttribute("back")) BackColor = ColorTranslator.FromHtml(e.GetAttribute("back"));
        }
    }

    public class SerializableAppearanceObject : AppearanceObject { }

    /// <summary>What a layout stream holds: one XML document of named entries.</summary>
    internal static class LayoutStream
    {
        internal static void Save(Stream stream, string kind, Action<XmlWriter> body)
        {
            var w = XmlWriter.Create(stream, new XmlWriterSettings { Indent = true, CloseOutput = false });
            w.WriteStartElement("XtraSerializer");
            w.WriteAttributeString("kind", kind);
            body(w);
            w.WriteEndElement();
            w.Flush();
        }

        internal static XmlElement Load(Stream stream)
        {
            var doc = new XmlDocument();
            doc.Load(stream);
            return doc.DocumentElement;
        }
    }

    /// <summary>Named appearances that can be written to and read from a layout stream.</summary>
    public class BaseAppearanceCollection
    {
        readonly Dictionary<string, AppearanceObject> items = new Dictionary<string, AppearanceObject>();
        internal event EventHandler Changed;
        internal AppearanceObject Get(string name)
        {
            AppearanceObject a;
            if (!items.TryGetValue(name, out a)) { a = new AppearanceObject(); a.AppearanceChanged += (s, e) => Changed?.Invoke(this, e); items[name] = a; }
            return a;
        }
        public void BeginUpdate() { }
        public void EndUpdate() { Changed?.Invoke(this, EventArgs.Empty); }
        public void SaveLayoutToStream(Stream stream)
        {
            LayoutStream.Save(stream, "Appearance", w => { foreach (var kv in items) kv.Value.WriteTo(w, kv.Key); });
        }
        public void RestoreLayoutFromStream(Stream stream)
        {
            foreach (XmlElement e in LayoutStream.Load(stream).SelectNodes("Appearance")) Get(e.GetAttribute("name")).ReadFrom(e);
        }
    }

    public class OptionsLayoutBase
    {
        public static OptionsLayoutBase FullLayout { get { return new OptionsLayoutBase(); } }
    }

    public class KeyShortcut
    {
        public KeyShortcut(Keys key) { Key = key; }
        public Keys Key { get; private set; }
    }

    public class ToolTipItem
    {
        public string Text { get; set; }
        public int LeftIndent { get; set; }
    }

    public class ToolTipTitleItem : ToolTipItem { }

    public class SuperToolTip
    {
        public SuperToolTip() { Items = new List<ToolTipItem>(); }
        public List<ToolTipItem> Items { get; private set; }
        internal string ToText() { return string.Join(Environment.NewLine, Items.ConvertAll(i => i.Text).ToArray()); }
    }

    public class ToolTipControlInfo
    {
        public ToolTipControlInfo(object obj, string text) { Object = obj; Text = text; }
        public object Object { get; set; }
        public string Text { get; set; }
    }

    public class ToolTipControllerGetActiveObjectInfoEventArgs : EventArgs
    {
        public ToolTipControllerGetActiveObjectInfoEventArgs(Control control, Point position) { SelectedControl = control; ControlMousePosition = position; }
        public Control SelectedControl { get; private set; }
        public Point ControlMousePosition { get; private set; }
        public ToolTipControlInfo Info { get; set; }
    }

    public delegate void ToolTipControllerGetActiveObjectInfoEventHandler(object sender, ToolTipControllerGetActiveObjectInfoEventArgs e);

    /// <summary>Asks its handlers for the tip of the object under the mouse of each control that uses it, and shows it.</summary>
    public class ToolTipController : Component
    {
        readonly ToolTip tip = new ToolTip();
        readonly Dictionary<Control, object> shown = new Dictionary<Control, object>();
        public ToolTipController() { }
        public ToolTipController(IContainer container) { container.Add(this); }
        public DefaultBoolean CloseOnClick { get; set; }
        public event ToolTipControllerGetActiveObjectInfoEventHandler GetActiveObjectInfo;

        internal void Attach(Control control, Control mouseSource)
        {
            mouseSource.MouseMove += (s, e) =>
            {
                var args = new ToolTipControllerGetActiveObjectInfoEventArgs(control, e.Location);
                GetActiveObjectInfo?.Invoke(this, args);
                object key = args.Info?.Object;
                object last;
                shown.TryGetValue(control, out last);
                if (Equals(key, last)) return;
                shown[control] = key;
                tip.SetToolTip(mouseSource, args.Info?.Text ?? "");
            };
        }
    }

    [Serializable]
    public class ImageCollectionStreamer
    {
        internal Image[] Images = new Image[0];
        public ImageCollectionStreamer(ImageCollection owner) { if (owner != null) Images = owner.Images.ToArray(); }
    }

    public class Images
    {
        internal readonly List<Image> List = new List<Image>();
        internal readonly Dictionary<int, string> Keys = new Dictionary<int, string>();
        public Image this[int index] { get { return index >= 0 && index < List.Count ? List[index] : null; } }
        public int Count { get { return List.Count; } }
        public void SetKeyName(int index, string name) { Keys[index] = name; }
        internal Image[] ToArray() { return List.ToArray(); }
    }

    /// <summary>A list of images; ImageListBox controls take their item images from it.</summary>
    public class ImageCollection : Component, ISupportInitialize
    {
        public ImageCollection() { Images = new Images(); }
        public ImageCollection(IContainer container) : this() { container?.Add(this); }
        public Images Images { get; private set; }
        public ImageCollectionStreamer ImageStream
        {
            get { return new ImageCollectionStreamer(this); }
            set { Images.List.Clear(); if (value != null) Images.List.AddRange(value.Images); }
        }
        public void BeginInit() { }
        public void EndInit() { }
        internal ImageList ToImageList()
        {
            var list = new ImageList();
            foreach (Image i in Images.List) list.Images.Add(i);
            return list;
        }
    }
}

namespace DevExpress.LookAndFeel
{
    public enum LookAndFeelStyle { Flat, UltraFlat, Style3D, Office2003, Skin }

    /// <summary>Keeps the skin and style names it is given; the Windows Forms controls draw themselves.</summary>
    public class UserLookAndFeel
    {
        static readonly UserLookAndFeel defaultLookAndFeel = new UserLookAndFeel(null);
        public UserLookAndFeel(object ownerControl) { SkinName = "DevExpress Style"; Style = LookAndFeelStyle.Skin; UseDefaultLookAndFeel = true; }
        public static UserLookAndFeel Default { get { return defaultLookAndFeel; } }
        public string SkinName { get; set; }
        public LookAndFeelStyle Style { get; set; }
        public bool UseDefaultLookAndFeel { get; set; }
        public bool UseWindowsXPTheme { get; set; }
    }

    public class DefaultLookAndFeel : Component
    {
        public DefaultLookAndFeel() { }
        public DefaultLookAndFeel(IContainer container) { container?.Add(this); }
        public UserLookAndFeel LookAndFeel { get { return UserLookAndFeel.Default; } }
    }
}

namespace DevExpress.Skins
{
    public class SkinManager
    {
        static readonly SkinManager defaultManager = new SkinManager();
        static bool formSkins;
        readonly System.Collections.Generic.List<System.Reflection.Assembly> assemblies = new System.Collections.Generic.List<System.Reflection.Assembly>();
        public static SkinManager Default { get { return defaultManager; } }
        public static void EnableFormSkins() { formSkins = true; }
        public void RegisterAssembly(System.Reflection.Assembly assembly) { if (!assemblies.Contains(assembly)) assemblies.Add(assembly); }
    }
}

namespace DevExpress.UserSkins
{
    public class OfficeSkins
    {
        public static void Register() { DevExpress.Skins.SkinManager.Default.RegisterAssembly(typeof(OfficeSkins).Assembly); }
    }
}

namespace DevExpress.Data
{
    public enum SummaryItemType { Sum, Min, Max, Count, Average, Custom, None }
}
