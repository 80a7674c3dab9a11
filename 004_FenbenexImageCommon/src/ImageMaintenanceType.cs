/*
 * Names four kinds of maintenance work, and ImageEditor, as value zero, is the default.
 */
namespace Fenbenex.ImageCommon {
    public enum ImageMaintenanceType {
        ImageEditor,
        TagEditor,
        ThemeEditor,
        ImportExport
    }
}
