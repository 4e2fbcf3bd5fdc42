using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using CSLA;
using CSLA.Core;
using CSLA.Data;
using GARRATO.Data;
using System.Data;

namespace GARRATO.GarroNex.BLL
{
    [Serializable()]
    public class WikiPage : BusinessBase
    {

        //private constructor forces use of factory method
        private WikiPage()
        {
            mID = Guid.NewGuid();
            InternalOnly = true;
            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();
            mCreator = Guid.Empty;
            mModifier = Guid.Empty;
            Title = "";
            RootObjectID = Guid.Empty;
            RootObjectType = RootObjectTypes.Nothing;
            mExactObjectType = RootObjectTypes.Nothing;
            mContent = new byte[0];
        }

        //properties
        private Guid mID;
        private SmartDate mCreated;
        private SmartDate mModified;
        private bool mInternalOnly;
        private Guid mCreator;
        private Guid mModifier;
        private RootObjectTypes mRootObjectType;
        private RootObjectTypes mExactObjectType;
        private Guid mRootObjectID = Guid.Empty;
        private string mTitle;
        private byte[] mContent;
        private bool bReadOnly;
        //property readers
        public Guid ID
        {
            get { return mID; }
        }
        public string Created
        {
            get { return mCreated.ToString(); }
        }

        public string Modified
        {
            get { return mModified.ToString(); }
        }

        public Guid Creator
        {
            get { return mCreator; }
        }

        public Guid Modifier
        {
            get { return mModifier; }
        }

        public Guid RootObjectID
        {
            get { return mRootObjectID; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (!mRootObjectID.Equals(value))
                {
                    mRootObjectID = value;
                    BrokenRules.Assert("RootObjectID", "Error.Object.RequiredFieldEmpty,WikiPage.Label.RootObjectID", "RootObjectID", value == Guid.Empty);
                    MarkDirty();
                }
            }
        }
        public RootObjectTypes RootObjectType
        {
            get { return mRootObjectType; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (!mRootObjectType.Equals(value))
                {
                    mRootObjectType = value;
                    BrokenRules.Assert("RootObjectType", "Error.Object.RequiredFieldEmpty,WikiPage.Label.RootObjectType", "RootObjectType", value == RootObjectTypes.Nothing);
                    MarkDirty();
                }
            }
        }

        public RootObjectTypes ExactRootObjectType
        {
            get { return mExactObjectType; }
        }

        public bool InternalOnly
        {
            get { return mInternalOnly; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (!mInternalOnly.Equals(value))
                {
                    mInternalOnly = value;
                    MarkDirty();
                }
            }
        }

        //---------------------------------------------------------
        //MODEL PROPERTY
        //---------------------------------------------------------

        //UI searchable description
        public string Title
        {
            get { return mTitle; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mTitle != value)
                {
                    mTitle = value;
                    BrokenRules.Assert("NameLength", "Error.Object.FieldLengthExceeded255,WikiPage.Label.Title", "Title", value.Length > 255);
                    MarkDirty();
                }
            }
        }

        public bool HasDirtyContent { set { if (value) { MarkDirty(); } } }

        public bool HasContent { get { return mContent.GetLength(0) > 0; } }



