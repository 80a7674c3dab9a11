/*
 * Pairs a nullable image id with a tag name string, and either may be unset.
 */
namespace Fenbenex.ImageCommon
{
    public class WsImageTagLink {
        public int? ImageId { get; set; }
        public string TagName { get; set; }
    }
}
