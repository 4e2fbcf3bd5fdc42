// Stand-in for the SautinSoft HtmlToRtf / RtfToHtml converters, written from the callers in the
// wiki form (Serial, output format, image options, ConvertString). It converts paragraphs, line
// breaks, bold, italic, underline and embedded PNG/JPEG pictures; other formatting is dropped.
using System;
using System.Collections;
using System.Drawing;
using System.IO;
using System.Text;
using System.Text.RegularExpressions;
using System.Web;

/// <summary>A picture taken out of an RTF document by RtfToHtml.Converter.</summary>
public class SautinImage
{
    /// <summary>
    /// The HTML-to-RTF converter turns the input into tag and text tokens with one regex and writes
    /// RTF control words as it meets each tag, with a fixed Arial header. Pictures go into the RTF
    /// as hex only when they are inline base64 data URIs. The RTF-to-HTML converter reads the input
    /// one character at a time and counts group depth. It does this so it can skip destination
    /// groups up to their closing brace and gather a picture group's hex digits. At that brace the
    /// picture is decoded and emitted as an img tag, and an instance of this class is added to the
    /// caller's list.
    /// </summary>
    public Image Img;
}

namespace SautinSoft.HtmlToRtf
{
    public enum eOutputTextFormat { Rtf, Text }

    public class Converter
    {
        public string Serial { get; set; }
        public eOutputTextFormat OutputTextFormat { get; set; } = eOutputTextFormat.Rtf;
        public bool PreserveImages { get; set; }

        public string ConvertString(string html)
        {
            if (html == null) html = "";
            StringBuilder sb = new StringBuilder();
            bool rtf = OutputTextFormat == eOutputTextFormat.Rtf;
            if (rtf) sb.Append(@"{\rtf1\ansi\deff0{\fonttbl{\f0 Arial;}}\f0\fs20 ");
            Regex token = new Regex(@"<(/?)([a-zA-Z0-9]+)([^>]*)>|([^<]+)", RegexOptions.Singleline);
            foreach (Match m in token.Matches(html))
            {
                if (m.Groups[4].Success)
                {
                    string text = HttpUtility.HtmlDecode(Regex.Replace(m.Groups[4].Value, @"\s+", " "));
                    sb.Append(rtf ? Escape(text) : text);
                    continue;
                }
                bool close = m.Groups[1].Value == "/";
                string tag = m.Groups[2].Value.ToLowerInvariant();
                switch (tag)
                {
                    case "br": sb.Append(rtf ? @"\line " : "\r\n"); break;
                    case "p": case "div": case "h1": case "h2": case "h3": case "li": case "tr":
                        if (close) sb.Append(rtf ? @"\par " : "\r\n"); break;
                    case "b": case "strong": if (rtf) sb.Append(close ? @"\b0 " : @"\b "); break;
                    case "i": case "em": if (rtf) sb.Append(close ? @"\i0 " : @"\i "); break;
                    case "u": if (rtf) sb.Append(close ? @"\ulnone " : @"\ul "); break;
                    case "img":
                        if (rtf && PreserveImages && !close) sb.Append(Picture(m.Groups[3].Value));
                        break;
                }
            }
            if (rtf) sb.Append("}");
            return sb.ToString();
        }

        private static string Picture(string attributes)
        {
            Match src = Regex.Match(attributes, "src\\s*=\\s*[\"']data:image/(png|jpeg|jpg);base64,([^\"']+)[\"']", RegexOptions.IgnoreCase);
            if (!src.Success) return "";
            byte[] data = Convert.FromBase64String(src.Groups[2].Value);
            int w = 100, h = 100;
            using (Image img = Image.FromStream(new MemoryStream(data))) { w = img.Width; h = img.Height; }
            StringBuilder sb = new StringBuilder();
            sb.Append(@"{\pict").Append(src.Groups[1].Value.ToLowerInvariant() == "png" ? @"\pngblip" : @"\jpegblip");
            sb.Append(@"\picw").Append(w).Append(@"\pich").Append(h).Append(' ');
            foreach (byte b in data) sb.Append(b.ToString("x2"));
            sb.Append('}');
            return sb.ToString();
        }

        internal static string Escape(string text)
        {
            StringBuilder sb = new StringBuilder();
            foreach (char c in text)
            {
                if (c == '\\' || c == '{' || c == '}') sb.Append('\\').Append(c);
                else if (c > 127) sb.Append(@"\u").Append((int)(short)c).Append('?');
                else sb.Append(c);
            }
            return sb.ToString();
        }
    }
}

namespace SautinSoft.RtfToHtml
{
    public enum eOutputFormat { HTML_32, HTML_401, HTML_5, XHTML_10 }
    public enum eImageFormat { Jpeg, Png, Gif, Bmp }

    public class ImageStyleOptions
    {
        public bool PreserveImages { get; set; } = true;
        public eImageFormat ImagesFormat { get; set; } = eImageFormat.Png;
        public bool IncludeImageInHtml { get; set; } = true;
    }

    public class Converter
    {
        public string Serial { get; set; }
        public eOutputFormat OutputFormat { get; set; } = eOutputFormat.HTML_401;
        public ImageStyleOptions ImageStyle { get; } = new ImageStyleOptions();