        public string GetContentAsPlainText
        {
            get
            {
                string sContent = GetContentAsString;
                sContent = sContent.Replace("<br/>", "\r\n");
                sContent = sContent.Replace("<br>", "\r\n");

                sContent = System.Text.RegularExpressions.Regex.Replace(sContent, @"<[^>]+?>", ""); //Strips HTML
                //Not in clean html but some old data may have it so filter in case its there
                sContent = AyaBizUtils.rxAyaImageTags.Replace(sContent, ""); //Strips AyaImage (Embedded images)
                sContent = AyaBizUtils.rxAyaLinks.Replace(sContent, ""); //Strips Aya: style links

                sContent = sContent.Replace("&nbsp;", " ");
                sContent = sContent.Replace("&gt;", ">");
                sContent = sContent.Replace("&lt;", "<");

                return sContent;
            }
        }
        public string GetContentAsWBIReadyHTML(bool bForEditing)
        {

            String sContent = GetContentAsString;

            //hrefs first due to rules below
            List<String> lHrefTags = new List<String>();

            if (!bForEditing)
            {
                //Placeholder href tags so they don't get modified
                MatchCollection allHrefTags = AyaBizUtils.rxAllHrefTags.Matches(sContent);
                foreach (Match m in allHrefTags)
                {
                    sContent = sContent.Replace(m.Value, "[PH:" + m.Index.ToString() + "]");
                }


                //Identify and hotlink URLS and email URLS

                List<String> HTTPURLS = new List<string>();
                List<String> MAILURLS = new List<string>();
                List<String> WWWURLS = new List<string>();

                lHrefTags.Clear();
                //http & mailto taken out
                sContent = sContent.Replace("http://", "");
                sContent = sContent.Replace("mailto://", "");

                //order is important
                //URL with protocol
                foreach (Match _m in AyaBizUtils.rxAllUrlsWithProtocol.Matches(sContent))
                {
                    if (!HTTPURLS.Contains(_m.Value)) HTTPURLS.Add(_m.Value);
                }
                //Email without protocol
                foreach (Match _m in AyaBizUtils.rxEmailWithoutProtocol.Matches(sContent))
                {
                    if (!MAILURLS.Contains(_m.Groups["url"].Value)) MAILURLS.Add(_m.Groups["url"].Value);
                }
                //Website urls without protocol
                foreach (Match _m in AyaBizUtils.rxWebsiteUrlsWithoutProtocol.Matches(sContent))
                {
                    if (!WWWURLS.Contains(_m.Groups["url"].Value)) WWWURLS.Add(_m.Groups["url"].Value);
                }

                //match those and make them hotlinks (otherwise they get mangled by the next rules
                foreach (String _s in HTTPURLS)
                {
                    sContent = sContent.Replace(_s, "<a href=\"" + _s + "\" target=\"_blank\">" + _s + "</a>");
                }
                foreach (String _s in MAILURLS)
                {
                    sContent = sContent.Replace(_s, "<a href=\"mailto://" + _s + "\" target=\"_blank\">" + _s + "</a>");
                }
                foreach (String _s in WWWURLS)
                {
                    sContent = sContent.Replace(_s, "<a href=\"http://" + _s + "\" target=\"_blank\">" + _s + "</a>");
                }

                //ORDER IS VERY IMPORTANT HERE
                //Replace placeholders in Href tags with actual href tags now they won't be tampered with
                //Make all URLS in href tags open in a new target window, was done in the editor but old data needs it here
                foreach (Match m in allHrefTags)
                {
                    String s = m.Value;
                    if (!AyaBizUtils.rsHrefContainsTargetTag.IsMatch(s))
                    {
                        s = s.Replace("\">", "\" target=\"_blank\">");
                    }
                    sContent = sContent.Replace("[PH:" + m.Index.ToString() + "]", s);
                }

            }//end for editing section

            //Parse AyaImages markup and make image links
            foreach (Match m in AyaBizUtils.rxAyaImageTags.Matches(sContent))
                sContent = sContent.Replace(m.Value, "<img src=\"AyaImage.ashx?id=" + m.Groups["guid"].Value + "\">");

            //Aya URL to links
            if (!bForEditing)
            {
                foreach (Match _m in AyaBizUtils.rxAyaLinks.Matches(sContent))
                {
                    TypeAndID tid = TypeAndID.ParseAyaURL(_m.Value);
                    if (tid != null)
                    {
                        //Construct URL
                        String sUrl = "";

                        switch (tid.RootObjectType)
                        {
                            case RootObjectTypes.Part:
                                sUrl = "PartInventoryView.aspx?id=" + tid.ID.ToString();
                                break;
                            case RootObjectTypes.WikiPage:
                                sUrl = "Wiki?id=" + tid.ID.ToString();
                                break;
                            default:
                                if (tid.ID == Guid.Empty)
                                {
                                    sUrl = tid.RootObjectType.ToString() + "Edit.aspx";
                                }
                                else
                                {
                                    sUrl = tid.RootObjectType.ToString() + "Edit.aspx?id=" + tid.ID.ToString();
                                }
                                break;
                        }

                        //Get name of object
                        String linkedObjName = System.Net.WebUtility.HtmlEncode(NameFetcher.GetItem(tid).RecordName);

                        //replace the aya url link markup with an HTML link and return
                        //Examples of how these are displayed in various webbrowsers:
                        //https://stackoverflow.com/questions/1419819/how-do-i-make-a-hyperlink-go-to-a-new-tab-instead-of-a-new-window
                        //'_blank' - the contents are displayed in a separate window/tab, which is unnamed. A new unnamed window/tab is created with every click. (some Browser Compatibility Issues)
                        sContent = sContent.Replace(_m.Value, "<a href=\"" + sUrl + "\"target=\"_blank\">" + linkedObjName + "</a>");
                    }
                }

            }//end for editing section

            //Parse Workorder Aya links and turn into hyperlinks
            if (!bForEditing) //Not needed for editing, screws things up
            {
                foreach (Match m in AyaBizUtils.rxAyaWOLinks.Matches(sContent))
                {
                    Guid WOId = Guid.Empty;
                    WorkorderTypes type = WorkorderTypes.Service;
                    switch (m.Groups[1].Value.ToLowerInvariant())
                    {

                        case "quote:":
                            type = WorkorderTypes.Quote;
                            break;
                        case "pm:":
                            type = WorkorderTypes.PreventiveMaintenance;
                            break;

                    }
                    WOId = WorkorderInternalIDFetcher.GetItem(m.Groups[2].Value, type);
                    String _url = "WorkorderEdit.aspx?id=" + WOId.ToString();//default to service type workorder

                    if (!WOId.Equals(Guid.Empty))
                        if (AyaBizUtils.InYourRegion(ObjectRegionIDFetcher.ObjectRegion(new TypeAndID(RootObjectTypes.Workorder, WOId))))
                            sContent = sContent.Replace(m.Value, "<a href=\"" + _url + "\"target=\"_blank\">" + m.Value + "</a>");

                }

            }//end for editing section

            return sContent;
        }

