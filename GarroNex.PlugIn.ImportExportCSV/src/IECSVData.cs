/*
 * Holds a user's CSV import choices: per-field overwrite flags for client, part, unit and rate
 * imports, plus eleven last-mapping strings, shown in a property grid and saved as XML. Each flag
 * is a private boolean behind a property whose setter sets IsDirty only when the value changes,
 * while each mapping setter sets IsDirty on every assignment. ClientUpdate, PartUpdate, UnitUpdate
 * and RateUpdate OR their group's flags, so a caller can test whether any overwrite is wanted.
 * XMLData turns all settings into one XML string and loads them back straight into the fields,
 * checking some elements for presence first and requiring the rest.
 */
using System;
using System.ComponentModel;
using System.Xml;
using System.IO;
using System.Text;


namespace GarroNex.PlugIn.ImportExportCSV
{
	/// <summary>
	/// User interface options for import to client, part, unit and rate lists dialog
	/// </summary>
	[Serializable()]  
	public class IECSVData
	{
		/// <summary>
		/// Client overwrite flags. All fourteen start false, ClientUpdate ORs them, and XMLData
		/// stores each one under an element named like the field without its underscore.
		/// </summary>
		private bool _ClientPostalAddress=false;
		private bool _ClientPhysicalAddress=false;
		private bool _ClientContact=false;
		private bool _ClientContactNotes=false;
		private bool _ClientPhoneNumbers=false;
		private bool _ClientEmail=false;
		private bool _ClientWebSite=false;
		private bool _ClientAccountNumber=false;
		private bool _ClientNotes=false;
		private bool _ClientTechNotes=false;
		private bool _ClientPopupNotes=false;
        /// <summary>
        /// These three load only when a ClientGroup element is present, so XML without it leaves
        /// them at their current values, which are false on a new object.
        /// </summary>
        private bool _ClientGroup = false;
        private bool _ClientDispatchZone = false;
        private bool _ClientRegion = false;

		/// <summary>
		/// Part overwrite flags. PartUpdate ORs all eleven, and the XML setter reads every one of
		/// their elements with no presence check.
		/// </summary>
		private bool _PartName=false;
		private bool _PartAlternativeWholesaler=false;
		private bool _PartCategoryID=false;
		private bool _PartCost=false;
		private bool _PartManufacturer=false;
		private bool _PartNotes=false;
		private bool _PartRetail=false;
		private bool _PartTrackSerialNumber=false;
		private bool _PartUnitOfMeasureID=false;
		private bool _PartUPC=false;
		private bool _PartWholesaler=false;

		/// <summary>
		/// Unit overwrite flags. UnitUpdate ORs all nine, counting _UnitWarrantyLength below.
		/// </summary>
		private bool _UnitClientID =false;
		private bool _UnitModelID=false;
		private bool _UnitNotes=false;
		private bool _UnitPurchasedFromVendor=false;
		private bool _UnitReceipt=false;
		private bool _UnitPurchasedDate=false;
		private bool _UnitDescription=false;
		private bool _UnitMetered=false;
        /// <summary>
        /// With no modifier this field is private like its neighbours, as C# defaults class members
        /// to private. Its element is the only unit element checked before it is read.
        /// </summary>
        bool _UnitWarrantyLength = false;

		/// <summary>
		/// Rate overwrite flags. All nine load from XML only when a RateDescription element exists.
		/// </summary>
		private bool _RateDescription=false;
		private bool _RateAccountNumber=false;
		private bool _RateCost=false;
		private bool _RateCharge=false;
		private bool _RateContractRate=false;
		private bool _RateType=false;
		private bool _RateUnitChargeDescription=false;
		private bool _RateClientGroup=false;
        private bool _RateRegion = false;

        //Once something is changed we mark this object "dirty" so we don't lose data
        //changes if user simply closes it with switch the values of selected field                                                   
        public bool IsDirty = false;

		//Non browsable properties (in property grid)
		//Client list import related properties are part of this grouping
		[Browsable(false)]
		public bool ClientUpdate
		{
			// True when at least one client overwrite flag is set. When it is false, a duplicate
			// client record has none of its fields overwritten. Any new client flag must be added
			// to this OR chain as well as to XMLData.
			get { return this._ClientPostalAddress
				||
				this._ClientPhysicalAddress
				||
				this._ClientContact
				||
				this._ClientContactNotes
				||
				this._ClientPhoneNumbers
				||
				this._ClientEmail
				||
				this._ClientWebSite
				||
				this._ClientAccountNumber
				||
				this._ClientNotes
				||
				this._ClientTechNotes
				||
				this._ClientPopupNotes
                ||
                this._ClientGroup
                ||
                this._ClientDispatchZone
                ||
                this._ClientRegion;
            }
		}

		/// <summary>
		/// Defaults are false, so a new object overwrites nothing on duplicates until the user opts
		/// in per field.
		/// </summary>
		[DefaultValue(false)]
		[Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
		 Category("Client import")]
		public bool ClientPostalAddress
		{
			// Element ClientPostalAddress is read with no presence check, so a settings string
			// that lacks it cannot be loaded.
			get{ return this._ClientPostalAddress;}
			// Marks dirty only on a real change. Assigning the same value leaves IsDirty as it
			// was, so a grid refresh does not count as an edit.
			set
			{
				if(this._ClientPostalAddress!=value)
				{
					this._ClientPostalAddress=value;
					this.IsDirty=true;
				}
			}
		}

		/// <summary>
		/// Feeds ClientUpdate. The setter reads element ClientPhysicalAddress with no presence
		/// check, so any XML assigned to XMLData must contain it.
		/// </summary>
		[Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
		 Category("Client import"),
		 DefaultValue(false)]
		public bool ClientPhysicalAddress
		{
			get{return this._ClientPhysicalAddress;}
			set
			{
				if(this._ClientPhysicalAddress!=value)
				{
					this._ClientPhysicalAddress=value;
					// IsDirty without "this." is the same field, so this setter behaves like the
					// others.
					IsDirty=true;
				}
			}
		}

