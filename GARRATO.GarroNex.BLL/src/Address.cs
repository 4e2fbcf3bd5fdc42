/*
 * Holds one postal or physical address that belongs to a parent record, identified by the parent's
 * ID, the parent's type and the address type, and saves it as a child row in the AADDRESS table.
 * Each setter refuses changes when the object is read-only, records validation results in
 * BrokenRules and marks the object dirty. Coordinates are stored as signed decimal degrees; the
 * text properties format them without a sign and parse them back, while the hemisphere properties
 * carry the sign. The parent creates instances with NewItem or GetItem and saves them with Update
 * inside its own transaction, passing the key values, and Update first checks that the row was not
 * changed by someone else since it was loaded.
 */
using System;
using System.Text;
using System.Collections.Generic;
using CSLA;
using CSLA.Data;
using GARRATO.Data;
using System.Text.RegularExpressions;
using System.ComponentModel;
using System.Security;
using System.Globalization;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
    /// Summary description for Address.
    /// </summary>
    [Serializable()]
    public class Address : BusinessBase
    {

        #region Business Methods
        /// <summary>
        /// Child objects are saved through their parent, not on their own. Created is stamped at
        /// construction with the working date and time, and Modified starts empty, so a new address
        /// has no modification stamp until its first save.
        /// </summary>
        private Address()
        {
            // require use of factory method 
            MarkAsChild();
            bReadOnly=false;
            mRootObjectType=RootObjectTypes.Nothing;
            mRootObjectID=Guid.Empty;
            mLatitude=0;
            mLongitude=0;
            mCreated= new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();
            mCreator = Guid.Empty;
            mModifier = Guid.Empty;
        }

		/// <summary>
		/// When true, every setter throws a SecurityException through ThrowSetError. Only GetItem
		/// sets it; NewItem leaves it false.
		/// </summary>
		bool bReadOnly = false;
        #region  Business Properties and Methods 
		AddressTypes mAddressType;
		Guid mRootObjectID;
		RootObjectTypes mRootObjectType;
		string mDeliveryAddress="";
		string mCity="";
		string mStateProv="";
		string mCountry="";
		string mPostal="";
		string mCountryCode="";
		Guid mCreator;
		Guid mModifier;
        SmartDate mCreated = new SmartDate();
        SmartDate mModified = new SmartDate();
		/// <summary>
		/// Zero in either coordinate means "not set": the range rules, FullAddress, IsEmpty and the
		/// text and hemisphere code all treat 0 specially.
		/// </summary>
		decimal mLatitude;
		decimal mLongitude;

		[System.ComponentModel.Browsable(false)]
		public RootObjectTypes RootObjectType
		{
			get{return mRootObjectType;}
			set
			{ 
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if(mRootObjectType!=value)
				{
					mRootObjectType=value;
                    // The rule is broken unless the type is one of the six listed owner types. It
                    // is only checked when the value changes, so the initial Nothing from the
                    // constructor is not flagged until it is assigned.
                    BrokenRules.Assert("RootObjectTypeInValid", 
                        "Error.Object.FieldValueNotValid,Common.Label.RootObjectType", 
                        "RootObjectType", 
                        value!=RootObjectTypes.Unit && value!=RootObjectTypes.HeadOffice 
                        && value!=RootObjectTypes.Vendor && value!=RootObjectTypes.Client
                        && value!=RootObjectTypes.Global && value!=RootObjectTypes.Region );
					MarkDirty();
				}
			}
		}

		[System.ComponentModel.Browsable(false)]
		public Guid RootObjectID
		{
			get{return mRootObjectID;}
			set
			{
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if(mRootObjectID!=value)
				{
					mRootObjectID=value;
                    // The rule is broken when the owner ID is Guid.Empty.
                    BrokenRules.Assert("RootObjectIDRequired",
                        "Error.Object.RequiredFieldEmpty,Common.Label.RootObject",
                        "RootObjectID",
                        value==Guid.Empty);
					MarkDirty();
				}
			}
		}

		public string DeliveryAddress
		{
			get{return mDeliveryAddress;}
			set
			{
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mDeliveryAddress != value)
				{
					mDeliveryAddress=value;
                    // Length rules only record a broken rule; the value is still stored, so an
                    // over-long string stays in the object until it is corrected.
                    BrokenRules.Assert("DeliveryAddressLength", "Error.Object.FieldLengthExceeded255,Address.Label.DeliveryAddress", "DeliveryAddress", value.Length > 255);
					MarkDirty();
				}
			}
		}

		public string City
		{
			get{return mCity;}
			set
			{
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if(mCity!=value)
				{
					mCity=value;
                    BrokenRules.Assert("CityLength", "Error.Object.FieldLengthExceeded255,Address.Label.City", "City", value.Length > 255);
					MarkDirty();
				}
			}
		}

		public string StateProv
		{
			get{return mStateProv;}
			set
			{
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mStateProv != value)
				{
					mStateProv=value;
                    BrokenRules.Assert("StateProvLength", "Error.Object.FieldLengthExceeded255,Address.Label.StateProv", "StateProv", value.Length > 255);
					MarkDirty();
				}
			}
		}

		public string Country
		{
			get{return mCountry;}
			set
			{ 
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if(mCountry!=value)
				{
					// The country code is filled in from common country names, compared
					// case-insensitively. For example "United States" or "USA" gives "US". A name
					// not in the list leaves any existing code unchanged.
					mCountry=value;
					//automatically set country code for common counties so it's convinient at least
					if(mCountry!=null && mCountry!="")
					{
						switch(mCountry.ToLower())
						{
							case "canada":
								mCountryCode="CA";
								break;
							case "us":
							case "usa":
							case "united states":
							case "united states of america":
							case "america":
								mCountryCode="US";
								break;
							case "australia":
								mCountryCode="AU";
								break;							
							case "hong kong":
								mCountryCode="HK";
								break;
							case "china":
								mCountryCode="CN";
								break;							
							case "ireland":
								mCountryCode="IE";
								break;
							case "india":
								mCountryCode="IN";
								break;
							case "israel":
								mCountryCode="IL";
								break;
							case "italy":
								mCountryCode="IT";
								break;							
							case "japan":
								mCountryCode="JP";
								break;							
							case "malta":
								mCountryCode="MT";
								break;							
							case "mexico":
								mCountryCode="MX";
								break;							
							case "new zealand":
								mCountryCode="NZ";
								break;
							case "puerto rico":
								mCountryCode="PR";
								break;
							case "singapore":
								mCountryCode="SG";
								break;
							case "united kingdom":
							case "uk":
							case "scotland":
							case "england":
								mCountryCode="UK";					
								break;	
							default:
								break;
						}
							
					}				
                    BrokenRules.Assert("CountryLength", "Error.Object.FieldLengthExceeded255,Address.Label.Country", "Country", value.Length > 255);
					MarkDirty();
				}
			}
		}

		public string CountryCode
		{
			get{return mCountryCode;}
			set
			{
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if(mCountryCode!=value)
				{
					mCountryCode=value;
                    // Country codes are limited to two characters. Copy sets Country before
                    // CountryCode, so an explicit code overwrites one derived from the name.
                    BrokenRules.Assert("CountryCodeLength", "Error.Object.FieldLengthExceeded,Address.Label.CountryCode,2", "CountryCode", value.Length > 2);
					MarkDirty();
				}
			}
		}

		public string Postal
		{
			get{return mPostal;}
			set
			{ 
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if(mPostal != value)
				{
					mPostal=value;
                    BrokenRules.Assert("PostalLength", "Error.Object.FieldLengthExceeded255,Address.Label.Postal", "Postal", value.Length > 255);
					MarkDirty();
				}
			}
		}

		public string MapQuestURL
		{
			get
			{
				// Builds a map query from city, state, street, postal code and country code, each
				// escaped by MapQuestReplacement. A leading "&" is removed before the query is put
				// after the fixed base address and the zoom and style parameters are added.
				StringBuilder sb=new StringBuilder();
				sb.Append(AyaBizUtils.SS("city=",MapQuestReplacement(mCity),"&"));
				sb.Append(AyaBizUtils.SS("state=",MapQuestReplacement(mStateProv),"&"));
				sb.Append(AyaBizUtils.SS("address=",MapQuestReplacement(mDeliveryAddress),"&"));
				sb.Append(AyaBizUtils.SS("zipcode=",MapQuestReplacement(mPostal),"&"));
				sb.Append(AyaBizUtils.SS("country=",MapQuestReplacement(mCountryCode),"&"));
				string strZipSearch = sb.ToString();
				if (strZipSearch.StartsWith("&"))
				{
					strZipSearch = strZipSearch.Remove(0, 1);
				}
				return "http://www.mapquest.com/maps/map.adp?" + strZipSearch + "zoom=8&style=3";
			}
		}

		private string MapQuestReplacement(string source)
		{
			// Null or empty input gives an empty string, so a missing field adds no text of its
			// own to the query.
			if (source==null || source=="") 
			{
				return "";
			}

			// Line breaks from multi-line street addresses become spaces first, so they end up as
			// "+" in the last step.
			source = source.Replace("\r\n", " ");
			//% = %%25
			//& = %%26
			//+ = %%30
			//space = +
			source = source.Replace("%", "%%25");
			// "%" is escaped before "&" and "+", so the "%" in their escape sequences is not
			// escaped a second time. For example "A & B" becomes "A+%%26+B".
			source = source.Replace("&", "%%26");
			source = source.Replace("+", "%%30");
			return source.Replace(" ", "+");
		}

		[System.ComponentModel.Browsable(false)]
		public Guid Creator
		{
			get{return mCreator;}
		}

		[System.ComponentModel.Browsable(false)]
		public string Created
		{
			get{return mCreated.ToString();}
		}

		[System.ComponentModel.Browsable(false)]
		public Guid Modifier
		{
			get{return mModifier;}
		}

		[System.ComponentModel.Browsable(false)]
		public string Modified
		{
			get{return mModified.ToString();}
		}

        [System.ComponentModel.Browsable(false)]
        public AddressTypes AddressType
        {
            get { return mAddressType; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                // Assigning Unset is ignored and leaves the current type as it is.
                if (value!=AddressTypes.Unset && mAddressType != value)
                {
                    mAddressType = value;
                    // Postal is not allowed for a Unit owner. The check reads the current
                    // RootObjectType, so set RootObjectType before AddressType for this rule to
                    // see the right owner.
                    BrokenRules.Assert("AddressTypeInValid",
                        "Error.Object.FieldValueNotValid,Address.Label.IsMailAddress",
                        "IsMailAddress",
                        RootObjectType==RootObjectTypes.Unit && value==AddressTypes.Postal);
                    BrokenRules.Assert("AddressTypeEmpty",
                        "Error.Object.RequiredFieldEmpty,Address.Label.AddressType",
                        "IsMailAddress",
                        value==AddressTypes.Unset);
                    MarkDirty();
                }
            }
        }

		public string FullAddress
		{
			get
			{
				// Puts the address in this order: street and a line break, city, state, postal
				// code (with an extra space before it) and a line break, then the country. Empty
				// or null parts are skipped.
				StringBuilder fullAddress=new StringBuilder();
				if(mDeliveryAddress!=null && mDeliveryAddress.Length>0)
				{
					fullAddress.Append(mDeliveryAddress);
					fullAddress.Append(" \r\n");
				}
				if(mCity!=null && mCity.Length>0)
				{
					fullAddress.Append(mCity);
					fullAddress.Append(" ");
				}
                if (mStateProv != null && mStateProv.Length > 0)
				{
					fullAddress.Append(mStateProv);
					fullAddress.Append(" ");
				}
				if(mPostal!=null && mPostal.Length>0)
				{
					fullAddress.Append(" ");
					fullAddress.Append(mPostal);
					fullAddress.Append(" \r\n");
				}
				if(mCountry!=null && mCountry.Length>0)
				{
					fullAddress.Append(mCountry);
				}
				//physical addresses may have coordinates
				if (mAddressType==AddressTypes.Physical)
                {
                    if (mLatitude != 0 || mLongitude != 0)
                    {
                        fullAddress.Append(" \r\n");
                        fullAddress.Append(LongitudeToString(mLongitude));
                        fullAddress.Append("   ");
                        fullAddress.Append(LatitudeToString(mLatitude));
                        fullAddress.Append(" \r\n");
                    }
				}
				return fullAddress.ToString();
			}
		}

		public decimal Longitude
		{
			get{return mLongitude;}
			set
			{
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mLongitude != value)
                {
                    mLongitude = value;
                    // Zero always passes. Any other value must be within ±180, so 190 breaks the
                    // rule and -179.5 does not.
                    BrokenRules.Assert("LongitudeSetError",
                        "Error.Object.FieldValueNotValid,Address.Label.Longitude",
                        "Longitude",
                        mLongitude!=0 && (mLongitude>180 || mLongitude<-180));
                    MarkDirty();
                }
			}
		}
		public decimal Latitude
		{
			get{return mLatitude;}
			set
			{
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mLatitude != value)
                {
                    mLatitude = value;
                    // Zero always passes. Any other value must be within ±90.
                    BrokenRules.Assert("LatitudeSetError",
                        "Error.Object.FieldValueNotValid,Address.Label.Latitude",
                        "Latitude",
                        mLatitude!=0 && (mLatitude>90 || mLatitude<-90));
                    MarkDirty();
                }
			}
		}

		public string LongitudeText
		{
			// The text has no sign (see LongitudeAsString); the sign is shown through
			// LongHemisphere.
			get{return LongitudeAsString(AyaBizUtils.GlobalSettings.CoordinateStyle,true);}
			set
			{ 
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                string tmp=value;
				if(tmp==null)
					tmp="";
				//put reflection into current sign if user doesn't specify a sign
				if(!tmp.StartsWith("-") && !tmp.StartsWith("+"))
				{
					if(mLongitude==0)
					{
						if(AyaBizUtils.GlobalSettings.DefaultLongitude==LongitudeHemisphere.West)
							tmp="-"+tmp;
					}
					else
					{
						if(mLongitude<0)
							tmp="-"+tmp;
					}
				}
				// LongitudeFromString sets the value and the rule state itself, so this setter
				// does no range or change check of its own and always marks the object dirty.
				LongitudeFromString(tmp);
				MarkDirty();
			}
		}

		public string LatitudeText
		{
			get{return LatitudeAsString(AyaBizUtils.GlobalSettings.CoordinateStyle,true);}
			set
			{ 
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                string tmp=value;
				if(tmp==null)
					tmp="";
				//put reflection into current sign if user doesn't specify a sign
				if(!tmp.StartsWith("-") && !tmp.StartsWith("+"))
				{
					if(mLatitude==0)
					{
						if(AyaBizUtils.GlobalSettings.DefaultLatitude==LatitudeHemisphere.South)
							tmp="-"+tmp;
					}
					else
					{
						if(mLatitude<0)
							tmp="-"+tmp;
					}
				}
				LatitudeFromString(tmp);
				MarkDirty();
			}
		}

		public LatitudeHemisphere LatHemisphere
		{
			// A latitude of 0 reports North.
			get{
				if(mLatitude<0)
					return LatitudeHemisphere.South;
				else
					return LatitudeHemisphere.North;}
			set
			{ 
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                // A zero latitude has no sign to flip, so the hemisphere change is ignored until a
                // value is set. Otherwise the stored value is negated, for example 45 becomes -45
                // for South.
                if(mLatitude!=0 & value != LatHemisphere)
				{
					mLatitude=-mLatitude;
					MarkDirty();
				}
			}
		}

		public LongitudeHemisphere LongHemisphere
		{
			get{
				// A longitude of 0 reports West, unlike LatHemisphere, which reports North for 0.
				if(mLongitude>0)
					return LongitudeHemisphere.East;
				else
					return LongitudeHemisphere.West;}
			set
			{
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                // Flips the sign of the stored longitude the same way LatHemisphere flips
                // latitude; zero stays unchanged.
                if(mLongitude!=0 & value != LongHemisphere)
				{
					mLongitude=-mLongitude;
					MarkDirty();
				}
			}
		}
		
		//for display output formatted
		private string LongitudeAsString(CoordinateTypes CoOrdinateType,bool IncludeSeparatorCharacters)
		{
			// Returns "0" for an unset value. Every style drops the sign: the decimal form through
			// Math.Abs, and the DM and DMS helpers through their own Math.Abs calls. An unknown
			// style gives an empty string.
			string s="";
			if(mLongitude==0)
				return "0";
			switch(CoOrdinateType)
			{
				case CoordinateTypes.DecimalDegrees:
					// The invariant culture always uses "." as the decimal point, which matches
					// the "." that StringToDecimalDegrees expects when reading the text back.
					s=Math.Abs(mLongitude).ToString(CultureInfo.InvariantCulture);
					break;
				case CoordinateTypes.DegreesDecimalMinutes:
					s=DecimalDegreesToDMText(mLongitude,IncludeSeparatorCharacters);
					break;
				case CoordinateTypes.DegreesMinutesSeconds:
					s=DecimalDegreesToDMSText(mLongitude,IncludeSeparatorCharacters);
					break;
			}
			return s;
		}
		
		private string LatitudeAsString(CoordinateTypes CoOrdinateType, bool IncludeSeparatorCharacters)
		{
			string s="";
			if(mLatitude==0)
				return "0";
			switch(CoOrdinateType)
			{
				case CoordinateTypes.DecimalDegrees:
					s=Math.Abs(mLatitude).ToString(CultureInfo.InvariantCulture);
					break;
				case CoordinateTypes.DegreesDecimalMinutes:
					s=DecimalDegreesToDMText(mLatitude,IncludeSeparatorCharacters);
					break;
				case CoordinateTypes.DegreesMinutesSeconds:
					s=DecimalDegreesToDMSText(mLatitude,IncludeSeparatorCharacters);
					break;
			}
			return s;
		}
		
		public static string LongitudeToString(decimal Longitude)
		{
			//convenience function when you don't need to provide parameters
			//to keep it simple
			return (LongitudeAsStringWithEastWestIndicator(Longitude,AyaBizUtils.GlobalSettings.CoordinateStyle,true));
		}

		//for display output formatted with E or W at front of string
		public static string LongitudeAsStringWithEastWestIndicator(decimal Longitude,CoordinateTypes CoOrdinateType, bool IncludeSeparatorCharacters)
		{
			// An unset value gives an empty string here, not "0". The sign becomes a localized
			// East or West word instead.
			string Dir="";
			string s="";
			if(Longitude==0)
				return "";

			if(Longitude>0)
			{
				Dir=LocalizedTextTable.GetLocalizedTextDirect("UI.Label.East");
			}
			else
			{
				Dir=LocalizedTextTable.GetLocalizedTextDirect("UI.Label.West");
			}
			
			switch(CoOrdinateType)
			{
				case CoordinateTypes.DecimalDegrees:
					// The decimal-degrees branch formats with the current culture, unlike the
					// invariant formatting in LongitudeAsString.
					s=Dir+" "+Math.Abs(Longitude).ToString();
					break;
				case CoordinateTypes.DegreesDecimalMinutes:
					s=Dir+" "+DecimalDegreesToDMText(Longitude,IncludeSeparatorCharacters);
					break;
				case CoordinateTypes.DegreesMinutesSeconds:
					s=Dir+" "+DecimalDegreesToDMSText(Longitude,IncludeSeparatorCharacters);
					break;
			}
			return s;
		}

		public static string LatitudeToString(decimal Latitude)
		{
			//convenience function when you don't need to provide parameters
			//to keep it simple
			return (LatitudeAsStringWithNorthSouthIndicator(Latitude,AyaBizUtils.GlobalSettings.CoordinateStyle,true));
		}
		//for display output formatted with N or S at front of string
		public static string LatitudeAsStringWithNorthSouthIndicator(decimal Latitude, CoordinateTypes CoOrdinateType,bool IncludeSeparatorCharacters)
		{
			// Negative latitudes get the localized South word, and all others the North word; zero
			// returns an empty string before this point.
			string Dir="";
			string s="";
			if(Latitude==0)
				return "";

			if(Latitude<0)
			{
				Dir=LocalizedTextTable.GetLocalizedTextDirect("UI.Label.South");
			}
			else
			{
				Dir=LocalizedTextTable.GetLocalizedTextDirect("UI.Label.North");
			}
			switch(CoOrdinateType)
			{
				case CoordinateTypes.DecimalDegrees:
					s=Dir+" "+Math.Abs(Latitude).ToString();
					break;
				case CoordinateTypes.DegreesDecimalMinutes:
					s=Dir+" "+DecimalDegreesToDMText(Latitude,IncludeSeparatorCharacters);
					break;
				case CoordinateTypes.DegreesMinutesSeconds:
					s=Dir+" "+DecimalDegreesToDMSText(Latitude,IncludeSeparatorCharacters);
					break;
			}
			return s;
		}

		public static string DecimalDegreesToDMSText(decimal DecimalDegrees,bool IncludeSeparatorCharacters)
		{
				if(IncludeSeparatorCharacters)
				{
					// Degrees are the truncated integer part, minutes the truncated integer part
					// of the fraction times 60, and seconds the remainder times 60 with three
					// decimals. For example 45.5125 gives 45, 30 (from 30.75) and 45.000. For
					// negative input each part is made positive by Math.Abs.
					return string.Format("{0}°{1}'{2}'", Math.Abs((int)(DecimalDegrees)),
						Math.Abs((int)((DecimalDegrees - (int)(DecimalDegrees)) * 60)),
						Math.Abs(((((DecimalDegrees - (int)(DecimalDegrees)) * 60) - ((int)(((DecimalDegrees - (int)(DecimalDegrees)) * 60)))) * 60)).ToString("F3") );

				}
				else
				{
					return string.Format("{0}{1}{2}", Math.Abs((int)(DecimalDegrees)),
						Math.Abs((int)((DecimalDegrees - (int)(DecimalDegrees)) * 60)),
						Math.Abs(((((DecimalDegrees - (int)(DecimalDegrees)) * 60) - ((int)(((DecimalDegrees - (int)(DecimalDegrees)) * 60)))) * 60)).ToString("F3") );
				}
		}

		public static string DecimalDegreesToDMText(decimal DecimalDegrees,bool IncludeSeparatorCharacters)
		{
				if(IncludeSeparatorCharacters)
				{
					// Minutes keep their fraction with three decimals. For example 45.5125 gives
					// 45 and 30.750. Without separators, degrees are padded to two digits and
					// minutes to 00.000, so 5.25 gives "0515.000".
					return string.Format("{0}°{1}'", Math.Abs((int)(DecimalDegrees)), Math.Abs(((DecimalDegrees - (int)(DecimalDegrees)) * 60)).ToString("F3") );
				}
				else
				{
					return string.Format("{0}{1}", Math.Abs((int)(DecimalDegrees)).ToString("#00"),
						Math.Abs(((DecimalDegrees - (int)(DecimalDegrees)) * 60)).ToString("00.000"));
				}
		}
		
		public void LongitudeFromString(string strLongitude)
		{
			try
			{
                // On success the LongitudeSetError rule is cleared; this is the same rule the
                // Longitude setter uses for its range check.
                mLongitude = StringToDecimalDegrees(strLongitude);
                BrokenRules.Assert("LongitudeSetError", "LONGOK", "Longitude", false);
				MarkDirty();
			}
			catch(Exception e)
			{
				// Text that cannot be parsed resets the longitude to 0 and breaks the rule, with
				// the parser's message added to the rule text.
				mLongitude=0;
                BrokenRules.Assert("LongitudeSetError", "Error.Object.FieldValueNotValid,Address.Label.Longitude" + "\r\n" + e.Message, "Longitude", true);
				MarkDirty();
			}
		}

		public void LatitudeFromString(string strLatitude)
		{
			try
			{
                // Works like LongitudeFromString: success clears LatitudeSetError, and failure
                // sets the latitude to 0 and breaks the rule.
                mLatitude = StringToDecimalDegrees(strLatitude);
                BrokenRules.Assert("LatitudeSetError", "LATOK", "Latitude", false);
				MarkDirty();
			}
			catch(Exception e)
			{
				mLatitude=0;
                BrokenRules.Assert("LatitudeSetError", "Error.Object.FieldValueNotValid,Address.Label.Latitude" + "\r\n" + e.Message, "Latitude", true);
				MarkDirty();
			}
		}

		public static decimal StringToDecimalDegrees(string strCoordinate)
		{			
			decimal s=0;
			// Null or empty text means 0, which the rest of the class treats as "not set".
			if(strCoordinate==null || strCoordinate=="")
				return s;
				// Each run of digits and dots counts as one number, and every other character acts
				// as a separator. The first number is degrees, the second minutes (/60) and the
				// third seconds (/3600). For example "-75 30 36" gives 75 + 0.5 + 0.01 = 75.51,
				// then -75.51.
				Regex myRegex = new Regex("[\\d.]+",RegexOptions.Compiled|RegexOptions.IgnoreCase);
				MatchCollection m = myRegex.Matches(strCoordinate);
				//if there wasn't 1,2, or 3 matches in total, invalid data in
				if(m.Count<1 || m.Count >3)
					throw new System.FormatException("StringToDecimalDegrees:(" + strCoordinate + ") INVALID INPUT");
				s=decimal.Parse(m[0].Value, CultureInfo.InvariantCulture);
				if(m.Count>1)
					s+=(decimal.Parse(m[1].Value, CultureInfo.InvariantCulture)/60);
				if(m.Count>2)
					s+=(decimal.Parse(m[2].Value, CultureInfo.InvariantCulture)/3600);
				// Only a "-" as the very first character makes the result negative; a minus sign
				// anywhere else is treated as a separator.
				if(strCoordinate[0]=='-')
					s = 0 - s;
				return s;
		}
		
		public bool IsEmpty
		{
			get
			{
				// Only the street text and the coordinates count. An address that has only a city,
				// postal code or country still counts as empty.
				if(string.IsNullOrEmpty(mDeliveryAddress.Trim()) && mLatitude==0 && mLongitude==0)
					return true;
				else
					return false;
			}
		}


		
		private void ThrowSetError()
		{
			//security
			throw new SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"),LocalizedTextTable.GetLocalizedTextDirect("O.Address")));	
		}

		/// <summary>
		/// Shows the same three key values that Equals and GetHashCode use.
		/// </summary>
		public override string ToString(){return "Address" + mRootObjectID.ToString()+mRootObjectType.ToString()+mAddressType.ToString();}

		public override bool Equals(object obj)
		{
			if (obj == null || GetType() != obj.GetType())
				return false;
			Address a=(Address) obj;
			// Two addresses are equal when they have the same owner ID, owner type and address
			// type, whatever their street or coordinate values.
			return (this.mRootObjectID == a.RootObjectID
				&& this.mRootObjectType == a.RootObjectType
				&& this.mAddressType == a.AddressType);
		}
		
		public override int GetHashCode()
		{
			// Hashes the same three keys as Equals, so equal addresses give equal hash codes.
			return (("Address" + mRootObjectID.ToString()+mRootObjectType.ToString()+mAddressType.ToString()).GetHashCode());
		}

		public static Guid GlobalAddressID
		{
			// A new Guid is built on each call, but it always has the same fixed value.
			get { return new Guid("{3A440D46-7C19-46f8-94BF-E9368DD16DED}"); }
		}
		#endregion

        #endregion // Business Methods

        #region Constructors

        internal static Address NewItem()
        {
            // New items are never read-only.
            return new Address();
        }

        internal static Address GetItem(SafeDataReader dr)
        {
            Address tmp = new Address();
            tmp.Fetch(dr);
			// The loaded item becomes read-only when AyaBizUtils.Right returns less than 3 for its
			// owner type. After that, any setter, including those used by Copy, throws.
			tmp.bReadOnly=(AyaBizUtils.Right(tmp.mRootObjectType)<3);
            return tmp;
        }

        #endregion // Constructors

        #region Data Access

        #region Data Access - Delete
        internal static void DeleteItem(AddressTypes _AddressType, Guid _RootObjectID, RootObjectTypes _RootObjectType)
        {
            // The criteria carry the three key values that identify the row.
            DataPortal.Delete(new Address.Criteria(_AddressType,_RootObjectID,_RootObjectType));
        }
        #endregion

        #region Data Access - Copy
		
		public static void Copy(Address FromAddress,Address ToAddress)
		{
			// If either address is null, nothing is copied. Values go through the public setters,
			// so validation and dirty marking happen on the target, and a read-only target throws.
			if(FromAddress==null || ToAddress==null)
			return;
			ToAddress.City=FromAddress.City;
			ToAddress.Country=FromAddress.Country;
			ToAddress.CountryCode=FromAddress.CountryCode;
			ToAddress.DeliveryAddress=FromAddress.DeliveryAddress;
            // Coordinates are copied only when both addresses are Physical, because only physical
            // addresses show coordinates in FullAddress.
            if ((ToAddress.AddressType == AddressTypes.Physical) && (FromAddress.AddressType == AddressTypes.Physical))
            {
                ToAddress.Latitude = FromAddress.Latitude;
                ToAddress.Longitude = FromAddress.Longitude;
            }
			ToAddress.Postal=FromAddress.Postal;
			ToAddress.StateProv=FromAddress.StateProv;
		}
        #endregion

        #region Data Access - Insert, Update, Delete

        //Check for concurrency editing
        private static void CheckSafeToUpdate(DateTime LastUpdated, RootObjectTypes RootObjectType, Guid RootObjectID, AddressTypes AddressType, System.Data.IDbTransaction tr)
        {
            // Reads the stored modification stamp of the row with the same three keys inside the
            // caller's transaction. If no row exists, there is nothing to compare and the update
            // goes ahead.
            DBCommandWrapper cm = DBUtil.DB.GetSqlStringCommandWrapper("SELECT aModified, aModifier FROM AADDRESS WHERE (aRootObjectID = @RootObjectID) AND (aRootObjectType = @RootObjectType) AND (AADDRESSTYPE = @AddressType)");
            cm.AddInParameter("@RootObjectID", System.Data.DbType.Guid, RootObjectID);
            cm.AddInParameter("@RootObjectType", System.Data.DbType.Int16, (int)RootObjectType);
            cm.AddInParameter("@AddressType", System.Data.DbType.Int16, (int)AddressType);
            SafeDataReader dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cm, tr));
            if (dr.Read())
            {
                //get sql client rounded version of udated date for comparison
                System.DateTime SqlDate = DBUtil.ToUTC(LastUpdated);
                // The local last-updated time is converted to UTC before the comparison, because
                // Update writes UTC stamps. Any mismatch means another save happened after this
                // object was loaded.
                if (!DBUtil.DatesAreEqualish(SqlDate, dr.GetSmartDate("aModified").Date))
                {
                    // The modifier ID is read before the reader is closed, and the same command is
                    // then reused to look up that user's name for the error message.
                    Guid ModifierID = dr.GetGuid("aModifier");
                    dr.Close();
                    cm.Command.Parameters.Clear();
                    cm.AddInParameter("@ID", System.Data.DbType.Guid, ModifierID);
                    cm.Command.CommandText = "SELECT aFirstName, aLastName FROM aUser WHERE aID = @ID";
                    dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cm));
                    if (dr.Read())
                    {
                        string sModifier = dr.GetString("aFirstName") + " " + dr.GetString("aLastName");
                        dr.Close();
                        throw new Exception(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.DB.RecordModifiedExternally"), "Address", sModifier));
                    }
                    dr.Close();
                    // If the user row is not found, the error message shows the modifier's ID
                    // instead of a name.
                    throw new Exception(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.DB.RecordModifiedExternally"), "Address", ModifierID.ToString()));
                }
                else
                    dr.Close();
            }
            else
                dr.Close();
        }
        #region Update
        internal void Update(RootObjectTypes RootObjectType, Guid RootObjectID, AddressTypes AddressType, System.Data.IDbTransaction tr)
        {
            // A clean object does nothing. A deleted or changed object goes on to the concurrency
            // check.
            if (!IsDirty)
                return;

            //first check for concurrency violation
            //if updating existing record, check that this object has not in fact
            //already been updated externally
            if (!IsNew)
                CheckSafeToUpdate(mModified.Date, RootObjectType, RootObjectID, AddressType, tr);
            if (IsDeleted)
            {
                //don't delete new root objects
                if (!IsNew)
                {
                    DBCommandWrapper cm = DBUtil.GetCommandFromSQL("DELETE FROM AADDRESS WHERE (aRootObjectID=@RootObjectID AND aRootObjectType=@RootObjectType and AADDRESSTYPE=@AddressType);");
                    cm.AddInParameter("@RootObjectID", System.Data.DbType.Guid, RootObjectID);
                    cm.AddInParameter("@RootObjectType", System.Data.DbType.Int16, (int)RootObjectType);
                    cm.AddInParameter("@AddressType", System.Data.DbType.Int16, (int)AddressType);
                    DBUtil.DB.ExecuteNonQuery(cm, tr);
                }
                // After a delete the object is marked new again, so saving it later would insert
                // it instead of updating a row that is gone.
                MarkNew();
                return;
            }

            // One timestamp is used for the stored Modified value and the in-memory stamp set at
            // the end, so the next concurrency check compares equal.
            DateTime dt = DBUtil.CurrentWorkingDateTime;

            DBCommandWrapper cmd = null;
            if (IsNew)
            {
                cmd = DBUtil.GetCommandFromSQL(
                    "INSERT INTO AADDRESS " +
                    "(aRootObjectID,aRootObjectType, AADDRESSTYPE, aDeliveryAddress, aCity, aStateProv, aCountry, aCountryCode, aPostal, aLatitude, aLongitude, " +
                    "aCreated,aModified,aCreator,aModifier) VALUES " +
                    "(@RootObjectID,@RootObjectType,@AddressType,@DeliveryAddress,@City,@StateProv, @Country,@CountryCode,@Postal,@Latitude,@Longitude," +
                    "@Created, @Modified, @CurrentUserID,@CurrentUserID)");
            }
            else
            {
                // The key values come from the parent's arguments and are used in both SET and
                // WHERE, so an update never moves the row to other keys.
                cmd = DBUtil.GetCommandFromSQL(
                    "UPDATE AADDRESS SET " +
                    "aRootObjectID=@RootObjectID, " +
                    "aRootObjectType=@RootObjectType, AADDRESSTYPE=@AddressType, aDeliveryAddress=@DeliveryAddress, aCity=@City, aStateProv=@StateProv, aCountry=@Country, aCountryCode=@CountryCode, aPostal=@Postal, aLatitude=@Latitude, aLongitude=@Longitude, " +
                    "aModifier=@CurrentUserID, " +
                    "aModified=@Modified " +
                    "WHERE (aRootObjectID=@RootObjectID AND aRootObjectType=@RootObjectType AND AADDRESSTYPE=@AddressType)");
            }
            cmd.AddInParameter("@AddressType", System.Data.DbType.Int16,(int)AddressType);
            cmd.AddInParameter("@RootObjectID", System.Data.DbType.Guid,RootObjectID);
            cmd.AddInParameter("@RootObjectType", System.Data.DbType.Int16,(int)RootObjectType);
            // On insert both creator and modifier are set to the current user; on update only the
            // modifier is changed.
            cmd.AddInParameter("@CurrentUserID", System.Data.DbType.Guid, CurrentUserID);
            // Stamps are stored in UTC; Fetch converts them back to local time.
            cmd.AddInParameter("@Created", System.Data.DbType.DateTime, DBUtil.ToUTC(mCreated.Date));
            cmd.AddInParameter("@Modified", System.Data.DbType.DateTime, DBUtil.ToUTC(dt));

			//add strings with empty string characters
			cmd.AddInParameter("@City", System.Data.DbType.String, mCity);
			cmd.AddInParameter("@Country", System.Data.DbType.String, mCountry);
			cmd.AddInParameter("@CountryCode", System.Data.DbType.String,mCountryCode);
			cmd.AddInParameter("@DeliveryAddress", System.Data.DbType.String,mDeliveryAddress);
			cmd.AddInParameter("@Latitude", System.Data.DbType.Decimal,mLatitude);
			cmd.AddInParameter("@Longitude", System.Data.DbType.Decimal,mLongitude);
			cmd.AddInParameter("@Postal", System.Data.DbType.String,mPostal);
			cmd.AddInParameter("@StateProv", System.Data.DbType.String,mStateProv);

            // The command runs in the parent's transaction, so a later failure in the parent rolls
            // this write back too.
            DBUtil.DB.ExecuteNonQuery(cmd, tr);
            MarkOld();
            // Updating the in-memory stamp lets the object be saved again without failing its own
            // concurrency check.
            mModified.Date = dt;
        }

        #endregion //Upate

        #region Fetch
        void Fetch(SafeDataReader dr)
        {
            //load internals
			mCreated=DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
			mCreator=dr.GetGuid("aCreator");
			mModified=DBUtil.ToLocal(dr.GetSmartDate("aModified"));
			mModifier=dr.GetGuid("aModifier");
			mRootObjectID=dr.GetGuid("aRootObjectID");
			mRootObjectType=(RootObjectTypes) dr.GetInt16("aRootObjectType");

            mAddressType=(AddressTypes) dr.GetInt16("AADDRESSTYPE");

			mCity=dr.GetString("aCity");
			mCountry=dr.GetString("aCountry");
			mCountryCode=dr.GetString("aCountryCode");
			mDeliveryAddress=dr.GetString("aDeliveryAddress");
			mLatitude=dr.GetDecimal("aLatitude");
			mLongitude=dr.GetDecimal("aLongitude");
			mPostal=dr.GetString("aPostal");
			mStateProv=dr.GetString("aStateProv");
			
			//tell the framework it's sane
            MarkOld();
        }
        #endregion //Fetch

        #endregion //Data Access - Insert, Update, Delete

        #endregion // Data Access

		#region Criteria
		[Serializable()]
		private class Criteria
		{
            /// <summary>
            /// Carries the three key values of an address row and is marked serializable so it can
            /// pass through the DataPortal.
            /// </summary>
            public AddressTypes AddressType;
            public Guid RootObjectID;
            public RootObjectTypes RootObjectType;
            public Criteria(AddressTypes _AddressType, Guid _RootObjectID, RootObjectTypes _RootObjectType)
            {
                this.AddressType = _AddressType;
                this.RootObjectID = _RootObjectID;
                this.RootObjectType = _RootObjectType;
            }
		}


		#endregion //Criteria
    }
}