        public string GetContentAsRIReadyHTML(bool bForEditing, String baseSiteURL)
        {
            String sContent = GetContentAsString;

            //hrefs first due to rules below
            List<String> lHrefTags = new List<String>();

            if (!bForEditing)
            {
                //Placeholder href tags so they don't get modified
                MatchCollection allHrefTags = AyaBizUtils.rxAllHrefTags.Matches(sContent);
                foreach (Match m in allHrefTags)
                {
                    sContent = sContent.Replace(m.Value, "[PH:" + m.Index.ToString() + "]");
                }

                //Identify and hotlink URLS and email URLS
                List<String> HTTPURLS = new List<string>();
                List<String> MAILURLS = new List<string>();
                List<String> WWWURLS = new List<string>();
                lHrefTags.Clear();
                //http & mailto taken out
                sContent = sContent.Replace("http://", "");
                sContent = sContent.Replace("mailto://", "");
                //order counts do the URL with protocol first
                //URL with protocol
                foreach (Match _m in AyaBizUtils.rxAllUrlsWithProtocol.Matches(sContent))
                {
                    if (!HTTPURLS.Contains(_m.Value)) HTTPURLS.Add(_m.Value);
                }
                //Email without protocol
                foreach (Match _m in AyaBizUtils.rxEmailWithoutProtocol.Matches(sContent))
                {
                    if (!MAILURLS.Contains(_m.Groups["url"].Value)) MAILURLS.Add(_m.Groups["url"].Value);
                }
                //Website urls without protocol
                foreach (Match _m in AyaBizUtils.rxWebsiteUrlsWithoutProtocol.Matches(sContent))
                {
                    if (!WWWURLS.Contains(_m.Groups["url"].Value)) WWWURLS.Add(_m.Groups["url"].Value);
                }

                //match those and make them hotlinks (otherwise later rules will mangle them)
                foreach (String _s in HTTPURLS)
                {
                    sContent = sContent.Replace(_s, "<a href=\"" + _s + "\" target=\"_blank\">" + _s + "</a>");
                }
                foreach (String _s in MAILURLS)
                {
                    sContent = sContent.Replace(_s, "<a href=\"mailto://" + _s + "\" target=\"_blank\">" + _s + "</a>");
                }
                foreach (String _s in WWWURLS)
                {
                    sContent = sContent.Replace(_s, "<a href=\"http://" + _s + "\" target=\"_blank\">" + _s + "</a>");
                }

                //ORDER IS VERY IMPORTANT HERE
                //Replace placeholders in Href tags with actual href tags now they won't be tampered with
                //Make all URLS in href tags open in a new target window, was done in the editor but old data needs it here
                foreach (Match m in allHrefTags)
                {
                    String s = m.Value;
                    if (!AyaBizUtils.rsHrefContainsTargetTag.IsMatch(s))
                    {
                        s = s.Replace("\">", "\" target=\"_blank\">");
                    }
                    sContent = sContent.Replace("[PH:" + m.Index.ToString() + "]", s);
                }

            }//end for editing section

            //Parse AyaImages markup and make image links
            foreach (Match m in AyaBizUtils.rxAyaImageTags.Matches(sContent))
                sContent = sContent.Replace(m.Value, "<img src=\"" + baseSiteURL + "ayImage/view/" + m.Groups["guid"].Value + "\">");


            //Aya URL to links
            if (!bForEditing)
            {
                foreach (Match _m in AyaBizUtils.rxAyaLinks.Matches(sContent))
                {
                    TypeAndID tid = TypeAndID.ParseAyaURL(_m.Value);
                    if (tid != null)
                    {
                        //Construct URL
                        String sUrl = "";

                        if (tid.RootObjectType == RootObjectTypes.Nothing)
                        {//Not supported
                            sUrl = baseSiteURL;
                        }
                        else
                        {
                            if (tid.ID == Guid.Empty)
                            {
                                sUrl = tid.RootObjectType.ToString() + "/edit/";
                            }
                            else
                            {
                                sUrl = tid.RootObjectType.ToString() + "/edit/" + tid.ID.ToString();
                            }
                        }


                        //Get name of object
                        String linkedObjName = System.Net.WebUtility.HtmlEncode(NameFetcher.GetItem(tid).RecordName);

                        //replace the aya url link markup with an HTML link and return
                        //Examples of how these are displayed in various webbrowsers:
                        //https://stackoverflow.com/questions/1419819/how-do-i-make-a-hyperlink-go-to-a-new-tab-instead-of-a-new-window
                        //'_blank' - the contents are displayed in a separate window/tab, which is unnamed. A new unnamed window/tab is created with every click. (some Browser Compatibility Issues)
                        sContent = sContent.Replace(_m.Value, "<a href=\"" + sUrl + "\"target=\"_blank\">" + linkedObjName + "</a>");
                    }
                }

            }//end for editing section

            //Parse Workorder Aya links and turn into hyperlinks
            //find aya urls: aya://<type>/<Id>

            //aya://workorder/10010
            //aya://Service/10010
            //aya://service/10010  <-- shown in W.O. window
            //aya://service/4526377654  <--- shown in workorder grid on workorder browser
            if (!bForEditing) //Not needed for editing, screws things up
            {
                foreach (Match m in AyaBizUtils.rxAyaWOLinks.Matches(sContent))


                {
                    Guid WOId = Guid.Empty;
                    WorkorderTypes type = WorkorderTypes.Service;
                    switch (m.Groups[1].Value.ToLowerInvariant())
                    {
                        case "quote:":
                            type = WorkorderTypes.Quote;
                            break;
                        case "pm:":
                            type = WorkorderTypes.PreventiveMaintenance;
                            break;

                    }
                    WOId = WorkorderInternalIDFetcher.GetItem(m.Groups[2].Value, type);
                    //build url

                    String _url = String.Empty;

                    switch (type)
                    {
                        case WorkorderTypes.Service:
                            _url = baseSiteURL + "Workorder/edit/" + WOId.ToString();
                            break;
                        case WorkorderTypes.Quote:
                            _url = baseSiteURL + "Workorder/edit/" + WOId.ToString();
                            break;
                        case WorkorderTypes.PreventiveMaintenance:
                            _url = baseSiteURL + "Workorder/edit/" + WOId.ToString();
                            break;

                    }
                    sContent = sContent.Replace(m.Value, "<a href=\"" + _url + "\"target=\"_blank\">" + m.Value + "</a>");
                }

            }//end for editing section


            //Get content from body tags (WBI doesn't support it)
            //Note this is not a clean html file (that's ok for this)

            System.Text.RegularExpressions.RegexOptions rxoptions = System.Text.RegularExpressions.RegexOptions.Singleline | System.Text.RegularExpressions.RegexOptions.IgnoreCase;
            System.Text.RegularExpressions.Match theBodyMatch = new System.Text.RegularExpressions.Regex("<body>(?<theBody>.*)</body>", rxoptions).Match(sContent);
            string theBody = string.Empty;
            System.Text.RegularExpressions.Match theStyleMatch = new System.Text.RegularExpressions.Regex("<style(?<theStyle>.*)</style>", rxoptions).Match(sContent);
            string theStyle = string.Empty;
            if (theStyleMatch.Success)
                theStyle = theStyleMatch.Groups["theStyle"].Value;

            if (theBodyMatch.Success)
                theBody = theBodyMatch.Groups["theBody"].Value;

            //Fall back to everything if the user provided broken up html from a clean html export
            if (string.IsNullOrWhiteSpace(theBody) || !string.IsNullOrWhiteSpace(sContent))
                theBody = sContent;

            //If editing just return the body
            if (bForEditing)
                return theBody;

            //Else return style and body for display
            if (string.IsNullOrWhiteSpace(theStyle))
                return theBody;
            else
                return "<style " + theStyle + "</style>\r\n" + theBody;
        }

