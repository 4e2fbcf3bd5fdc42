/*
 * Walks every descendant of a control and replaces the Microsoft Sans Serif or Tahoma fonts they
 * use with the system dialog font, which the static constructor picks once for Windows NT 5 and
 * later. Fix handles each child's own children before the child itself and never changes the font
 * of the control passed in. Regular fonts of the usual size take the system font outright, while
 * other sizes or styles keep their own size or style and take only the system font's face.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using GARRATO.WinForm.Controls;
namespace GarroNex
{
    /// <summary>
    /// Handles the fixing of form fonts to accomodate the desired system font settings
    /// </summary>
    public static class FormFontFixer
    {
        /// <summary>
        /// Names are matched exactly and case-sensitively through List.IndexOf.
        /// </summary>
        private static readonly List<string> m_fontsToFix = new List<string>(new string[] { "Microsoft Sans Serif", "Tahoma" });
        /// <summary>
        /// Stays null when the platform check fails, but Fix returns before reading it in that
        /// case.
        /// </summary>
        private static Font m_dialogFont;
        private static bool m_IsValidOperatingSystem;

        /// <summary>
        /// Win9x and NT versions below 5 are excluded, version 6 and later use MessageBoxFont, and
        /// version 5.x uses DialogFont.
        /// </summary>
        static FormFontFixer()
        {
            //define valid operating systems once.

            if (Environment.OSVersion.Platform == PlatformID.Win32Windows)
            {
                m_IsValidOperatingSystem = false;
            }
            else if (Environment.OSVersion.Version.Major < 5)
            {
                m_IsValidOperatingSystem = false;
            }
            else if (Environment.OSVersion.Version.Major >= 6)
            {
                m_IsValidOperatingSystem = true;
                m_dialogFont = SystemFonts.MessageBoxFont;
            }
            else
            {
                m_IsValidOperatingSystem = true;
                m_dialogFont = SystemFonts.DialogFont;
            }
        }

		public static void Fix(Control controlToFix)
		{
            if (!m_IsValidOperatingSystem) return;

            foreach (Control control in controlToFix.Controls)
            {
                if (control.Controls.Count > 0)
                    FormFontFixer.Fix(control);

                if (m_fontsToFix.IndexOf(control.Font.Name) > -1)
                {
                    bool fontSizeIsOk = true;
                    bool isDefaultTypeface = true;

                    // Only sizes strictly between 8 and 9 points count as standard: 8.25 passes,
                    // while 8 and 9 both fail.
                    if (control.Font.Size <= 8.0F || control.Font.Size >= 9.0F)
                    {
                        fontSizeIsOk = false;
                    }

                    if (control.Font.Italic || control.Font.Strikeout || control.Font.Underline || control.Font.Bold)
                    {
                        isDefaultTypeface = false;
                    }

                    // Example: 8.25pt regular Tahoma is given the shared dialog font object
                    // itself.
                    if (fontSizeIsOk && isDefaultTypeface)
                    {
                        control.Font = m_dialogFont;
                        continue;
                    }

                    // Is using odd sized font...
                    FontStyle fontStyle = FontStyle.Regular;

                    if (!isDefaultTypeface)
                    {
                        if (control.Font.Italic)
                            fontStyle |= FontStyle.Italic;

                        if (control.Font.Strikeout)
                            fontStyle |= FontStyle.Strikeout;

                        if (control.Font.Underline)
                            fontStyle |= FontStyle.Underline;

                        if (control.Font.Bold)
                            fontStyle |= FontStyle.Bold;
                    }
                    // Example: 12pt bold Microsoft Sans Serif becomes 12pt bold in the dialog
                    // font's face, while 8.25pt italic becomes italic at the dialog font's own
                    // size.
                    float newSize = m_dialogFont.SizeInPoints;

                    if (!fontSizeIsOk)
                        newSize = control.Font.SizeInPoints;

                    Font normalFont = new Font(m_dialogFont.Name, newSize, fontStyle, GraphicsUnit.Point);
                    control.Font = normalFont;
                }
            }
        }
	}//end of the static class
}