		/// <summary>
		/// Example: on a new object with all flags false, setting this to true makes ClientUpdate
		/// true and sets IsDirty. Setting it back to false makes ClientUpdate false again, but
		/// IsDirty stays true because nothing in this class clears it.
		/// </summary>
		[Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
		 Category("Client import"),
		 DefaultValue(false)]
		public bool ClientContact
		{
			get{return this._ClientContact;}
			set
			{
				if(this._ClientContact!=value)
				{
					this._ClientContact=value;
					this.IsDirty=true;
				}
			}
		}

		/// <summary>
		/// A flag of its own, apart from ClientContact. Either one alone makes ClientUpdate true.
		/// </summary>
		[Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
		 Category("Client import"),
		 DefaultValue(false)]
		public bool ClientContactNotes
		{
			get{return this._ClientContactNotes;}
			set
			{
				if(this._ClientContactNotes!=value)
				{
					this._ClientContactNotes=value;
					this.IsDirty=true;
				}
			}
		}

		/// <summary>
		/// A single flag stored as one ClientPhoneNumbers element, which is read unconditionally.
		/// </summary>
		[Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
		 Category("Client import"),
		 DefaultValue(false)]
		public bool ClientPhoneNumbers
		{
			get{return this._ClientPhoneNumbers;}
			set
			{
				if(this._ClientPhoneNumbers!=value)
				{
					this._ClientPhoneNumbers=value;
					this.IsDirty=true;
				}
			}
		}

		/// <summary>
		/// Follows the same change-only dirty rule. Element ClientEmail must be present whenever
		/// XML is loaded.
		/// </summary>
		[Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
		 Category("Client import"),
		 DefaultValue(false)]
		public bool ClientEmail
		{
			get{return this._ClientEmail;}
			set
			{
				if(this._ClientEmail!=value)
				{
					this._ClientEmail=value;
					this.IsDirty=true;
				}
			}
		}

		/// <summary>
		/// One term of the ClientUpdate OR chain, written as element ClientWebSite.
		/// </summary>
		[Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
		 Category("Client import"),
		 DefaultValue(false)]
		public bool ClientWebSite
		{
			get{return this._ClientWebSite;}
			set
			{
				if(this._ClientWebSite!=value)
				{
					this._ClientWebSite=value;
					this.IsDirty=true;
				}
			}
		}

		/// <summary>
		/// Separate from RateAccountNumber, which sits in the rate group and feeds RateUpdate
		/// instead of ClientUpdate.
		/// </summary>
		[Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
		 Category("Client import"),
		 DefaultValue(false)]
		public bool ClientAccountNumber
		{
			get{return this._ClientAccountNumber;}
			set
			{
				if(this._ClientAccountNumber!=value)
				{
					this._ClientAccountNumber=value;
					this.IsDirty=true;
				}
			}
		}
		/// <summary>
		/// Feeds ClientUpdate and is written as element ClientNotes, which is read unconditionally.
		/// </summary>
		[Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
		 Category("Client import"),
		 DefaultValue(false)]
		public bool ClientNotes
		{
			get{return this._ClientNotes;}
			set
			{
				if(this._ClientNotes!=value)
				{
					this._ClientNotes=value;
					this.IsDirty=true;
				}
			}
		}
		/// <summary>
		/// Feeds ClientUpdate. Element ClientTechNotes is read with no presence check.
		/// </summary>
		[Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
		 Category("Client import"),
		 DefaultValue(false)]
		public bool ClientTechNotes
		{
			get{return this._ClientTechNotes;}
			set
			{
				if(this._ClientTechNotes!=value)
				{
					this._ClientTechNotes=value;
					this.IsDirty=true;
				}
			}
		}

		/// <summary>
		/// The last client flag read unconditionally from XML. The three flags after it are read
		/// only under the ClientGroup check.
		/// </summary>
		[Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
		 Category("Client import"),
		 DefaultValue(false)]
		public bool ClientPopupNotes
		{
			get{return this._ClientPopupNotes;}
			set
			{
				if(this._ClientPopupNotes!=value)
				{
					this._ClientPopupNotes=value;
					this.IsDirty=true;
				}
			}
        }


        /// <summary>
        /// Separate from RateClientGroup, which belongs to the rate group and feeds RateUpdate.
        /// </summary>
        [Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
         Category("Client import"),
         DefaultValue(false)]
        public bool ClientGroup
        {
            get { return this._ClientGroup; }
            set
            {
                if (this._ClientGroup != value)
                {
                    this._ClientGroup = value;
                    this.IsDirty = true;
                }
            }
        }


        /// <summary>
        /// Feeds ClientUpdate and is written as element ClientDispatchZone, right after
        /// ClientGroup.
        /// </summary>
        [Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
         Category("Client import"),
         DefaultValue(false)]
        public bool ClientDispatchZone
        {
            get { return this._ClientDispatchZone; }
            set
            {
                if (this._ClientDispatchZone != value)
                {
                    this._ClientDispatchZone = value;
                    this.IsDirty = true;
                }
            }
        }


        /// <summary>
        /// Separate from RateRegion, which feeds RateUpdate rather than ClientUpdate.
        /// </summary>
        [Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
         Category("Client import"),
         DefaultValue(false)]
        public bool ClientRegion
        {
            get { return this._ClientRegion; }
            set
            {
                if (this._ClientRegion != value)
                {
                    this._ClientRegion = value;
                    this.IsDirty = true;
                }
            }
        }




        //
        //Part list import related properties are part of this grouping
        //
        [Browsable(false)]
		public bool PartUpdate
		{
			// True when at least one part overwrite flag is set. When all are false, duplicate
			// parts are left unchanged.
			get {return this._PartName
				||
				this._PartAlternativeWholesaler
				||
				this._PartCategoryID
				||
				this._PartCost
				||
				this._PartManufacturer
				||
				this._PartNotes
				||
				this._PartRetail
				||
				this._PartTrackSerialNumber
				||
				this._PartUnitOfMeasureID
				||
				this._PartUPC
				||
				this._PartWholesaler;}
		}

		/// <summary>
		/// Feeds PartUpdate. PartName is the first part element the XML setter reads, and it has no
		/// presence check.
		/// </summary>
		[Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
		 Category("Part import"),
		 DefaultValue(false)]
		public bool PartName
		{
			get{return this._PartName;}
			set
			{
				if(this._PartName!=value)
				{
					this._PartName=value;
					this.IsDirty=true;
				}
			}
		}

