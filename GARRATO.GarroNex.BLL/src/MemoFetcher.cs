/*
 * Loads one memo read-only for display in a given language, and only the recipient, an
 * administrator or a generator process may read it. GetItem checks the Memo right level, then
 * DataPortal_Fetch reads the row, checks the recipient, fills the fields and formats a relative
 * sent time. Header, ShortHeader and From look up the sender's name each time they are read.
 * ReplyForward turns the loaded memo into a new, unsaved Memo that quotes it.
 */
using System;
using CSLA;
using CSLA.Data;
using System.Data;
using GARRATO.GarroNex.BLL;
using System.Text;

namespace GARRATO.GarroNex.BLL
{
	[Serializable()]
		public class MemoFetcher : ReadOnlyBase
	{
		#region Business Properties and Methods
		private Guid mID;
		private SmartDate mCreated;		
		private string mSubject = "";
		private string mMessage = "";
		/// <summary>
		/// Computed once at fetch from the working time and the created time, so it does not
		/// advance while the object is held.
		/// </summary>
		private string mSentRelative;
		private Guid mFromID;
		private Guid mToID;
		private bool mReplied;
		private bool mViewed;
		/// <summary>
		/// Language taken from the fetch criteria; Header and ShortHeader use it for their labels.
		/// </summary>
		private string mLanguage = "";

		private MemoFetcher()
		{
		}

		public Guid ID
		{
			get{ return mID; }
		}

		public string Created
		{
			get{ return mCreated.ToString();}
		}

		public string SentRelative
		{
			get{ return mSentRelative;}
		}

		public string Subject
		{
			get{ return mSubject;}
		}
		public string Message
		{
			get{ return mMessage;}
		}
		
		public Guid FromID
		{
			get{ return mFromID;}
		}
		public bool Replied
		{
			get{return mReplied;}
		}

		public bool Viewed
		{
			get{return mViewed;}
		}


		public string Header
		{
			get
			{
				System.Text.StringBuilder sb = new System.Text.StringBuilder();
				//Sender's name
				UserPickList upl = UserPickList.GetListOfOneSpecificUser(FromID);
				// An empty list means no user matches FromID, so a dash takes the place of the
				// name.
				if(upl.Count==0)//Must have deleted user
				{
					sb.Append(LocalizedTextTable.GetLocalizedTextDirect("Memo.Label.FromID", mLanguage) + ": -\r\n");
				}
				else
				{
					sb.Append(LocalizedTextTable.GetLocalizedTextDirect("Memo.Label.FromID", mLanguage) + ": " + upl[0].Name + "\r\n");
				}
				sb.Append(LocalizedTextTable.GetLocalizedTextDirect("Memo.Label.Sent", mLanguage) + ": " + SentRelative + "   (" + Created + ")\r\n");
                sb.Append(LocalizedTextTable.GetLocalizedTextDirect("Memo.Label.Subject", mLanguage) + ": " + Subject + "\r\n" );
				return sb.ToString();
			}
		}

		public string ShortHeader
		{
			get
			{
				System.Text.StringBuilder sb = new System.Text.StringBuilder();
				//Sender's name
				sb.Append(LocalizedTextTable.GetLocalizedTextDirect("Memo.Label.FromID", mLanguage) + ": " + From + "\r\n");
				string sDate;
				// Comparing short date strings decides whether the memo is from today. If it is,
				// only the time is shown; otherwise both date and time are shown.
				if(mCreated.Date.ToShortDateString() == DateTime.Today.ToShortDateString())
				{
					//Today so skip month day
					sDate = mCreated.Date.ToShortTimeString();
				}
				else
					sDate = mCreated.Date.ToShortDateString() + " "  + mCreated.Date.ToShortTimeString(); 
				sb.Append(LocalizedTextTable.GetLocalizedTextDirect("Memo.Label.Sent", mLanguage) + ": " + sDate + "\r\n");
                sb.Append(LocalizedTextTable.GetLocalizedTextDirect("Memo.Label.Subject", mLanguage) + ": " + Subject + "\r\n" );
				return sb.ToString();
			}
		}

