using System;

using CSLA;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Pass this object to the BLL API to build a notification message
    /// </summary>
    [Serializable()]
    public class NotifyMessageRequestData
    {
        private RootObjectTypes mRootObject;        //The root object / message type
        private int mEventType;                     //The event type enumeration
        private Guid mRootObjectID;                 //The root object ID
        private string mLanguage;                   //The language
        private int mMaxCharacters;                 //The maximum character count to make the body, 0 means no limit
        private NotifyDeliveryMessageFormats mFormat;     //The format of the message (sms/email)
        private Guid mGuidValue;                    //Maybe; for some messages a guid is needed for detail i.e. what changed (WO Status=object id == GuidValue)
        private NotifyMessage mMessage;             //Prepared message
        private double dTimeZoneOffset;             //Current timezone off in hours

        #region Constructors
        /// <summary>
        /// Create new object to request message
        /// </summary>
        /// <param name="RootObject">Object type, i.e. workorder, part, etc...</param>
        /// <param name="EventType">The type of message being requested; i.e. approaching workorder or overdue workorder etc...</param>
        /// <param name="RootObjectID">The ID of the object, i.e. the ID of the workorder in the database for example</param>
        /// <param name="Language">The language to use</param>
        /// <param name="MaxCharacters">The max allowed length of the message, 0 for no limit truncation will be applied if necessary</param>
        /// <param name="Format">The required format of the message, SMS or Email, this will apply any character translation if necessary</param>
        /// <param name="GuidValue">In cases where the message needs a GUID associated with it</param>
        public NotifyMessageRequestData(RootObjectTypes RootObject, int EventType, Guid RootObjectID, string Language, int MaxCharacters, NotifyDeliveryMessageFormats Format, Guid GuidValue, double TimeZoneOffset)
        {
            mRootObject = RootObject;
            mEventType = EventType;
            mRootObjectID = RootObjectID;
            mLanguage = Language;
            mMaxCharacters = MaxCharacters;
            mFormat = Format;
            mGuidValue = GuidValue;
            mMessage = null;//Always start with no message, it's returned out
            dTimeZoneOffset = TimeZoneOffset;
        }
        #endregion

        #region Public Properties
        /// <summary>
        /// Get the Root object type
        /// </summary>
        public RootObjectTypes RootObject
        {
            get { return mRootObject; }
        }
        /// <summary>
        /// Get the event type
        /// </summary>
        public int EventType
        {
            get { return mEventType; }
        }
        /// <summary>
        /// Get the ID of the root object
        /// </summary>
        public Guid RootObjectID
        {
            get { return mRootObjectID; }
        }
        /// <summary>
        /// Get the requested language of the message
        /// </summary>
        public string Language
        {
            get { return mLanguage; }
        }
        /// <summary>
        /// Get the maximum allowable characters
        /// </summary>
        public int MaxCharacters
        {
            get { return mMaxCharacters; }
        }
        /// <summary>
        /// Get the delivery format
        /// </summary>
        public NotifyDeliveryMessageFormats Format
        {
            get { return mFormat; }
        }
        /// <summary>
        /// Get the guid value associated (if any)
        /// </summary>
        public Guid GuidValue
        {
            get { return mGuidValue; }
        }
        /// <summary>
        /// Get/Set the prepared message
        /// </summary>
        public NotifyMessage Message
        {
            get { return mMessage; }
            set { mMessage = value; }
        }
        /// <summary>
        /// Get the timezone offset for current db location
        /// </summary>
        public double TimeZoneOffset
        {
            get { return dTimeZoneOffset; }
        }

        #endregion

        #region Comparison
        public bool Equals(NotifyMessageRequestData obj)
        {
            return (this.mRootObject == obj.mRootObject && this.mRootObjectID == obj.mRootObjectID && this.mEventType == obj.mEventType && this.mGuidValue == obj.mGuidValue
                && this.mLanguage == obj.mLanguage && this.mMaxCharacters == obj.mMaxCharacters && this.mFormat == obj.mFormat && this.dTimeZoneOffset == obj.dTimeZoneOffset);
        }
        #endregion

    }
}