		/// <summary>
		/// Separate from PartWholesaler. Each has its own flag, its own element and its own term in
		/// PartUpdate.
		/// </summary>
		[Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
		 Category("Part import"),
		 DefaultValue(false)]
		public bool PartAlternativeWholesaler
		{
			get{return this._PartAlternativeWholesaler;}
			set
			{
				if(this._PartAlternativeWholesaler!=value)
				{
					this._PartAlternativeWholesaler=value;
					this.IsDirty=true;
				}
			}
		}

		/// <summary>
		/// Written as element PartCategoryID. It has no tie in code to PartCategoryLastMapping,
		/// which is a mapping string with its own element.
		/// </summary>
		[Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
		 Category("Part import"),
		 DefaultValue(false)]
		public bool PartCategoryID
		{
			get{return this._PartCategoryID;}
			set
			{
				if(this._PartCategoryID!=value)
				{
					this._PartCategoryID=value;
					this.IsDirty=true;
				}
			}
		}

		/// <summary>
		/// Feeds PartUpdate. Its element is read unconditionally, so loading fails if it is
		/// missing.
		/// </summary>
		[Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
		 Category("Part import"),
		 DefaultValue(false)]
		public bool PartCost
		{
			get{return this._PartCost;}
			set
			{
				if(this._PartCost!=value)
				{
					this._PartCost=value;
					this.IsDirty=true;
				}
			}
		}
		/// <summary>
		/// Feeds PartUpdate and is written as element PartManufacturer.
		/// </summary>
		[Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
		 Category("Part import"),
		 DefaultValue(false)]
		public bool PartManufacturer
		{
			get{return this._PartManufacturer;}
			set
			{
				if(this._PartManufacturer!=value)
				{
					this._PartManufacturer=value;
					this.IsDirty=true;
				}
			}
		}
		/// <summary>
		/// The setter below keeps the same change-only rule despite its different layout.
		/// </summary>
		[Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
		 Category("Part import"),
		 DefaultValue(false)]
		public bool PartNotes
		{
			get{return this._PartNotes;}
            set
            {
                if (this._PartNotes != value)
                {
                    this._PartNotes = value;
                    this.IsDirty = true;
                }
            }





        }

		/// <summary>
		/// Feeds PartUpdate. Element PartRetail is read with no presence check.
		/// </summary>
		[Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
		 Category("Part import"),
		 DefaultValue(false)]
		public bool PartRetail
		{
			get{return this._PartRetail;}
			set
			{
				if(this._PartRetail!=value)
				{
					this._PartRetail=value;
					this.IsDirty=true;
				}
			}
		}
		/// <summary>
		/// Written as element PartTrackSerialNumber and read back unconditionally.
		/// </summary>
		[Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
		 Category("Part import"),
		 DefaultValue(false)]
		public bool PartTrackSerialNumber
		{
			get{return this._PartTrackSerialNumber;}
			set
			{
				if(this._PartTrackSerialNumber!=value)
				{
					this._PartTrackSerialNumber=value;
					this.IsDirty=true;
				}
			}
		}

		/// <summary>
		/// Feeds PartUpdate and is written as element PartUnitOfMeasureID.
		/// </summary>
		[Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
		 Category("Part import"),
		 DefaultValue(false)]
		public bool PartUnitOfMeasureID
		{
			get{return this._PartUnitOfMeasureID;}
			set
			{
				if(this._PartUnitOfMeasureID!=value)
				{
					this._PartUnitOfMeasureID=value;
					this.IsDirty=true;
				}
			}
		}
		/// <summary>
		/// Feeds PartUpdate. Element PartUPC must be present when loading.
		/// </summary>
		[Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
		 Category("Part import"),
		 DefaultValue(false)]
		public bool PartUPC
		{
			get{return this._PartUPC;}
			set
			{
				if(this._PartUPC!=value)
				{
					this._PartUPC=value;
					this.IsDirty=true;
				}
			}
		}
		/// <summary>
		/// The last term of PartUpdate and the last part element read from XML.
		/// </summary>
		[Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
		 Category("Part import"),
		 DefaultValue(false)]
		public bool PartWholesaler
		{
			get{return this._PartWholesaler;}
			set
			{
				if(this._PartWholesaler!=value)
				{
					this._PartWholesaler=value;
					this.IsDirty=true;
				}
			}
		}

		//
		//Unit list import related properties are part of this grouping
		//
		[Browsable(false)]
		public bool UnitUpdate
		{
			// True when at least one unit overwrite flag is set. UnitWarrantyLength is included,
			// so a flag restored only from newer XML still counts.
			get{return this._UnitClientID 
				  ||
				  this._UnitModelID
				  ||
				  this._UnitNotes
				  ||
				  this._UnitPurchasedFromVendor
				  ||
				  this._UnitReceipt
				  ||
				  this._UnitPurchasedDate
				  ||
				  this._UnitDescription
				  ||
				  this._UnitMetered
                  ||
                  this._UnitWarrantyLength;
            }
		}

		/// <summary>
		/// Feeds UnitUpdate. Element UnitClientID is the first unit element read, with no presence
		/// check.
		/// </summary>
		[Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
		 Category("Unit import"),
		 DefaultValue(false)]
		public bool UnitClientID 
		{
			get{return this._UnitClientID ;}
			set
			{
				if(this._UnitClientID !=value)
				{
					this._UnitClientID =value;
					this.IsDirty=true;
				}
			}
		}
		/// <summary>
		/// Feeds UnitUpdate and is written as element UnitModelID, which is read unconditionally.
		/// </summary>
		[Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
		 Category("Unit import"),
		 DefaultValue(false)]
		public bool UnitModelID
		{
			get{return this._UnitModelID;}
			set
			{
				if(this._UnitModelID!=value)
				{
					this._UnitModelID=value;
					this.IsDirty=true;
				}
			}
		}
		/// <summary>
		/// Written as element UnitNotes. Loading fails if that element is missing.
		/// </summary>
		[Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
		 Category("Unit import"),
		 DefaultValue(false)]
		public bool UnitNotes
		{
			get{return this._UnitNotes;}
			set
			{
				if(this._UnitNotes!=value)
				{
					this._UnitNotes=value;
					this.IsDirty=true;
				}
			}
		}