        public string GetStyleContentOnly()
        {
            String sContent = GetContentAsString;
            System.Text.RegularExpressions.RegexOptions rxoptions = System.Text.RegularExpressions.RegexOptions.Singleline | System.Text.RegularExpressions.RegexOptions.IgnoreCase;
            System.Text.RegularExpressions.Regex rx = new System.Text.RegularExpressions.Regex("<style(?<theStyle>.*)</style>", rxoptions);

            var styleMatch = rx.Match(sContent);
            string theStyle = string.Empty;
            if (styleMatch.Success)
            {
                theStyle = styleMatch.Groups["theStyle"].Value;
                return "<style " + theStyle + "</style>";
            }
            else
            {
                //return empty
                return "<style></style>";
            }
        }

        public string GetFileListContentForWBI()
        {
            bool bAyaFileReadOnly = AyaBizUtils.Right("Object.AyaFile") < 3;
            bool bShowAyaFiles = AyaBizUtils.Right("Object.AyaFile") > 1;

            //Add files
            StringBuilder sb = new StringBuilder();

            if (bShowAyaFiles)
            {
                AyaFileList sl = AyaFileList.GetList(ID);


                if (sl.Count != 0)  //empty list
                {

                    sb.Append("<ul>");
                    foreach (AyaFileList.AyaFileListInfo fi in sl)
                    {
                        if (fi.FileType != AyaFileType.EmbeddedWikiImage)
                        {
                            sb.Append("<li><a href=\"AyaFileHandler.ashx?id=");
                            sb.Append(fi.LT_O_AyaFile.Value.ToString());
                            sb.Append("\">");
                            sb.Append(System.Net.WebUtility.HtmlEncode(fi.LT_O_AyaFile.Display));
                            sb.Append("</a>");
                            sb.Append("&nbsp;-&nbsp;");
                            sb.Append(fi.LT_AyaFile_Label_FileSize);
                            sb.Append("&nbsp;&nbsp;&nbsp;[");
                            sb.Append(System.Net.WebUtility.HtmlEncode(fi.LT_Common_Label_Creator.Display));
                            sb.Append("&nbsp;");
                            sb.Append(fi.LT_Common_Label_Created);
                            sb.Append("]&nbsp;");
                            if (!bAyaFileReadOnly)
                            {
                                sb.Append("<a href=\"AyaFileHandler.ashx?id=");
                                sb.Append(fi.LT_O_AyaFile.Value.ToString());
                                sb.Append("&action=Delete\" onClick=\"return confirm_delete();\">");
                                sb.Append("<img src=\"graphics/Delete16.png\">");
                                sb.Append("</a>");

                            }

                            sb.Append("</li>");
                        }
                    }
                    sb.Append("</ul>");
                }
            }
            return sb.ToString();
        }

