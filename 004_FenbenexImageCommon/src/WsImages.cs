/*
 * Holds one image record with its id, theme, name, extension and nullable width and height.
 */
namespace Fenbenex.ImageCommon {
    public class WsImages
    {
        public int? ImageId { get; set; }
        public string Theme { get; set; }
        public string Name { get; set; }
        public string Ext { get; set; }
        /// <summary>
        /// There is one array per ImageDPI member, named to match, and each may be null.
        /// </summary>
        public byte[] MDPI { get; set; }
        public byte[] HDPI { get; set; }
        public byte[] XHDPI { get; set; }
        public byte[] XXHDPI { get; set; }
        public byte[] XXXHDPI { get; set; }
        public short? Width { get; set; }
        public short? Height { get; set; }
    }
}