		/// <summary>
		/// Feeds UnitUpdate and is written as element UnitPurchasedFromVendor.
		/// </summary>
		[Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
		 Category("Unit import"),
		 DefaultValue(false)]
		public bool UnitPurchasedFromVendor
		{
			get{return this._UnitPurchasedFromVendor;}
			set
			{
				if(this._UnitPurchasedFromVendor!=value)
				{
					this._UnitPurchasedFromVendor=value;
					this.IsDirty=true;
				}
			}
		}
		/// <summary>
		/// Feeds UnitUpdate. Element UnitReceipt is read with no presence check.
		/// </summary>
		[Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
		 Category("Unit import"),
		 DefaultValue(false)]
		public bool UnitReceipt
		{
			get{return this._UnitReceipt;}
			set
			{
				if(this._UnitReceipt!=value)
				{
					this._UnitReceipt=value;
					this.IsDirty=true;
				}
			}
		}
		/// <summary>
		/// Written as element UnitPurchasedDate and read back unconditionally.
		/// </summary>
		[Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
		 Category("Unit import"),
		 DefaultValue(false)]
		public bool UnitPurchasedDate
		{
			get{return this._UnitPurchasedDate;}
			set
			{
				if(this._UnitPurchasedDate!=value)
				{
					this._UnitPurchasedDate=value;
					this.IsDirty=true;
				}
			}
		}

		/// <summary>
		/// Feeds UnitUpdate and is written as element UnitDescription.
		/// </summary>
		[Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
		 Category("Unit import"),
		 DefaultValue(false)]
		public bool UnitDescription
		{
			get{return this._UnitDescription;}
			set
			{
				if(this._UnitDescription!=value)
				{
					this._UnitDescription=value;
					this.IsDirty=true;
				}
			}
		}
		/// <summary>
		/// The last unit flag read unconditionally. Only UnitWarrantyLength, after it, is checked
		/// first.
		/// </summary>
		[Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
		 Category("Unit import"),
		 DefaultValue(false)]
		public bool UnitMetered
		{
			get{return this._UnitMetered;}
			set
			{
				if(this._UnitMetered!=value)
				{
					this._UnitMetered=value;
					this.IsDirty=true;
				}
			}
        }


        /// <summary>
        /// Example: if this is true and XML lacking a UnitWarrantyLength element is then loaded, it
        /// stays true, so UnitUpdate stays true even when every other unit element says false.
        /// </summary>
        [Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
         Category("Unit import"),
         DefaultValue(false)]
        public bool UnitWarrantyLength
        {
            get { return this._UnitWarrantyLength; }
            set
            {
                if (this._UnitWarrantyLength != value)
                {
                    this._UnitWarrantyLength = value;
                    this.IsDirty = true;
                }
            }
        }




        //
        //Rate list import related properties are part of this grouping
        //
        [Browsable(false)]
		public bool RateUpdate
		{
			get
			{
				// True when at least one rate overwrite flag is set.
				return this._RateDescription
				||
				this._RateAccountNumber
				||
				this._RateCost
				||
				this._RateCharge
				||
				this._RateContractRate
				||
				this._RateType
				||
				this._RateUnitChargeDescription
				||
				this._RateAccountNumber
				||
				this._RateClientGroup
                ||
                this._RateRegion;
            }
		}
		/// <summary>
		/// XML without a RateDescription element leaves all nine rate flags unchanged, even if
		/// other rate elements are present.
		/// </summary>
		[Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
		 Category("Rate import"),
		 DefaultValue(false)]
		public bool RateDescription
		{
			get{return this._RateDescription;}
			set
			{
				if(this._RateDescription!=value)
				{
					this._RateDescription=value;
					this.IsDirty=true;
				}
			}
		}
		/// <summary>
		/// Feeds RateUpdate. Its element is read only inside the RateDescription check.
		/// </summary>
		[Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
		 Category("Rate import"),
		 DefaultValue(false)]
		public bool RateAccountNumber
		{
			get{return this._RateAccountNumber;}
			set
			{
				if(this._RateAccountNumber!=value)
				{
					this._RateAccountNumber=value;
					this.IsDirty=true;
				}
			}
		}
		/// <summary>
		/// Feeds RateUpdate and loads only when RateDescription is present.
		/// </summary>
		[Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
		 Category("Rate import"),
		 DefaultValue(false)]
		public bool RateCost
		{
			get{return this._RateCost;}
			set
			{
				if(this._RateCost!=value)
				{
					this._RateCost=value;
					this.IsDirty=true;
				}
			}
		}

		/// <summary>
		/// Written as element RateCharge and read under the RateDescription check.
		/// </summary>
		[Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
		 Category("Rate import"),
		 DefaultValue(false)]
		public bool RateCharge
		{
			get{return this._RateCharge;}
			set
			{
				if(this._RateCharge!=value)
				{
					this._RateCharge=value;
					this.IsDirty=true;
				}
			}
		}

		/// <summary>
		/// Feeds RateUpdate and loads only alongside RateDescription.
		/// </summary>
		[Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
		 Category("Rate import"),
		 DefaultValue(false)]
		public bool RateContractRate
		{
			get{return this._RateContractRate;}
			set
			{
				if(this._RateContractRate!=value)
				{
					this._RateContractRate=value;
					this.IsDirty=true;
				}
			}
		}
		/// <summary>
		/// Feeds RateUpdate. Element RateType must exist whenever RateDescription does.
		/// </summary>
		[Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
		 Category("Rate import"),
		 DefaultValue(false)]
		public bool RateType
		{
			get{return this._RateType;}
			set
			{
				if(this._RateType!=value)
				{
					this._RateType=value;
					this.IsDirty=true;
				}
			}
		}
		/// <summary>
		/// Written as element RateUnitChargeDescription and read under the RateDescription check.
		/// </summary>
		[Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
		 Category("Rate import"),
		 DefaultValue(false)]
		public bool RateUnitChargeDescription
		{
			get{return this._RateUnitChargeDescription;}
			set
			{
				if(this._RateUnitChargeDescription!=value)
				{
					this._RateUnitChargeDescription=value;
					this.IsDirty=true;
				}
			}
		}
		