        public Boolean WikiFileReadOnly { get { return AyaBizUtils.Right("Object.AyaFile") < 3; } }

        [Serializable()]
        public struct WikiFileInfo
        {
            public String Name { get; set; }
            public String Id { get; set; }
            public String Size { get; set; }
            public String Creator { get; set; }
            public String Created { get; set; }
        }

        public List<WikiFileInfo> GetFileListContentForRI()
        {
            bool bShowAyaFiles = AyaBizUtils.Right("Object.AyaFile") > 1;

            //Add files
            List<WikiFileInfo> lFileInfo = new List<WikiFileInfo>();

            if (bShowAyaFiles)
            {
                AyaFileList sl = AyaFileList.GetList(ID);


                if (sl.Count != 0)  //empty list
                {

                    foreach (AyaFileList.AyaFileListInfo fi in sl)
                    {
                        if (fi.FileType != AyaFileType.EmbeddedWikiImage)
                        {
                            WikiFileInfo wfi = new WikiFileInfo();
                            wfi.Id = fi.LT_O_AyaFile.Value.ToString();
                            wfi.Name = fi.LT_O_AyaFile.Display;
                            wfi.Size = fi.LT_AyaFile_Label_FileSize;
                            wfi.Creator = fi.LT_Common_Label_Creator.Display;
                            wfi.Created = fi.LT_Common_Label_Created.ToString();
                            lFileInfo.Add(wfi);

                        }
                    }
                }
            }
            return lFileInfo;
        }



        public void SetContentFromWBI(String sContent)
        {
            //Convert any images to AyaImage Placeholders:
            foreach (Match m in AyaBizUtils.rxImages.Matches(sContent))
            {
                String sGuid = AyaBizUtils.rxGuid.Match(m.Value).Value;
                if (!String.IsNullOrEmpty(sGuid))
                {
                    sContent = sContent.Replace(m.Value, "[AyaImage:" + sGuid + "]");
                }
            }
            SetContent(sContent);
        }


        public string GetContentAsString { get { return Encoding.Unicode.GetString(AyaBizUtils.Decompress(mContent)); } }

        public MemoryStream GetContent()
        {
            return new MemoryStream(AyaBizUtils.Decompress(mContent));
        }

        public void SetContent(String sContent)
        {
            using (MemoryStream mStream = new MemoryStream(Encoding.Unicode.GetBytes(sContent)))
            {
                SetContent(mStream);
            }
        }

        public void SetContent(MemoryStream mStream)
        {
            mStream.Position = 0;
            byte[] btArr = new byte[mStream.Length];
            mStream.Read(btArr, 0, Convert.ToInt32(mStream.Length));
            mContent = AyaBizUtils.Compress(btArr);
            MarkDirty();
        }

        private Nullable<bool> bCanWiki;
        public Boolean CanWiki
        {
            get
            {
                if (!bCanWiki.HasValue) bCanWiki = ShowWikiLink(RootObjectTypes.WikiPage, mID);
                return bCanWiki.Value;

            }
        }

        private void ThrowSetError()
        {
            throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.WikiPage")));
        }

        public override string ToString()
        {
            return "WikiPage" + this.mID.ToString();
        }

        public override bool Equals(object obj)
        {
            if (obj == null || GetType() != obj.GetType()) { return false; }
            WikiPage tmI = (WikiPage)obj;
            return (this.mID == tmI.mID);
        }

        public override int GetHashCode()
        {
            return ("WikiPage" + mID.ToString()).GetHashCode();
        }



        //Used by search only
        public static SearchResult GetSearchResult(Guid ID, String[] searchTerms)
        {
            if (AyaBizUtils.Right("Object.WikiPage") < 2) return new SearchResult();

            SearchResult retResult = new SearchResult();
            //Constuct ID that is suitable for this search result
            WikiPage myItem=null;
            try
            {
                myItem = GetItem(ID);
            }
            catch { return retResult; }

            StringBuilder sb = new StringBuilder();


            //AND if it's for a ROOT OBJECT the search results are returned for (all types), 
            //ensure the user has the rights individually for whatever the wiki page is linked to
            retResult.Description = NameFetcher.GetItem(new TypeAndID(myItem.RootObjectType, myItem.RootObjectID)).RecordName;

            retResult.AncestorRootObjectID = myItem.RootObjectID;
            retResult.AncestorRootObjectType = myItem.RootObjectType;
            retResult.Created = myItem.mCreated;
            retResult.Modified = myItem.mModified;
            retResult.Creator = myItem.Creator;
            retResult.Modifier = myItem.Modifier;
            //Exclude objects not in our region (CORE filter in search)
            if (!AyaBizUtils.InYourRegion(ObjectRegionIDFetcher.ObjectRegion(new TypeAndID(retResult.AncestorRootObjectType, retResult.AncestorRootObjectID))))
            {
                return new SearchResult();
            }

            if (retResult.AncestorRootObjectType != RootObjectTypes.Workorder)
                if (AyaBizUtils.Right("Object." + retResult.AncestorRootObjectType.ToString()) < 2)
                    return new SearchResult();//The user doesn't have search rights to see this wiki page!   






            sb.Append(myItem.Title);
            sb.Append(" ");
            sb.Append(myItem.GetContentAsPlainText.Replace("\r\n", " "));

            ExtractAndRank CRRanker = new ExtractAndRank();
            CRRanker.Process(sb.ToString().Trim(), searchTerms);

            retResult.Extract = CRRanker.Extract;
            retResult.Rank = CRRanker.Ranking;

            retResult.AncestorRootObjectID = ID;
            retResult.AncestorRootObjectType = RootObjectTypes.WikiPage;



            return retResult;

        }

