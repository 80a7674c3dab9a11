/*
 * Holds a theme name and a nullable enabled flag, which is null when unset.
 */
namespace Fenbenex.ImageCommon {
    public class WsImageTheme
    {
        public string Name { get; set; }
        public bool? IsEnabled { get; set; }
    }
}
