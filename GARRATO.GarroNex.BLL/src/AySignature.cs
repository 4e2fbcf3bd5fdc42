/*
 * Parses a signature code string into a canvas width and height, a client capture time and a
 * stroke path, and draws that path as a bitmap when asked. Assigning SignatureCode, through the
 * constructor or the property, runs Parse, which fills Width, Height, ClientCapturedDateTime and
 * StrokePath. Changing the code also drops any cached bitmap. SignatureBitmap draws the strokes
 * the first time it is read and keeps the image in bmSig until the code changes or Clear runs.
 * SignatureBitmapAsByteArray encodes that cached image as BMP bytes. HasSignature gates both, so a
 * blank or nearly empty stroke path gives null instead of an image.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Xml.Linq;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// 
    /// </summary>
    [Serializable()]
    public class AySignature
    {
                
		/// <summary>
		/// 
		/// </summary>
		/// <param name="signatureCode"></param>
		public AySignature(string signatureCode)
		{
			// Clear runs first so every field holds its default before the code is applied; with a
			// null or blank code the object keeps those defaults, a 300 by 100 canvas with no
			// strokes.
			this.Clear();
			
			// Because Clear left the code empty, assigning a different value here goes through the
			// setter, which already calls Parse.
			this.SignatureCode = signatureCode;
			
			// Parse runs a second time for a non-blank code; it rewrites the same fields from the
			// same string, so the outcome matches a single parse.
			if (this.SignatureCode != null && (!string.IsNullOrWhiteSpace(this.SignatureCode)))
			{
				this.Parse();
            }	
			
			
		}
		
		/// <summary>
		/// 
		/// </summary>
		public AySignature()
		{
			this.Clear();
		}
		
		/// <summary>
		/// 
		/// </summary>
		public void Clear()
		{						
			// Goes through the setter: when the previous code was non-empty this disposes the
			// cached bitmap and calls Parse, which returns at once on an empty string.
			this.SignatureCode = "";			
			this.Version = "1";			
            // Default canvas size, used until a code supplies width= and height= values.
            this.Width = 300;
            this.Height = 100;
            // DateTime.MinValue marks that no client capture time has been parsed.
            this.ClientCapturedDateTime = DateTime.MinValue;
            this.StrokePath = "";
			this.HostCapturedDateTime= new CSLA.SmartDate();
			
			// Releases the GDI+ image from an earlier SignatureBitmap read, so a reset object does
			// not keep the old drawing.
			if (this.bmSig != null)
			{
			 this.bmSig.Dispose();
			 this.bmSig= null;
			}
		}

        /// <summary>
        /// 
        /// </summary>
        private string mSignatureCode = "";

        /// <summary>
        /// 
        /// </summary>
        public string SignatureCode
        {
            get { return this.mSignatureCode; }
            set
            {
                // Only a changed value clears the cache and reparses; assigning the same string
                // keeps the existing bitmap and fields.
                if (this.mSignatureCode != value)
                {
                    this.mSignatureCode = value;
                    if (this.bmSig != null)
                    {
                        this.bmSig.Dispose();
                        this.bmSig = null;
                    }
                    this.Parse();
                }
            }
        }

        /// <summary>
        /// 
        /// </summary>
        public string StrokePath {get;set;}

        /// <summary>
        /// 
        /// </summary>
        public int Width { get; set; }

        /// <summary>
        /// 
        /// </summary>
        public int Height {get;set;}

        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        private void Parse()
        {
            Parse2();
        }

        /// <summary>
        /// New version sig code
        /// </summary>
        private void Parse2()
        {
            // A null or whitespace code leaves Width, Height, StrokePath and the capture time as
            // they were.
            if (string.IsNullOrWhiteSpace(this.SignatureCode))
			{
				return;  //notin'a do
			}
			
			//1 = no version line yet..
            Version = "1";

            // The code must contain width=, height=, captured= and a closing brace in that order,
            // and the last occurrence of each is used; a missing or misordered marker yields wrong
            // slices or an ArgumentOutOfRangeException from Substring below.
            int iWidth = this.SignatureCode.LastIndexOf("width=");
            int iHeight = this.SignatureCode.LastIndexOf("height=");
            int iCaptured = this.SignatureCode.LastIndexOf("captured=");
            int iFat = this.SignatureCode.LastIndexOf("}");
        
            // Each slice is the text between two markers: for
            // "...width=300.6height=100captured=...", iWidth+6 is the first character after width=
            // and the length runs up to height=, giving "300.6".
            string sWidth= this.SignatureCode.Substring(iWidth+6,iHeight-(iWidth+6));
            string sHeight= this.SignatureCode.Substring(iHeight+7,iCaptured-(iHeight+7));
            string sCaptured=this.SignatureCode.Substring(iCaptured+9,iFat-(iCaptured+9));
            // Everything after the last } is the stroke path: leading X separators are dropped,
            // whitespace is trimmed, and NaN coordinates become 0 so StringToPoint can read them.
            string sStroke = this.SignatureCode.Substring(iFat + 1).TrimStart('X').Trim().Replace("NaN","0");

            // A comma decimal separator becomes a dot so ParseInt can split on it, e.g. "100,5"
            // becomes "100.5".
            sHeight = sHeight.Replace(',', '.');
            sWidth = sWidth.Replace(',', '.');
            
            this.Height = ParseInt(sHeight);
            this.Width = ParseInt(sWidth);
            this.StrokePath = sStroke;
			
            // The capture text must be six colon-separated integers read as year, month, day,
            // hour, minute and second; new DateTime throws if a part is missing, non-numeric or
            // out of range, and by then Width, Height and StrokePath are already set.
            string[] cap = sCaptured.Split(':');

            this.ClientCapturedDateTime = new DateTime(
                int.Parse(cap[0]),
                int.Parse(cap[1]),
                int.Parse(cap[2]),
                int.Parse(cap[3]),
                int.Parse(cap[4]),
                int.Parse(cap[5]));
								
        }


        /// <summary>
        /// 
        /// </summary>
        /// <param name="s"></param>
        /// <returns></returns>
        private int ParseInt(string s, bool alwaysRoundDown=false)
        {
            // Empty input gives 0.
            if (string.IsNullOrEmpty(s)) { return new int(); }

            // Whole numbers go straight to int.Parse, which throws on non-numeric text.
            if (!s.Contains("."))
            {
                return int.Parse(s);
            }

            string[] parts = s.Split('.');
            
            int iLh = int.Parse(parts[0]);

            
            // alwaysRoundDown truncates, e.g. "12.9" gives 12.
            if (alwaysRoundDown || parts.Length == 1)
            {
                return iLh;
            }

            string sRh = parts[1];
            // Only the first fractional digit decides the rounding: "12.45" reads 4 and gives 12,
            // while "12.5" gives 13.
            if (sRh.Length > 1)
            {
                sRh = sRh.Substring(0, 1);
            }

            //round off
            if (int.Parse(sRh) >= 5)
            {
                return iLh + 1;
            }
            else
            {
                return iLh;
            }

            
        }

        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public bool HasSignature
        {
            get
            {
                if (string.IsNullOrWhiteSpace(this.StrokePath))
                    return false;
                return AyaBizUtils.StringOccurrences(this.StrokePath, ",") > 1;
            }
        }

        /// <summary>
        /// 
        /// </summary>
        public bool IsALikelySignature
        {
            get
            {
                if (string.IsNullOrWhiteSpace(this.StrokePath))
                    return false;
                return AyaBizUtils.StringOccurrences(this.StrokePath, ",") > 1;
            }
        }

        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        private void GenerateBitmap()
        {
            // Unless the stroke path has more than one comma, no bitmap is made and bmSig stays
            // null.
            if (!this.HasSignature)
            {
                return;
            }
                                                                      
            
            // The parsed Width and Height set the canvas size; new Bitmap throws ArgumentException
            // when either is zero or negative.
            bmSig = new System.Drawing.Bitmap(
                this.Width,
                this.Height
            );


            System.Drawing.Graphics graphics = System.Drawing.Graphics.FromImage(bmSig);
            System.Drawing.Brush brush = new System.Drawing.SolidBrush(System.Drawing.Color.White);
            
            // A white background is painted first, since a new bitmap starts out transparent.
            graphics.FillRectangle(
                brush,
                0,
                0,
                this.Width,
                this.Height
                );

            // A 3-pixel black pen draws each stroke.
            System.Drawing.Pen pen = new System.Drawing.Pen(System.Drawing.Color.Black, 3);
            var outPutLine = new List<System.Drawing.Point> { };

            // Strokes are separated by X and points within a stroke by spaces, so "10,20
            // 15,25X40,40 42,45" draws two separate polylines and the pen lift between them is not
            // joined.
            foreach (string s in this.StrokePath.Split('X'))
            {
                string[] sa= s.Trim().Split(' ');

                if (sa.Length == 0)
                {
                    continue;
                }

                // The point list is reused across strokes, so it is emptied before each one.
                outPutLine.Clear();
                System.Drawing.Drawing2D.GraphicsPath aPath = new System.Drawing.Drawing2D.GraphicsPath();

                foreach (string sc in sa)
                {
                    outPutLine.Add(StringToPoint(sc));
                }               
                               
                // AddLines connects consecutive points; unreadable tokens arrive as (0,0) from
                // StringToPoint and are joined in like any other point.
                aPath.AddLines(outPutLine.ToArray());
                graphics.DrawPath(pen, aPath);
                aPath.Dispose();
                aPath = null;
            }

            if (graphics != null) { graphics.Dispose(); }
        }

        /// <summary>
        /// Attempt to convert string to point safely
        /// </summary>
        /// <param name="s"></param>
        /// <returns></returns>
        private static System.Drawing.Point StringToPoint(string s)
        {
            // Blank tokens and tokens without a comma become the origin instead of throwing.
            if (string.IsNullOrWhiteSpace(s))
            {
                return new System.Drawing.Point(0, 0);
            }

            if (!s.Contains(','))
            {
                return new System.Drawing.Point(0, 0);
            }

            string[] p = s.Split(',');

            // A dot anywhere means decimal coordinates, parsed with the invariant culture and
            // rounded with Math.Round's default to-even rule: "12.5,40.6" gives (12, 41), whereas
            // ParseInt would round 12.5 up to 13.
            if (s.Contains('.'))
            {
                //decimals, not integers
                return new System.Drawing.Point(
                    Convert.ToInt32(Math.Round(Convert.ToDouble(p[0], System.Globalization.CultureInfo.InvariantCulture))),
                    Convert.ToInt32(Math.Round(Convert.ToDouble(p[1], System.Globalization.CultureInfo.InvariantCulture)))
                    );
            }


            // Integer tokens that int.Parse rejects with FormatException map to (0,0); "3,4,5"
            // uses only its first two parts.
            try
            {
                return new System.Drawing.Point(
                    int.Parse(p[0]),
                    int.Parse(p[1])
                );
            }
            catch (FormatException)
            {
                return new System.Drawing.Point(0, 0);
            }
        }

        /// <summary>
        /// 
        /// </summary>
        private System.Drawing.Bitmap bmSig;

        /// <summary>
        /// 
        /// </summary>
        public System.Drawing.Bitmap SignatureBitmap
        {
            get
            {
                // The bitmap is drawn on first read and reused until SignatureCode changes or
                // Clear disposes it; null is returned when there is no signature.
                if (bmSig == null && this.HasSignature)
                {
                    GenerateBitmap();
                }

                return bmSig;
            }
        }

        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public byte[] SignatureBitmapAsByteArray
        {
            get
            {
                // Returns null instead of an empty array when there is nothing to draw.
                if (!this.HasSignature) { return null; }

                using (System.IO.MemoryStream mStream = new System.IO.MemoryStream())
                {
                    // Saves as uncompressed BMP into a fresh stream, so each read produces a new
                    // array from the cached bitmap.
                    this.SignatureBitmap.Save(mStream, System.Drawing.Imaging.ImageFormat.Bmp);
                    return mStream.ToArray();
                }
            }
        }

        /// <summary>
        /// 
        /// </summary>
        public DateTime ClientCapturedDateTime { get; set; }

        /// <summary>
        /// 
        /// </summary>
        public CSLA.SmartDate HostCapturedDateTime { get; set; }

        /// <summary>
        /// 
        /// </summary>
        public string Version { get; set; }
    }
}