        public static bool ShowWikiLink(TypeAndID tid)
        {
            return ShowWikiLink(tid.RootObjectType, tid.ID);
        }
        public static bool ShowWikiLink(RootObjectTypes oType, Guid RootObjectID)
        {

            bool bAllowed = AyaBizUtils.Right("Object.WikiPage") > 1;
            bool bGlobalAllowed = AyaBizUtils.Right("Object.GlobalWikiPage") > 1;
            if (oType == RootObjectTypes.Global) return bGlobalAllowed;
            if (!bAllowed) return false;

            //users can always see their own page to manage their own page
            if (oType == RootObjectTypes.User && RootObjectID == User.CurrentThreadUserID) { return true; }

            if (AyaBizUtils.Right(oType) > 1) return true;
            return false;
        }
        public static bool CanEditWikiPage(TypeAndID tid)
        {
            return CanEditWikiPage(tid.RootObjectType, tid.ID);
        }
        public static bool CanEditWikiPage(RootObjectTypes oType, Guid RootObjectID)
        {
            if (!ShowWikiLink(oType, RootObjectID)) return false;

            bool bAllowed = AyaBizUtils.Right("Object.WikiPage") > 2;
            bool bGlobalAllowed = AyaBizUtils.Right("Object.GlobalWikiPage") > 2;
            if (oType == RootObjectTypes.Global) return bGlobalAllowed;
            if (!bAllowed) return false;

            //users can always see their own page to manage their own page
            if (oType == RootObjectTypes.User && RootObjectID == User.CurrentThreadUserID) { return true; }


            if (AyaBizUtils.Right(oType) > 2) return true;
            return false;
        }

        //get by ID
        public static WikiPage GetItem(Guid ID)
        {
            return (WikiPage)DataPortal.Fetch(new Criteria(ID, null, null, RootObjectTypes.Nothing));
        }

        //Get by root object
        public static WikiPage GetItem(TypeAndID tid)
        {
            if (tid.RootObjectType == RootObjectTypes.WikiPage)
                return GetItem(tid.ID);


            RootObjectTypes typ = tid.RootObjectType;

            if (tid.RootObjectType == RootObjectTypes.WorkorderItem ||
                tid.RootObjectType == RootObjectTypes.WorkorderService ||
                tid.RootObjectType == RootObjectTypes.WorkorderPreventiveMaintenance ||
                tid.RootObjectType == RootObjectTypes.WorkorderQuote ||
                tid.RootObjectType == RootObjectTypes.WorkorderPreventiveMaintenanceTemplate ||
                tid.RootObjectType == RootObjectTypes.WorkorderQuoteTemplate)
            {
                typ = tid.RootObjectType;
                tid = new TypeAndID(RootObjectTypes.Workorder, tid.ID);
            }



            WikiPage wk = (WikiPage)DataPortal.Fetch(new Criteria(Guid.Empty, null, tid, typ));
            wk.mExactObjectType = typ;


            if (wk.IsNew)
            {
                wk = (WikiPage)wk.Save();
            }



            return wk;

        }//end get by tid

        public static void DeleteItem(Guid ID)
        {
            DataPortal.Delete(new Criteria(ID, null, null, RootObjectTypes.Nothing));
        }

        internal static void DeleteItem(Guid ID, IDbTransaction transaction)
        {
            DataPortal.Delete(new Criteria(ID, transaction, null, RootObjectTypes.Nothing));
        }

        public static Boolean HasWiki(Guid objectId)
        {
            return WikiPageExistanceChecker.WikiPageExists(objectId);
        }

