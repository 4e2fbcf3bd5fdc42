using System;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// A smaller, lighter copy of LocalizedText
    /// only has Key and DisplayText data
    /// </summary>
    [Serializable()]
    public class LocalizedTextPortable
    {
        private string mKey;
        private string mDisplayText;

        public string Key { get { return mKey; } set { mKey = value; } }
        public string DisplayText { get { return mDisplayText; } set { mDisplayText = value; } }

    }
}
