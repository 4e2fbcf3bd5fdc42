using System;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Mime type of a file extension (handed on to the framework's map)
    /// </summary>
    public static class AyaMimeTypeMap
    {
        public static string GetMimeType(string Extension)
        {
            if (string.IsNullOrEmpty(Extension))
                return "application/octet-stream";
            if (!Extension.StartsWith("."))
                Extension = "." + Extension;
            return System.Web.MimeMapping.GetMimeMapping("file" + Extension);
        }
    }
}