        internal static bool DuplicateItem(TypeAndID SourceTypeAndId, TypeAndID DestTypeAndId)
        {
            //Don't support copy to if dest object already has wiki
            if (DestTypeAndId.RootObjectType == RootObjectTypes.WikiPage)
                throw new NotSupportedException("Wikipage is not a valid destination object type for duplicate item");
            if (HasWiki(DestTypeAndId.ID))
                throw new NotSupportedException("Destination already has a Wikipage");
            //Can't copy from something with no content
            WikiPage SourceWikiPage = GetItem(SourceTypeAndId);
            if (SourceWikiPage.IsNew)
                throw new NotSupportedException("Source Wikipage specified does not exist");

            RootObjectTypes typ = DestTypeAndId.RootObjectType;

            if (DestTypeAndId.RootObjectType == RootObjectTypes.WorkorderItem ||
                DestTypeAndId.RootObjectType == RootObjectTypes.WorkorderService ||
                DestTypeAndId.RootObjectType == RootObjectTypes.WorkorderPreventiveMaintenance ||
                DestTypeAndId.RootObjectType == RootObjectTypes.WorkorderQuote ||
                DestTypeAndId.RootObjectType == RootObjectTypes.WorkorderPreventiveMaintenanceTemplate ||
                DestTypeAndId.RootObjectType == RootObjectTypes.WorkorderQuoteTemplate)
            {
                typ = DestTypeAndId.RootObjectType;
                DestTypeAndId = new TypeAndID(RootObjectTypes.Workorder, DestTypeAndId.ID);
            }

            WikiPage dest = (WikiPage)DataPortal.Fetch(new Criteria(Guid.Empty, null, DestTypeAndId, typ));
            dest.mExactObjectType = typ;
            dest.Title = SourceWikiPage.Title;
            dest.mContent = SourceWikiPage.mContent;

            //fetch list of files for source
            AyaFileList AyaFiles = AyaFileList.GetList(SourceWikiPage.ID);
            if (AyaFiles.Count != 0)
            {
                foreach (AyaFileList.AyaFileListInfo fi in AyaFiles)
                {
                    if (fi.FileType != AyaFileType.EmbeddedWikiImage)
                    {
                        AyaFile SourceFile = AyaFile.GetItem(fi.LT_O_AyaFile.Value);
                        //attach them to new wiki record too
                        AyaFile oNewFile = AyaFile.NewItem();
                        oNewFile.RootObjectID = dest.ID;
                        oNewFile.RootObjectType = RootObjectTypes.WikiPage;
                        oNewFile.Name = SourceFile.Name;
                        oNewFile.FileType = AyaFileType.WikiFile;
                        oNewFile.SetContent(SourceFile.GetContent());
                        oNewFile.Save();
                    }


                }
            }


            if (dest.IsNew)
            {
                dest = (WikiPage)dest.Save();
            }



            return true;

        }


        public void AddFile(String sPath)
        {
            if (System.IO.File.Exists(sPath))
            {
                AyaFile part = AyaFile.NewItem();
                part.RootObjectID = ID;
                part.RootObjectType = RootObjectTypes.WikiPage;
                part.Name = System.IO.Path.GetFileName(sPath);
                part.FileType = AyaFileType.WikiFile;
                part.SetContent(System.IO.File.ReadAllBytes(sPath));
                part.Save();
            }
        }


        //PRIVATE STUFF - mostly framework boilerplate from csla code generator
        #region Private

        [Serializable()]
        private class Criteria
        {
            public Guid ID;
            public IDbTransaction transaction;
            public TypeAndID TID;
            public RootObjectTypes ActualObjectType;
            public Criteria(Guid _ID, IDbTransaction _transaction, TypeAndID _TID, RootObjectTypes _actualObjectType)
            {
                ID = _ID;
                transaction = _transaction;
                TID = _TID;
                ActualObjectType = _actualObjectType;
            }
        }


        #region Data Access

        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;

            SafeDataReader dr = null;

            try
            {
                if (crit.TID != null)
                {
                    dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aWikiPage WHERE aRootObjectID=@ID;", crit.TID.ID);

                    if (!dr.Read())
                    {
                        if (dr != null) { dr.Close(); }
                        //No wiki page found for ID so create a template to return to the user
                        mRootObjectID = crit.TID.ID;
                        mRootObjectType = crit.TID.RootObjectType;

                        String pageTitle = "";
                        if (crit.ActualObjectType != RootObjectTypes.Nothing)
                        {
                            pageTitle = LocalizedTextTable.GetLocalizedTextDirect("O.WikiPage") + " - " + NameFetcher.GetItem(new TypeAndID(crit.ActualObjectType, crit.TID.ID)).RecordName;

                        }
                        else
                        {
                            pageTitle = LocalizedTextTable.GetLocalizedTextDirect("O.WikiPage") + " - " + NameFetcher.GetItem(crit.TID).RecordName;
                        }
                        SetContent(pageTitle);

                        bReadOnly = AyaBizUtils.Right("Object.WikiPage") < 3;
                        return;

                    }
                }
                else
                {
                    dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aWikiPage WHERE aID=@ID;", crit.ID);

                    if (!dr.Read())
                    {
                        DBUtil.ThrowFetchError("WikiPage ID: " + crit.ID.ToString());
                    }
                }

                mID = dr.GetGuid("aID");
                mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
                mCreator = dr.GetGuid("aCreator");
                mModifier = dr.GetGuid("aModifier");
                mInternalOnly = dr.GetBoolean("AINTERNALONLY");
                Title = dr.GetString("aTitle");




                RootObjectID = dr.GetGuid("aRootObjectID");
                RootObjectType = (RootObjectTypes)dr.GetInt16("aRootObjectType");

                int iObjectSize = dr.GetInt32("aWObjectSize");

                mContent = new byte[iObjectSize];

                dr.GetBytes("aWObject", 0, mContent, 0, mContent.Length);


                if (dr != null) { dr.Close(); }

            }
            finally
            {
                if (dr != null) { dr.Close(); }
            }

