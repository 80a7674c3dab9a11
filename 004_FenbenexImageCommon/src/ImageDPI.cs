/*
 * Names five levels, MDPI through XXXHDPI, with implicit values zero through four in order.
 */
namespace Fenbenex.ImageCommon {
    public enum ImageDPI
    {
        MDPI,
        HDPI,
        XHDPI,
        XXHDPI,
        XXXHDPI
    }
}