		/// <summary>
		/// Feeds RateUpdate. Loading fails if RateDescription is present but this element is not.
		/// </summary>
		[Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
			  Category("Rate import"),
			  DefaultValue(false)]
		public bool RateClientGroup
		{
			get{return this._RateClientGroup;}
			set
			{
				if(this._RateClientGroup!=value)
				{
					this._RateClientGroup=value;
					this.IsDirty=true;
				}
			}
        }

        /// <summary>
        /// The last rate element read. If RateDescription exists but this element does not, loading
        /// throws after the other eight rate flags have already been replaced.
        /// </summary>
        [Description("True=overwrite this field if duplicate record, false=do not overwrite on duplicate"),
			  Category("Rate import"),
			  DefaultValue(false)]
        public bool RateRegion
        {
            get { return this._RateRegion; }
            set
            {
                if (this._RateRegion != value)
                {
                    this._RateRegion = value;
                    this.IsDirty = true;
                }
            }
        }





        //Keep memory of the last fields mapped from data file to memory client, part or unit object
        //fields using string value stored to save user time if they loaded
        //the same saved import file multiple times.
        private string _ClientLastMapping = "";
		/// <summary>
		/// All eleven mapping strings start empty and are stored as the text of their own XML
		/// elements.
		/// </summary>
		private string _PartLastMapping = "";
		private string _UnitLastMapping = "";
        private string _AssemblyLastMapping = "";
        private string _WorkorderStatusLastMapping = "";
        private string _WorkorderCategoryLastMapping = "";
        private string _WorkorderItemTypeLastMapping = "";
        private string _UnitServiceTypeLastMapping = "";
        private string _PriorityLastMapping = "";


       

                
        /// <summary>
        /// These two follow the same rules as the mappings above: written as element text, and
        /// reset to empty when their element is absent on load.
        /// </summary>
        private string _PartCategoryLastMapping = "";
		private string _RateLastMapping = "";


		/// <summary>
		/// Unlike the overwrite flags, assigning any mapping marks the object dirty, even when the
		/// value is unchanged. Re-saving the same mapping therefore still counts as a change.
		/// </summary>
		[Browsable(false)]
		public string ClientLastMapping
		{
			get{return this._ClientLastMapping;}
			set
			{
				if(this._ClientLastMapping!=value)
				{
					this._ClientLastMapping=value;
				}
				this.IsDirty=true;
			}
		}

		/// <summary>
		/// Stored as element PartLastMapping. Loading XML without it resets this to an empty string
		/// instead of keeping the current value.
		/// </summary>
		[Browsable(false)]
		public string PartLastMapping
		{
			get{return this._PartLastMapping;}
			set
			{
				if(this._PartLastMapping!=value)
				{
					this._PartLastMapping=value;
				}
				this.IsDirty=true;
			}
		}

		/// <summary>
		/// Separate from UnitServiceTypeLastMapping. Each has its own field and element.
		/// </summary>
		[Browsable(false)]
		public string UnitLastMapping
		{
			get{return this._UnitLastMapping;}
			set
			{
				if(this._UnitLastMapping!=value)
				{
					this._UnitLastMapping=value;
				}
				this.IsDirty=true;
			}
		}

		/// <summary>
		/// No overwrite flags or Update property go with this mapping; only the string is kept.
		/// </summary>
		[Browsable(false)]
		public string AssemblyLastMapping
		{
			get{return this._AssemblyLastMapping;}
			set
			{
				if(this._AssemblyLastMapping!=value)
				{
					this._AssemblyLastMapping=value;
				}
				this.IsDirty=true;
			}
		}

		/// <summary>
		/// Like the other work order mappings below, this has no matching overwrite flags or Update
		/// property in this class.
		/// </summary>
		[Browsable(false)]
		public string WorkorderStatusLastMapping
		{
			get{return this._WorkorderStatusLastMapping;}
			set
			{
				if(this._WorkorderStatusLastMapping!=value)
				{
					this._WorkorderStatusLastMapping=value;
				}
				this.IsDirty=true;
			}
		}

		[Browsable(false)]
		public string WorkorderCategoryLastMapping
		{
			get{return this._WorkorderCategoryLastMapping;}
			set
			{
				if(this._WorkorderCategoryLastMapping!=value)
				{
					this._WorkorderCategoryLastMapping=value;
				}
				this.IsDirty=true;
			}
		}

		[Browsable(false)]
		public string WorkorderItemTypeLastMapping
		{
			get{return this._WorkorderItemTypeLastMapping;}
			set
			{
				if(this._WorkorderItemTypeLastMapping!=value)
				{
					this._WorkorderItemTypeLastMapping=value;
				}
				this.IsDirty=true;
			}
		}

		/// <summary>
		/// Stored as element UnitServiceTypeLastMapping and reset to empty when that element is
		/// absent.
		/// </summary>
		[Browsable(false)]
		public string UnitServiceTypeLastMapping
		{
			get{return this._UnitServiceTypeLastMapping;}
			set
			{
				if(this._UnitServiceTypeLastMapping!=value)
				{
					this._UnitServiceTypeLastMapping=value;
				}
				this.IsDirty=true;
			}
		}

		/// <summary>
		/// Stored as element PriorityLastMapping. It has no matching flags.
		/// </summary>
		[Browsable(false)]
		public string PriorityLastMapping
		{
			get{return this._PriorityLastMapping;}
			set
			{
				if(this._PriorityLastMapping!=value)
				{
					this._PriorityLastMapping=value;
				}
				this.IsDirty=true;
			}
		}

		/// <summary>
		/// Stored as element PartCategoryLastMapping and reset to empty when that element is
		/// absent.
		/// </summary>
		[Browsable(false)]
		public string PartCategoryLastMapping
		{
			get{return this._PartCategoryLastMapping;}
			set
			{
				if(this._PartCategoryLastMapping!=value)
				{
					this._PartCategoryLastMapping=value;
				}
				this.IsDirty=true;
			}
		}