		public string From
		{
			get
			{				
				return UserPickList.GetNameOfOneSpecificUser(FromID);
			}
		}





		//Factory method for creating a reply or forward (doesn't add/create, just returns a new item)
		public Memo ReplyForward(bool bForward)
		{
			// NewItem applies its create-right check, so a user who may only read memos cannot
			// reply or forward. A reply is addressed to the original sender, while a forward
			// leaves ToID as Guid.Empty for the caller to fill.
			Memo M = Memo.NewItem();

			if(bForward==false)//reply
			{
				M.ToID = FromID;
			}

            // The Re label is taken in the default language rather than mLanguage, and it is added
            // for forwards as well as replies.
            M.Subject = LocalizedTextTable.GetLocalizedTextDirect("Memo.Label.Re") + " " + Subject;

			// The body starts with two blank lines for the new text, then a separator line, the
			// original Header and the original message.
			M.Message = "\r\n\r\n-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=\r\n" + Header + "\r\n\r\n" + Message;

			return M;
		}



		public override string ToString()
		{
			return mID.ToString();
		}

		public override bool Equals(object obj)
		{
			if (obj == null || GetType() != obj.GetType())
				return false;

			MemoFetcher t = (MemoFetcher) obj;
			return mID == t.mID;
		}

		public override int GetHashCode()
		{
			// Hashes a prefix plus the ID, which keeps it consistent with Equals, since Equals
			// compares only mID.
			return (("MemoMessage").ToString() + mID.ToString()).GetHashCode();
		}

		#endregion

		#region Factory Methods
						
		/// <summary>
		/// Allows a Memo right value above 1, or a generator process. The per-recipient check
		/// happens later, in DataPortal_Fetch.
		/// </summary>
		public static MemoFetcher GetItem(Guid MemoID, string Language)
		{            
			//Read access?
            if (AyaBizUtils.Right("Object.Memo") > 1 || AyaBizUtils.IsGenerator)
            {
                return (MemoFetcher)DataPortal.Fetch(new Criteria(MemoID, Language));
            }
            throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.Memo")));
		}		
		#endregion

		#region Data Access

		[Serializable()]
        private class Criteria
        {
            public Guid MemoID;
            public string Language;
            public Criteria(Guid _MemoID, string _Language)
            {
                MemoID = _MemoID;
                Language = _Language;
            }
        }

        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            mLanguage = crit.Language;
            SafeDataReader dr = null;
            try
            {
                dr = DBUtil.GetReaderFromSQLString("SELECT aMemo.aID, aMemo.aCreated, aMemo.aSubject,  aMemo.aMessage, aMemo.aReplied, aMemo.aViewed, aUser.aFirstName, aUser.aLastName, aMemo.aToID, aMemo.aFromID FROM aMemo LEFT OUTER JOIN aUser ON aMemo.aFromID = aUser.aID WHERE (aMemo.aID = @ID)", crit.MemoID);
                if (!dr.Read())
                {
                    DBUtil.ThrowFetchError("MemoFetcher ID: " + crit.MemoID.ToString());
                }

                // aToID is read first so the recipient check can reject the caller before any
                // other field is filled.
                mToID = dr.GetGuid("aToID");

                //Only the receiver or admin can retrieve memos (check user id)
                if (AyaBizUtils.IsGenerator == false && User.IsAdmin == false && mToID != User.CurrentThreadUserID)
                {
                    throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.Memo")));
                }
                // The ID comes from the criteria rather than the row; the two are equal because
                // the query filters on it.
                mID = crit.MemoID;
                mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                mSubject = dr.GetString("aSubject");
                mMessage = dr.GetString("aMessage");
                mFromID = dr.GetGuid("aFromID");
                mReplied = dr.GetBoolean("aReplied");
                mViewed = dr.GetBoolean("aViewed");


                //Fetch the relative time of this 
                RelativeTimeFormatter RTF = RelativeTimeFormatter.GetItem(crit.Language);
                mSentRelative = RTF.Format(DBUtil.CurrentWorkingDateTime, mCreated.Date);


            }
            finally
            {
                if (dr != null)
                {
                    dr.Close();
                }
            }
        }
        #endregion
    }
}
