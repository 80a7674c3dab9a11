/*
 * Holds only a tag Name, which is null until it is set.
 */
namespace Fenbenex.ImageCommon {
    public class WsImageTag
    {
        public string Name { get; set; }
    }
}