            MarkOld();
            bReadOnly = AyaBizUtils.Right("Object.WikiPage") < 3;
        }//DataPortal_Fetch

        protected override void DataPortal_Update()
        {
            if (!IsNew)
            {
                //PERFORM DB UPDATE TIMESTAMP CHECK
                DBUtil.CheckSafeToUpdate(mModified.Date, mID, "aWikiPage");

            }

            if (this.IsDeleted)
                throw new NotSupportedException("WikiPage->Update->Delete: not supported for this object, call the static/shared WikiPage.DeleteItem() method instead");

            DateTime dtLastUpdate = DBUtil.CurrentWorkingDateTime;

            DBCommandWrapper cmd = null;

            if (IsNew)
                cmd = DBUtil.GetCommandFromSQL("INSERT INTO aWikiPage (aID, aInternalOnly, aCreated,aModified,aCreator,aModifier, aRootObjectID, aRootObjectType, aTitle,aWObject,aWObjectSize) VALUES (@ID,@InternalOnly,@Created,@Modified,@CurrentUserID,@CurrentUserID, @RootObjectID,@RootObjectType, @Title,@WObject,@WObjectSize)");
            else
                cmd = DBUtil.GetCommandFromSQL("UPDATE aWikiPage SET aID=@ID, aInternalOnly=@InternalOnly,aModified=@Modified,aModifier=@CurrentUserID, aRootObjectID=@RootObjectID,aRootObjectType=@RootObjectType,aTitle=@Title, aWObject=@WObject,aWObjectSize=@WObjectSize WHERE aID=@ID");

            cmd.AddInParameter("@ID", DbType.Guid, mID);
            cmd.AddInParameter("@InternalOnly", DbType.Boolean, mInternalOnly);

            cmd.AddInParameter("@Title", DbType.String, mTitle);

            cmd.AddInParameter("@RootObjectID", DbType.Guid, mRootObjectID);
            cmd.AddInParameter("@RootObjectType", DbType.Int16, (int)mRootObjectType);
            cmd.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
            cmd.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated).DBValue);
            cmd.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(dtLastUpdate));
            cmd.AddInParameter("@WObject", DbType.Object, mContent);
            cmd.AddInParameter("@WObjectSize", DbType.Int32, mContent.GetLength(0));



            using (IDbConnection cn = DBUtil.DB.GetConnection())
            {
                cn.Open();
                IDbTransaction tr = cn.BeginTransaction();
                try
                {
                    DBUtil.DB.ExecuteNonQuery(cmd, tr);


                    DBUtil.ProcessKeywords(tr, mID, RootObjectTypes.WikiPage, IsNew, AyaBizUtils.Break(false, GetContentAsPlainText));
                    MarkOld();
                    tr.Commit();
                }
                catch
                {

                    tr.Rollback();

                    throw;
                }
                finally
                {
                    cn.Close();
                }

            }//endusing
            mModified.Date = dtLastUpdate;
        }//end update

        protected override void DataPortal_Delete(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;

            //need to loop thru all wiki pages for this object and delete all of them


            List<Guid> lWikiPages = new List<Guid>();
            SafeDataReader dr = DBUtil.GetReaderFromSQLString("SELECT aID FROM aWikiPage WHERE aRootObjectID=@ID", crit.ID);
            while (dr.Read())
            {
                lWikiPages.Add(dr.GetGuid("aID"));
            }
            dr.Close();


            DBCommandWrapper cmd = DBUtil.GetCommandFromSQL("DELETE FROM aWikiPage WHERE aID = @ID;");
            cmd.AddInParameter("@ID", DbType.Guid, crit.ID);
            //DELETE ASSOCIATED AYAFILEUPLOAD(S)

            DBCommandWrapper cmdAyaFiles = DBUtil.GetCommandFromSQL("DELETE FROM aFile WHERE aRootObjectID = @ID;");
            cmdAyaFiles.AddInParameter("@ID", DbType.Guid, crit.ID);


            using (IDbConnection cn = DBUtil.DB.GetConnection())
            {
                cn.Open();
                IDbTransaction tr = null;

                if (crit.transaction != null)
                    tr = crit.transaction;
                else
                    tr = cn.BeginTransaction();
                try
                {
                    foreach (Guid itm in lWikiPages)
                    {
                        DeleteItem(itm, tr);
                    }
                    DBUtil.DB.ExecuteNonQuery(cmdAyaFiles, tr);
                    DBUtil.DB.ExecuteNonQuery(cmd, tr);

                    DBUtil.RemoveKeywords(tr, RootObjectTypes.WikiPage, crit.ID);
                    if (crit.transaction == null)
                        tr.Commit();
                    cn.Close();
                }
                catch
                {
                    tr.Rollback();

                    throw;
                }
                finally
                {
                    cn.Close();
                }

            }//endusing

        }//end delete

        #endregion //Data Access



        #endregion

        //OVERIDES 
        public override bool IsValid
        {
            get
            {
                return base.IsValid;
            }
        }
        public override bool IsDirty
        {
            get
            {
                return base.IsDirty;
            }
        }

    }//end class

}//end namespace
