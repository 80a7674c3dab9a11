/*
 * Exposes two fixed string pairs, each a name and its lowercase, dot-ending prefix.
 */
using System.Resources;

namespace DevExpress.UserSkins
{
    public class FenbenexAgilitySkins
    {
        public FenbenexAgilitySkins()
        {
        }
        public string[] SkinInfo1
        {
            // Each read builds a new array, so caller edits never reach later reads.
            get { return new string[] { "Fenbenex2016", "fenbenex2016." }; }
        }
        public string[] SkinInfo2
        {
            get { return new string[] { "Mobile", "mobile." }; }
        }
    }
}