		/// <summary>
		/// Same dirty rule as ClientLastMapping: every assignment sets IsDirty.
		/// </summary>
		[Browsable(false)]
		public string RateLastMapping
		{
			get{return this._RateLastMapping;}
			set
			{
				if(this._RateLastMapping!=value)
				{
					this._RateLastMapping=value;
				}
				this.IsDirty=true;
			}
		}


		//
		// ******** CONSTRUCTOR **********************************************
		public IECSVData()
		{
		}

		/// <summary>
		/// Gets/Sets xml for this client import options object
		/// </summary>
		[Browsable(false)]				  
		public string XMLData
		{
			// Builds one ImportExportCSVSettings root with one child element per field, indented.
			// Reading looks elements up by name, so their order here does not matter, but every
			// name written here must match the name the setter reads.
			get
			{

                // The writer's output collects in sb through the StringWriter wrapped around it.
                StringBuilder sb = new StringBuilder();
                // A StringWriter reports UTF-16, so the XML declaration names utf-16. The setter
                // parses the text with LoadXml from a string, which accepts that declaration.
                XmlTextWriter w = new XmlTextWriter(new StringWriter(sb));
                // Indentation adds whitespace only between elements. Each leaf holds its value
                // with nothing around it, so InnerText reads back exactly what was written.
                w.Formatting = Formatting.Indented;

                //start doc, root
                w.WriteStartDocument(true);
                // This root name must match the /ImportExportCSVSettings prefix of every XPath in
                // the setter. Renaming one side alone makes every unconditional read fail.
                w.WriteStartElement("ImportExportCSVSettings");

                // XmlConvert writes booleans as lowercase "true" or "false", which is what
                // XmlConvert.ToBoolean reads back.
                w.WriteElementString("ClientPostalAddress", XmlConvert.ToString(this._ClientPostalAddress));
				w.WriteElementString("ClientPhysicalAddress", XmlConvert.ToString(this._ClientPhysicalAddress));
				w.WriteElementString("ClientContact", XmlConvert.ToString(this._ClientContact));
				w.WriteElementString("ClientContactNotes", XmlConvert.ToString(this._ClientContactNotes));
				w.WriteElementString("ClientPhoneNumbers", XmlConvert.ToString(this._ClientPhoneNumbers));
				w.WriteElementString("ClientEmail", XmlConvert.ToString(this._ClientEmail));
				w.WriteElementString("ClientWebSite", XmlConvert.ToString(this._ClientWebSite));
				w.WriteElementString("ClientAccountNumber", XmlConvert.ToString(this._ClientAccountNumber));
				w.WriteElementString("ClientNotes", XmlConvert.ToString(this._ClientNotes));
				w.WriteElementString("ClientTechNotes", XmlConvert.ToString(this._ClientTechNotes));
				w.WriteElementString("ClientPopupNotes", XmlConvert.ToString(this._ClientPopupNotes));
                w.WriteElementString("ClientGroup", XmlConvert.ToString(this._ClientGroup));
                w.WriteElementString("ClientDispatchZone", XmlConvert.ToString(this._ClientDispatchZone));
                w.WriteElementString("ClientRegion", XmlConvert.ToString(this._ClientRegion));





                // Part flags, all read back unconditionally, so all eleven must stay in this list.
                w.WriteElementString("PartName", XmlConvert.ToString(this._PartName));
				w.WriteElementString("PartAlternativeWholesaler", XmlConvert.ToString(this._PartAlternativeWholesaler));
				w.WriteElementString("PartCategoryID", XmlConvert.ToString(this._PartCategoryID));
				w.WriteElementString("PartCost", XmlConvert.ToString(this._PartCost));
				w.WriteElementString("PartManufacturer", XmlConvert.ToString(this._PartManufacturer));
				w.WriteElementString("PartNotes", XmlConvert.ToString(this._PartNotes));
				w.WriteElementString("PartRetail", XmlConvert.ToString(this._PartRetail));
				w.WriteElementString("PartTrackSerialNumber", XmlConvert.ToString(this._PartTrackSerialNumber));
				w.WriteElementString("PartUnitOfMeasureID", XmlConvert.ToString(this._PartUnitOfMeasureID));
				w.WriteElementString("PartUPC", XmlConvert.ToString(this._PartUPC));
				w.WriteElementString("PartWholesaler", XmlConvert.ToString(this._PartWholesaler));

				
				// Unit flags. UnitWarrantyLength is among them, so XML from this getter always
				// takes the guarded branch in the setter.
				w.WriteElementString("UnitClientID", XmlConvert.ToString(this._UnitClientID));
				w.WriteElementString("UnitModelID", XmlConvert.ToString(this._UnitModelID));
				w.WriteElementString("UnitNotes", XmlConvert.ToString(this._UnitNotes));
				w.WriteElementString("UnitPurchasedFromVendor", XmlConvert.ToString(this._UnitPurchasedFromVendor));
				w.WriteElementString("UnitReceipt", XmlConvert.ToString(this._UnitReceipt));
				w.WriteElementString("UnitPurchasedDate", XmlConvert.ToString(this._UnitPurchasedDate));
				w.WriteElementString("UnitDescription", XmlConvert.ToString(this._UnitDescription));
				w.WriteElementString("UnitMetered", XmlConvert.ToString(this._UnitMetered));
                w.WriteElementString("UnitWarrantyLength", XmlConvert.ToString(this._UnitWarrantyLength));


                // RateDescription is written with the other rate flags, and the setter needs it
                // before it reads any rate element.
                w.WriteElementString("RateDescription", XmlConvert.ToString(this._RateDescription));
				w.WriteElementString("RateAccountNumber", XmlConvert.ToString(this._RateAccountNumber));
				w.WriteElementString("RateCost", XmlConvert.ToString(this._RateCost));
				w.WriteElementString("RateCharge", XmlConvert.ToString(this._RateCharge));
				w.WriteElementString("RateContractRate", XmlConvert.ToString(this._RateContractRate));
				w.WriteElementString("RateType", XmlConvert.ToString(this._RateType));
				w.WriteElementString("RateUnitChargeDescription", XmlConvert.ToString(this._RateUnitChargeDescription));
				w.WriteElementString("RateAccountNumber", XmlConvert.ToString(this._RateAccountNumber));
				w.WriteElementString("RateClientGroup", XmlConvert.ToString(this._RateClientGroup));
                w.WriteElementString("RateRegion", XmlConvert.ToString(this._RateRegion));

                //
                w.WriteElementString("ClientLastMapping", this._ClientLastMapping);
				// Mappings are written as text. The writer escapes characters such as < and &, and
				// InnerText returns them unescaped on load.
				w.WriteElementString("PartLastMapping", this._PartLastMapping);
				w.WriteElementString("UnitLastMapping", this._UnitLastMapping);
                w.WriteElementString("AssemblyLastMapping", this._AssemblyLastMapping);
                w.WriteElementString("WorkorderStatusLastMapping", this._WorkorderStatusLastMapping);
                w.WriteElementString("WorkorderCategoryLastMapping", this._WorkorderCategoryLastMapping);
                w.WriteElementString("WorkorderItemTypeLastMapping", this._WorkorderItemTypeLastMapping);
                w.WriteElementString("UnitServiceTypeLastMapping", this._UnitServiceTypeLastMapping);
                w.WriteElementString("PriorityLastMapping", this._PriorityLastMapping);




                w.WriteElementString("PartCategoryLastMapping", this._PartCategoryLastMapping);
				w.WriteElementString("RateLastMapping", this._RateLastMapping);

                //end doc, root
                w.WriteEndElement();
                // WriteEndDocument completes the document after the root element is closed.
                w.WriteEndDocument();
                // Flush and Close must come before sb.ToString(), otherwise the closing tags may
                // still be held in the writer's buffer and the returned XML would be cut off.
                w.Flush();
                // Close also closes the StringWriter. sb itself is unaffected and still holds the
                // text.
                w.Close();
                
                //return it
                return sb.ToString();
			}

			// Replaces every setting with the values in the XML. Values go straight into the
			// backing fields, not through the properties, so loading never sets IsDirty. A freshly
			// loaded object only counts as changed after the user edits it.
			set
			{
				// A new document is built on each assignment, so only the field values left alone
				// by the guarded reads below carry over from before.
				XmlDocument doc=new XmlDocument();
				// With no resolver, no external DTDs or entities are fetched while the settings
				// text is parsed.
				doc.XmlResolver=null;
				try
				{
					doc.LoadXml(value);
				}
				catch(Exception ex)
				{
					// Any parse failure, including empty or malformed text, surfaces as an
					// ApplicationException that carries the parser's message.
					throw new ApplicationException("Error: exception in ImportExportCSVSettings::XMLData.set()->LoadXml:\r\n." + ex.Message,ex.InnerException);
				}
				// These overwrite flags are read without a null check, so each element must exist
				// under the root. A missing element throws when InnerText is read. Text other than
				// true/false/1/0 makes XmlConvert.ToBoolean throw a FormatException.
				this._ClientPostalAddress=XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings" + "/ClientPostalAddress").InnerText);
				// If a read throws partway, fields already assigned keep their new values and
				// later fields keep their old ones, since nothing is rolled back.
				this._ClientPhysicalAddress=XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings" + "/ClientPhysicalAddress").InnerText);
				// Example: element text "1" loads as true and "0" as false, while "True" with a
				// capital letter throws.
				this._ClientContact=XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings"  + "/ClientContact").InnerText);
				this._ClientContactNotes=XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings"  + "/ClientContactNotes").InnerText);
				this._ClientPhoneNumbers=XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings"  + "/ClientPhoneNumbers").InnerText);
				this._ClientEmail=XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings"  + "/ClientEmail").InnerText);
				this._ClientWebSite=XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings"  + "/ClientWebSite").InnerText);
				this._ClientAccountNumber=XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings"  + "/ClientAccountNumber").InnerText);
				this._ClientNotes=XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings"  + "/ClientNotes").InnerText);
				this._ClientTechNotes=XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings"  + "/ClientTechNotes").InnerText);
				this._ClientPopupNotes=XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings"  + "/ClientPopupNotes").InnerText);

                // Only the ClientGroup element is tested. When it is present, ClientDispatchZone
                // and ClientRegion must be present too, because they are read unchecked. When it
                // is absent, all three keep their current values.
                if(doc.SelectSingleNode("/ImportExportCSVSettings" + "/ClientGroup")!=null)
                {
                    //Older settings xml may not contain these
                    this._ClientGroup = XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings" +"/ClientGroup").InnerText);
                    this._ClientDispatchZone = XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings" + "/ClientDispatchZone").InnerText);
                    this._ClientRegion = XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings" + "/ClientRegion").InnerText);
                }

                // Part flags are read with no presence check, so XML lacking any of the eleven
                // part elements throws here.
                this._PartName=XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings"  + "/PartName").InnerText);
				this._PartAlternativeWholesaler=XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings" + "/PartAlternativeWholesaler").InnerText);
				this._PartCategoryID=XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings" + "/PartCategoryID").InnerText);
				this._PartCost=XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings" + "/PartCost").InnerText);
				this._PartManufacturer=XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings"  + "/PartManufacturer").InnerText);
				this._PartNotes=XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings" + "/PartNotes").InnerText);
				this._PartRetail=XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings"  + "/PartRetail").InnerText);
				this._PartTrackSerialNumber=XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings"  + "/PartTrackSerialNumber").InnerText);
				this._PartUnitOfMeasureID=XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings"  + "/PartUnitOfMeasureID").InnerText);
				this._PartUPC=XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings"  + "/PartUPC").InnerText);
				this._PartWholesaler=XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings" + "/PartWholesaler").InnerText);

				// The first eight unit flags are read unconditionally. Only UnitWarrantyLength
				// below is checked first.
				this._UnitClientID=XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings" + "/UnitClientID").InnerText);
				this._UnitModelID=XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings" + "/UnitModelID").InnerText);
				this._UnitNotes=XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings" + "/UnitNotes").InnerText);
				this._UnitPurchasedFromVendor=XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings"  + "/UnitPurchasedFromVendor").InnerText);
				this._UnitReceipt=XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings"  + "/UnitReceipt").InnerText);
				this._UnitPurchasedDate=XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings" + "/UnitPurchasedDate").InnerText);
				this._UnitDescription=XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings"  + "/UnitDescription").InnerText);
				this._UnitMetered=XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings"  + "/UnitMetered").InnerText);

                // If this element is absent, the field keeps whatever value it already held (false
                // on a new object) instead of throwing.
                if(doc.SelectSingleNode("/ImportExportCSVSettings"  + "/UnitWarrantyLength")!=null)
                {
                    //added to settings in a later version so need to check if available or will produce error
                    this._UnitWarrantyLength=XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings" + "/UnitWarrantyLength").InnerText);
                }

                // Only RateDescription is tested. When it is present, the other eight rate
                // elements must exist too; when it is absent, all nine rate flags keep their
                // current values.
                if(doc.SelectSingleNode("/ImportExportCSVSettings" + "/RateDescription")!=null)
                {
                    this._RateDescription=XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings" + "/RateDescription").InnerText);
                    this._RateAccountNumber=XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings" + "/RateAccountNumber").InnerText);
                    this._RateCost=XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings" + "/RateCost").InnerText);
                    this._RateCharge=XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings" + "/RateCharge").InnerText);
                    this._RateContractRate=XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings" + "/RateContractRate").InnerText);
                    this._RateType=XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings" + "/RateType").InnerText);
                    this._RateUnitChargeDescription=XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings" + "/RateUnitChargeDescription").InnerText);
                    this._RateClientGroup=XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings" + "/RateClientGroup").InnerText);
                    this._RateRegion=XmlConvert.ToBoolean(doc.SelectSingleNode("/ImportExportCSVSettings" + "/RateRegion").InnerText);
                }

                //upgrade path.
                if (doc.SelectSingleNode("/ImportExportCSVSettings" + "/ClientLastMapping")!=null)
                    this._ClientLastMapping = doc.SelectSingleNode("/ImportExportCSVSettings" + "/ClientLastMapping").InnerText;
                else
                    this._ClientLastMapping = "";

                // Same rule as the client mapping: absent means "".
                if (doc.SelectSingleNode("/ImportExportCSVSettings" + "/PartLastMapping")!=null)
                    this._PartLastMapping = doc.SelectSingleNode("/ImportExportCSVSettings" + "/PartLastMapping").InnerText;
                else
                    this._PartLastMapping = "";

                // Example: if UnitLastMapping holds text and the loaded XML lacks its element, it
                // is set to empty, whereas a missing UnitWarrantyLength element leaves that flag
                // unchanged.
                if (doc.SelectSingleNode("/ImportExportCSVSettings" + "/UnitLastMapping")!=null)
                    this._UnitLastMapping = doc.SelectSingleNode("/ImportExportCSVSettings" + "/UnitLastMapping").InnerText;
                else
                    this._UnitLastMapping = "";

                // Each presence test and its read look the node up twice with the same XPath, and
                // both calls return the first matching element.
                if (doc.SelectSingleNode("/ImportExportCSVSettings" + "/AssemblyLastMapping") != null)
                    this._AssemblyLastMapping = doc.SelectSingleNode("/ImportExportCSVSettings" + "/AssemblyLastMapping").InnerText;
                else
                    this._AssemblyLastMapping = "";

                // Same rule as the client mapping: absent means "".
                if (doc.SelectSingleNode("/ImportExportCSVSettings" + "/RateLastMapping") != null)
                    this._RateLastMapping = doc.SelectSingleNode("/ImportExportCSVSettings" + "/RateLastMapping").InnerText;
                else
                    this._RateLastMapping = "";



                // Same rule as the client mapping: absent means "".
                if (doc.SelectSingleNode("/ImportExportCSVSettings" + "/WorkorderStatusLastMapping") != null)
                    this._WorkorderStatusLastMapping = doc.SelectSingleNode("/ImportExportCSVSettings" + "/WorkorderStatusLastMapping").InnerText;
                else
                    this._WorkorderStatusLastMapping = "";


                // Absent means empty, as with the other mappings, so an earlier value is not kept.
                if (doc.SelectSingleNode("/ImportExportCSVSettings" + "/WorkorderCategoryLastMapping") != null)
                    this._WorkorderCategoryLastMapping = doc.SelectSingleNode("/ImportExportCSVSettings" + "/WorkorderCategoryLastMapping").InnerText;
                else
                    this._WorkorderCategoryLastMapping = "";

                
                // Stored as element WorkorderItemTypeLastMapping and reset to empty when that
                // element is absent.
                if (doc.SelectSingleNode("/ImportExportCSVSettings" + "/WorkorderItemTypeLastMapping") != null)
                    this._WorkorderItemTypeLastMapping = doc.SelectSingleNode("/ImportExportCSVSettings" + "/WorkorderItemTypeLastMapping").InnerText;
                else
                    this._WorkorderItemTypeLastMapping = "";



                // Absent means empty, so loading XML without this element clears any mapping held
                // before.
                if (doc.SelectSingleNode("/ImportExportCSVSettings" + "/UnitServiceTypeLastMapping") != null)
                    this._UnitServiceTypeLastMapping = doc.SelectSingleNode("/ImportExportCSVSettings" + "/UnitServiceTypeLastMapping").InnerText;
                else
                    this._UnitServiceTypeLastMapping = "";

                // Stored as element PriorityLastMapping and reset to empty when that element is
                // absent.
                if (doc.SelectSingleNode("/ImportExportCSVSettings" + "/PriorityLastMapping") != null)
                    this._PriorityLastMapping = doc.SelectSingleNode("/ImportExportCSVSettings" + "/PriorityLastMapping").InnerText;
                else
                    this._PriorityLastMapping = "";



                // Same rule as the client mapping: absent means "".
                if (doc.SelectSingleNode("/ImportExportCSVSettings" + "/PartCategoryLastMapping") != null)
                    this._PartCategoryLastMapping = doc.SelectSingleNode("/ImportExportCSVSettings" + "/PartCategoryLastMapping").InnerText;
                else
                    this._PartCategoryLastMapping = "";
            }
		}
	}//end class
}//end namespace