        public string ConvertString(string rtf)
        {
            return ConvertString(rtf, null);
        }

        /// <summary>Converts RTF to HTML; pictures found are added to images as SautinImage.</summary>
        public string ConvertString(string rtf, ArrayList images)
        {
            if (rtf == null) rtf = "";
            bool xhtml = OutputFormat == eOutputFormat.XHTML_10;
            string br = xhtml ? "<br />" : "<br>";
            StringBuilder html = new StringBuilder();
            StringBuilder para = new StringBuilder();
            bool bold = false, italic = false, underline = false;
            int depth = 0, skipDepth = -1, pictDepth = -1, imageNo = 0;
            StringBuilder pictHex = null;
            string pictKind = null;
            int i = 0;
            while (i < rtf.Length)
            {
                char c = rtf[i];
                if (c == '{') { depth++; i++; continue; }
                if (c == '}')
                {
                    if (depth == pictDepth)
                    {
                        string tag = Picture(pictHex.ToString(), images, ++imageNo);
                        if (tag != null) para.Append(tag);
                        pictDepth = -1; pictHex = null;
                    }
                    if (depth == skipDepth) skipDepth = -1;
                    depth--; i++; continue;
                }
                if (c == '\\')
                {
                    i++;
                    if (i >= rtf.Length) break;
                    char n = rtf[i];
                    if (n == '\\' || n == '{' || n == '}') { if (skipDepth < 0 && pictDepth < 0) para.Append(HttpUtility.HtmlEncode(n.ToString())); i++; continue; }
                    if (n == '*') { if (skipDepth < 0) skipDepth = depth; i++; continue; }
                    if (n == '\'')
                    {
                        if (skipDepth < 0 && pictDepth < 0 && i + 2 < rtf.Length)
                            para.Append(HttpUtility.HtmlEncode(((char)Convert.ToInt32(rtf.Substring(i + 1, 2), 16)).ToString()));
                        i += 3; continue;
                    }
                    Match w = Regex.Match(rtf.Substring(i), @"^([a-zA-Z]+)(-?\d+)? ?");
                    if (!w.Success) { i++; continue; }
                    i += w.Length;
                    string word = w.Groups[1].Value;
                    string arg = w.Groups[2].Value;
                    if (skipDepth >= 0) continue;
                    switch (word)
                    {
                        case "fonttbl": case "colortbl": case "stylesheet": case "info": case "header": case "footer":
                            skipDepth = depth; break;
                        case "pict": pictDepth = depth; pictHex = new StringBuilder(); pictKind = null; break;
                        case "pngblip": pictKind = "png"; break;
                        case "jpegblip": pictKind = "jpeg"; break;
                        case "par": html.Append(Paragraph(para.ToString())); para.Length = 0; break;
                        case "line": para.Append(br); break;
                        case "tab": para.Append("&#9;"); break;
                        case "b": bold = arg != "0"; para.Append(bold ? "<b>" : "</b>"); break;
                        case "i": italic = arg != "0"; para.Append(italic ? "<i>" : "</i>"); break;
                        case "ul": underline = true; para.Append("<u>"); break;
                        case "ulnone": if (underline) para.Append("</u>"); underline = false; break;
                        case "u":
                            if (arg.Length > 0 && pictDepth < 0) { para.Append("&#" + ((int)short.Parse(arg) & 0xFFFF) + ";"); if (i < rtf.Length && rtf[i] == '?') i++; }
                            break;
                    }
                    if (pictDepth >= 0 && pictKind == null && (word == "wmetafile" || word == "emfblip")) pictKind = "none";
                    continue;
                }
                if (c == '\r' || c == '\n') { i++; continue; }
                if (pictDepth >= 0) { if (Uri.IsHexDigit(c)) pictHex.Append(c); }
                else if (skipDepth < 0) para.Append(HttpUtility.HtmlEncode(c.ToString()));
                i++;
            }
            if (para.Length > 0) html.Append(Paragraph(para.ToString()));
            return html.ToString();
        }

        private static string Paragraph(string inner)
        {
            return "<p>" + inner + "</p>\r\n";
        }

        private string Picture(string hex, ArrayList images, int number)
        {
            if (!ImageStyle.PreserveImages || hex.Length < 2) return null;
            byte[] data = new byte[hex.Length / 2];
            for (int k = 0; k < data.Length; k++) data[k] = Convert.ToByte(hex.Substring(k * 2, 2), 16);
            Image img;
            try { img = Image.FromStream(new MemoryStream(data)); }
            catch (ArgumentException) { return null; }
            if (images != null) images.Add(new SautinImage { Img = img });
            string ext = ImageStyle.ImagesFormat == eImageFormat.Jpeg ? "jpg" : ImageStyle.ImagesFormat.ToString().ToLowerInvariant();
            string end = OutputFormat == eOutputFormat.XHTML_10 ? " />" : ">";
            if (ImageStyle.IncludeImageInHtml)
            {
                string mime = ext == "jpg" ? "jpeg" : ext;
                return "<img src=\"data:image/" + mime + ";base64," + Convert.ToBase64String(data) + "\"" + end;
            }
            return "<img src=\"image" + number + "." + ext + "\"" + end;
        }
    }
}
