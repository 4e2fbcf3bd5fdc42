// A stand-in for DevExpress.Utils and DevExpress.LookAndFeel pieces the project's designer code names.
using System;

namespace DevExpress.Utils
{
    /// <summary>Serialized image list of a designer component (kept as it is given).</summary>
    [Serializable]
    public class ImageCollectionStreamer
    {
    }
}

namespace DevExpress.LookAndFeel
{
    public class UserLookAndFeel
    {
        public string SkinName { get; set; } = "";
        public bool UseDefaultLookAndFeel { get; set; } = true;
    }
}
