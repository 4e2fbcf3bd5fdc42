using System;
using System.Drawing;
using System.Drawing.Printing;
using System.Text;
using System.Windows.Forms;

namespace GarroNex
{
    /// <summary>
    /// The rich text box of the wiki page editor (WikiInfoForm): a RichTextBox that also inserts
    /// pictures, plain text and named links, marks a selection as a link, keeps its scroll
    /// position, holds its redraw while the text is reformatted and prints itself page by page.
    /// Written from its caller, with the framework's own RichTextBox members only.
    /// </summary>
    public class ExtendedRichTextBox : RichTextBox
    {
        private int updateDepth;

        /// <summary>
        /// Offset of the text's top-left corner from the visible top-left corner, in pixels.
        /// Setting it scrolls the text back to a position read before.
        /// </summary>
        public Point ScrollPos
        {
            get
            {
                Point p = GetPositionFromCharIndex(0);
                return new Point(-p.X, -p.Y);
            }
            set
            {
                if (TextLength == 0)
                    return;
                Point now = ScrollPos;
                int index = GetCharIndexFromPosition(new Point(value.X - now.X, value.Y - now.Y));
                int start = SelectionStart;
                int length = SelectionLength;
                Select(index, 0);
                ScrollToCaret();
                Select(start, length);
            }
        }

        /// <summary>Stops redrawing until the matching EndUpdate.</summary>
        public void BeginUpdate()
        {
            if (updateDepth++ == 0)
                SuspendLayout();
        }

        public void EndUpdate()
        {
            if (updateDepth == 0)
                return;
            if (--updateDepth == 0)
            {
                ResumeLayout();
                Invalidate();
            }
        }

        /// <summary>Puts a picture in place of the selection, through the clipboard.</summary>
        public void InsertImage(Image image)
        {
            if (image == null)
                return;
            IDataObject saved = Clipboard.GetDataObject();
            Clipboard.SetImage(image);
            bool wasReadOnly = ReadOnly;
            ReadOnly = false;
            Paste(DataFormats.GetFormat(DataFormats.Bitmap));
            ReadOnly = wasReadOnly;
            if (saved != null)
                Clipboard.SetDataObject(saved);
        }

        /// <summary>Puts plain text in place of the selection in the current selection font.</summary>
        public void InsertTextAsRtf(string text)
        {
            if (text == null)
                return;
            SelectedText = text;
        }

        /// <summary>
        /// Puts a named link in place of the selection: the name is shown and the link follows it
        /// hidden after a '#', so that a click reports both.
        /// </summary>
        public void InsertLink(string text, string hyperlink)
        {
            int start = SelectionStart;
            SelectedRtf = @"{\rtf1\ansi " + RtfEscape(text) + @"\v #" + RtfEscape(hyperlink) + @"\v0}";
            Select(start, text.Length + hyperlink.Length + 1);
            SetSelectionLink(true);
            Select(start + text.Length + hyperlink.Length + 1, 0);
        }

        /// <summary>Shows the selection as a link (blue, underlined) or as plain text.</summary>
        public void SetSelectionLink(bool link)
        {
            Font f = SelectionFont ?? Font;
            FontStyle style = link ? f.Style | FontStyle.Underline : f.Style & ~FontStyle.Underline;
            SelectionFont = new Font(f, style);
            SelectionColor = link ? Color.Blue : ForeColor;
        }

        /// <summary>
        /// Draws the characters from charFrom on one page and returns the index of the first one
        /// that did not fit, so the caller knows where the next page starts.
        /// </summary>
        public int Print(int charFrom, int charTo, PrintPageEventArgs e)
        {
            if (charFrom >= charTo || charFrom >= TextLength)
                return TextLength;
            string rest = Text.Substring(charFrom, Math.Min(charTo, TextLength) - charFrom);
            RectangleF area = e.MarginBounds;
            int fitted, lines;
            using (StringFormat sf = new StringFormat(StringFormatFlags.LineLimit))
            {
                e.Graphics.MeasureString(rest, Font, area.Size, sf, out fitted, out lines);
                e.Graphics.DrawString(rest.Substring(0, fitted), Font, Brushes.Black, area, sf);
            }
            return charFrom + Math.Max(fitted, 1);
        }

        private static string RtfEscape(string s)
        {
            StringBuilder sb = new StringBuilder();
            foreach (char c in s)
            {
                if (c == '\\' || c == '{' || c == '}')
                    sb.Append('\\').Append(c);
                else if (c > 127)
                    sb.Append(@"\u").Append((int)c).Append('?');
                else
                    sb.Append(c);
            }
            return sb.ToString();
        }
    }
}
