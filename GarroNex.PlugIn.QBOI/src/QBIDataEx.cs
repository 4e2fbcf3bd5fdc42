/*
 * Holds the options for a QuickBooks invoicing plug-in: work order statuses, charge-as names,
 * invoice templates, account references, defaults and print, email and close flags. Every property
 * setter raises the public IsDirty flag only when the new value differs from the stored one. The
 * XMLData property turns all fields into one QBIOptions XML document and parses one back. Copy
 * pulls a subset of fields from a QBIData instance. Neither the XMLData setter nor Copy touches
 * IsDirty, so loading or copying leaves the flag as it was.
 */
using System;
using System.Windows.Forms;
using System.IO;
using System.Xml;
using System.Text;

namespace GarroNex.PlugIn.QBOI
{
    /// <summary>
    /// Marked serializable, so runtime serialization also carries IsDirty along with the private
    /// backing fields.
    /// </summary>
    [Serializable]
    public class QBIDataEx
	{
        /// <summary>
        /// Set to true by any property setter that changes a value. Nothing in this class resets it
        /// to false, so the owner must clear it after saving.
        /// </summary>
        public bool IsDirty;

        /// <summary>
        /// Guid.Empty means no status chosen. NothingSet treats it as unset.
        /// </summary>
        private Guid _PreWOStatus = Guid.Empty;
        private Guid _PostWOStatus = Guid.Empty;
        private string _OutsideServiceChargeAs = "";
        private string _WorkorderItemLoanChargeAs = "";
        private string _MiscExpenseChargeAs = "";
        private string _QBInvoiceTemplate = "";
        /// <summary>
        /// The three true defaults below (memo, print, email) and AutoClose stay in effect until
        /// XMLData or a setter overrides them.
        /// </summary>
        private bool _SetMemoField = true;
        private string _TransactionClass = "";
        private bool _ToBePrinted = true;
        private bool _ToBeEmailed = true;
        private string _InvoiceHeaderTemplate = "";
        private string _InvoiceFooterTemplate = "";
        private string _InvoiceUnitTemplate = "";
        private string _InvoiceServiceTemplate = "";
        private string _InvoiceTravelTemplate = "";
        private string _InvoiceOutsideServiceTemplate = "";
        private string _InvoiceMiscExpenseTemplate = "";
        private string _InvoiceLoanItemTemplate = "";
        private bool _AutoClose = true;

        private string _QBInventoryIncomeAccountReference = "";
        private string _QBInventoryCOGSAccountRef = "";
        private string _QBInventoryAssetAccountRef = "";
        private string _QBServiceIncomeAccountRef = "";
        private string _TermsDefault = "";
        /// <summary>
        /// Starts as the shared no-tax code constant rather than an empty string. The XMLData
        /// setter only replaces it when the element is present.
        /// </summary>
        private string _CustomerTaxCodeDefault = Util.TAX_CODE_ID_NO_TAX;
        private bool _ImportItemTaxable = true;

        public QBIDataEx()
        {
        }

        public string QBInventoryIncomeAccountReference
        {
            get { return _QBInventoryIncomeAccountReference; }
            set
            {
                if (_QBInventoryIncomeAccountReference != value)
                {
                    _QBInventoryIncomeAccountReference = value;
                    IsDirty = true;
                }
            }
        }

        public string QBInventoryCOGSAccountRef
        {
            get { return _QBInventoryCOGSAccountRef; }
            set
            {
                if (_QBInventoryCOGSAccountRef != value)
                {
                    _QBInventoryCOGSAccountRef = value;
                    IsDirty = true;
                }
            }
        }

        public string QBInventoryAssetAccountRef
        {
            get { return _QBInventoryAssetAccountRef; }
            set
            {
                if (_QBInventoryAssetAccountRef != value)
                {
                    _QBInventoryAssetAccountRef = value;
                    IsDirty = true;
                }
            }
        }

        public string QBServiceIncomeAccountRef
        {
            get { return _QBServiceIncomeAccountRef; }
            set
            {
                if (_QBServiceIncomeAccountRef != value)
                {
                    _QBServiceIncomeAccountRef = value;
                    IsDirty = true;
                }
            }
        }

        public string TermsDefault
        {
            get { return _TermsDefault; }
            set
            {
                if (_TermsDefault != value)
                {
                    _TermsDefault = value;
                    IsDirty = true;
                }
            }
        }
		
		public Guid PreWOStatus
		{
			get	{return _PreWOStatus;}
			set	
			{
				// CompareTo returning non-zero is the same test as inequality here, so
				// re-assigning the same Guid leaves IsDirty untouched.
				if(_PreWOStatus.CompareTo(value) != 0)
				{
					_PreWOStatus = value;
					IsDirty = true;
				}
			}
		}
		public Guid PostWOStatus
		{
			get	{return _PostWOStatus;}
			set	
			{
				if(_PostWOStatus.CompareTo(value) != 0)
				{
					_PostWOStatus = value;
					IsDirty = true;
				}
			}
		}
        public string OutsideServiceChargeAs
		{
            get { return _OutsideServiceChargeAs; }
            set 
			{
                if (_OutsideServiceChargeAs != value)
				{
                    _OutsideServiceChargeAs = value;
					IsDirty = true;
				}
			}
		}
		public string MiscExpenseChargeAs
		{
			get	{return _MiscExpenseChargeAs;}
			set	
			{
				if(_MiscExpenseChargeAs != value)
				{
					_MiscExpenseChargeAs = value;
					IsDirty = true;
				}
			}
		}
		public string WorkorderItemLoanChargeAs
		{
            get { return _WorkorderItemLoanChargeAs; }
            set 
			{
                if (_WorkorderItemLoanChargeAs != value)
				{
                    _WorkorderItemLoanChargeAs = value;
					IsDirty = true;
				}
			}
		}
		public string QBInvoiceTemplate
		{
			get	{return _QBInvoiceTemplate;}
			set	
			{
				if(_QBInvoiceTemplate != value)
				{
					_QBInvoiceTemplate = value;
					IsDirty = true;
				}
			}
		}

		public bool SetMemoField
		{
			get	{return _SetMemoField;}
			set
			{
                if (_SetMemoField != value)
				{
					_SetMemoField = value;
					IsDirty = true;
				}
			}
		}
		public string TransactionClass
		{
			get	{return _TransactionClass;}
			set
			{
				if(_TransactionClass != value)
				{
					_TransactionClass = value;
					IsDirty = true;
				}
			}
		}
		public bool ToBePrinted
		{
			get	{return _ToBePrinted;}
			set
			{
                if (_ToBePrinted != value)
				{
					_ToBePrinted = value;
					IsDirty = true;
				}
			}
		}
		public bool ToBeEmailed
		{
			get	{return _ToBeEmailed;}
			set
			{
                if (_ToBeEmailed != value)
				{
					_ToBeEmailed = value;
					IsDirty = true;
				}
			}
		}
		public string InvoiceHeaderTemplate
		{
			get	{return _InvoiceHeaderTemplate;}
			set	
			{
				if(_InvoiceHeaderTemplate != value)
				{
					_InvoiceHeaderTemplate = value;
					IsDirty = true;
				}
			}
		}
		public string InvoiceFooterTemplate
		{
			get	{return _InvoiceFooterTemplate;}
			set	
			{
				if(_InvoiceFooterTemplate != value)
				{
					_InvoiceFooterTemplate = value;
					IsDirty = true;
				}
			}
		}
        public string InvoiceUnitTemplate
		{
            get { return _InvoiceUnitTemplate; }
            set
            {
                if (_InvoiceUnitTemplate != value)
                {
                    _InvoiceUnitTemplate = value;
                    IsDirty = true;
                }
            }
		}
		public string InvoiceServiceTemplate
		{
			get	{return _InvoiceServiceTemplate;}
			set	
			{
				if(_InvoiceServiceTemplate != value)
				{
					_InvoiceServiceTemplate = value;
					IsDirty = true;
				}
			}
		}
		public string InvoiceTravelTemplate
		{
			get	{return _InvoiceTravelTemplate;}
			set	
			{
				if(_InvoiceTravelTemplate != value)
				{
					_InvoiceTravelTemplate = value;
					IsDirty = true;
				}
			}
		}
        public string InvoiceOutsideServiceTemplate
		{
            get { return _InvoiceOutsideServiceTemplate; }
            set
            {
                if (_InvoiceOutsideServiceTemplate != value)
                {
                    _InvoiceOutsideServiceTemplate = value;
                    IsDirty = true;
                }
            }
		}
		public string InvoiceMiscExpenseTemplate
		{
			get	{return _InvoiceMiscExpenseTemplate;}
			set	
			{
				if(_InvoiceMiscExpenseTemplate != value)
				{
					_InvoiceMiscExpenseTemplate = value;
					IsDirty = true;
				}
			}
		}
		public string InvoiceLoanItemTemplate
		{
            get { return _InvoiceLoanItemTemplate; }
			set	
			{
                if (_InvoiceLoanItemTemplate != value)
				{
                    _InvoiceLoanItemTemplate = value;
					IsDirty = true;
				}
			}
		}
        /// <summary>
        /// True when a header template string is present. Any non-empty string counts, including
        /// whitespace.
        /// </summary>
        public bool HasInvoiceHeaderTemplate
        {
            get
            {
                return _InvoiceHeaderTemplate != "";
            }
        }
        /// <summary>
        /// True when the footer template or any of the six per-line templates (unit, service,
        /// travel, loan item, misc expense, outside service) is non-empty. It checks in that order
        /// and returns on the first hit. Example: every field empty except InvoiceTravelTemplate =
        /// "x" returns true at the fourth check. Because the test is against "", a null assigned
        /// through a setter also counts as present.
        /// </summary>
        public bool HasAnyInvoiceFooterTemplateFields
        {
            get
            {
                if(_InvoiceFooterTemplate != "")
                    return true;
                if (_InvoiceUnitTemplate != "")
                    return true;
                if (_InvoiceServiceTemplate != "")
                    return true;
                if (_InvoiceTravelTemplate != "")
                    return true;
                if (_InvoiceLoanItemTemplate != "")
                    return true;
                if (_InvoiceMiscExpenseTemplate != "")
                    return true;
                if (_InvoiceOutsideServiceTemplate != "")
                    return true;

                return false;
            }
        }
		public bool AutoClose
		{
			get	{return _AutoClose;}
			set	
			{
				if(_AutoClose != value)
				{
					_AutoClose = value;
					IsDirty = true;
				}
			}
		}
        public string CustomerTaxCodeDefault
        {
            get
            {
                return _CustomerTaxCodeDefault;
            }
            // Unlike the other setters, this one assigns the value even when it is unchanged. The
            // result is the same, since IsDirty is still only raised on a real change.
            set
            {
                if (_CustomerTaxCodeDefault != value)
                    IsDirty = true;

                _CustomerTaxCodeDefault = value;
            }
        }


        public bool ImportItemTaxable
        {
            get { return _ImportItemTaxable; }
            // Same change-then-flag pattern as the other setters, written on one line.
            set { if (_ImportItemTaxable != value) { _ImportItemTaxable = value; IsDirty = true; } }
        }
		#region IDataFace Members

		/// <summary>
		/// True only when both status Guids are empty and all five of OutsideServiceChargeAs,
		/// WorkorderItemLoanChargeAs, MiscExpenseChargeAs, TransactionClass and QBInvoiceTemplate
		/// are empty. Flags, invoice text templates, account references, terms and tax defaults are
		/// not checked. So a settings object with only InvoiceHeaderTemplate filled in still
		/// reports true.
		/// </summary>
		public bool NothingSet
		{
			get
			{
                if (_PreWOStatus == Guid.Empty 
					&& _PostWOStatus == Guid.Empty
					&& _OutsideServiceChargeAs == ""  
					&& _WorkorderItemLoanChargeAs == "" 
					&& _MiscExpenseChargeAs == "" 
					&& _TransactionClass == ""
					&& _QBInvoiceTemplate == ""
					)
					return true;
				return false;
			}
		}
		/// <summary>
		/// Serializes every field as a child element of QBIOptions. The setter reads them back by
		/// fixed XPath, so element names here and in the setter must stay in step.
		/// </summary>
		public string XMLData
		{
			get
			{
				StringBuilder sb = new StringBuilder();
				// The writer targets a StringWriter over the builder, so the text lands in memory.
				// Because StringWriter reports UTF-16, the XML declaration names utf-16.
				XmlTextWriter xmlText = new XmlTextWriter(new StringWriter(sb));
				xmlText.Formatting = Formatting.Indented;
				// The true argument adds standalone="yes" to the declaration.
				xmlText.WriteStartDocument(true);
				xmlText.WriteStartElement("QBIOptions");

				// XmlConvert gives culture-independent text: Guids in the standard hyphenated
				// form, booleans as "true" or "false".
				xmlText.WriteElementString("PreWOStatus",XmlConvert.ToString(_PreWOStatus));
				xmlText.WriteElementString("PostWOStatus",XmlConvert.ToString(_PostWOStatus));
				xmlText.WriteElementString("OutsideServiceChargeAs",_OutsideServiceChargeAs);
				xmlText.WriteElementString("WorkorderItemLoanChargeAs",_WorkorderItemLoanChargeAs);
				xmlText.WriteElementString("MiscExpenseChargeAs",_MiscExpenseChargeAs);
				xmlText.WriteElementString("QBInvoiceTemplate",_QBInvoiceTemplate);
				xmlText.WriteElementString("SetMemoField",XmlConvert.ToString(_SetMemoField));
				xmlText.WriteElementString("TransactionClass",_TransactionClass);
				xmlText.WriteElementString("ToBePrinted",XmlConvert.ToString(_ToBePrinted));
				xmlText.WriteElementString("ToBeEmailed",XmlConvert.ToString(_ToBeEmailed));
				xmlText.WriteElementString("InvoiceHeaderTemplate",_InvoiceHeaderTemplate);
				xmlText.WriteElementString("InvoiceFooterTemplate",_InvoiceFooterTemplate);
				xmlText.WriteElementString("InvoiceUnitTemplate",_InvoiceUnitTemplate);
				xmlText.WriteElementString("InvoiceServiceTemplate",_InvoiceServiceTemplate);
				xmlText.WriteElementString("InvoiceTravelTemplate",_InvoiceTravelTemplate);
				xmlText.WriteElementString("InvoiceOutsideServiceTemplate",_InvoiceOutsideServiceTemplate);
				xmlText.WriteElementString("InvoiceMiscExpenseTemplate",_InvoiceMiscExpenseTemplate);
				xmlText.WriteElementString("InvoiceLoanItemTemplate",_InvoiceLoanItemTemplate);
				xmlText.WriteElementString("AutoClose",XmlConvert.ToString(_AutoClose));
				xmlText.WriteElementString("QBInventoryIncomeAccountReference", _QBInventoryIncomeAccountReference);
				xmlText.WriteElementString("QBInventoryCOGSAccountRef", _QBInventoryCOGSAccountRef);
                xmlText.WriteElementString("QBInventoryAssetAccountRef", _QBInventoryAssetAccountRef);
                xmlText.WriteElementString("QBServiceIncomeAccountRef", _QBServiceIncomeAccountRef);
                xmlText.WriteElementString("TermsDefault", _TermsDefault);
                xmlText.WriteElementString("CustomerTaxCodeDefault", _CustomerTaxCodeDefault);
                xmlText.WriteElementString("ImportItemTaxable", XmlConvert.ToString(_ImportItemTaxable));
                xmlText.WriteEndElement();
				xmlText.WriteEndDocument();
				// Flush and Close must run before reading the builder, or buffered output could be
				// missing from the returned string.
				xmlText.Flush();
				xmlText.Close();
				return sb.ToString();
			}
			set	
			{
                // Parses the incoming string in full before touching any field. A malformed
                // document therefore throws before any setting changes.
                XmlDocument xmlIn = new XmlDocument();
				try
				{
					xmlIn.LoadXml( value);
				}
				catch(Exception ex)
				{
					// Any load failure surfaces as an ApplicationException whose message carries
					// the parser's message.
					throw(new ApplicationException("Invalid data stream/XML load error: " + ex.Message,ex.InnerException));
				}

				// These required elements are read without a presence check. If one is missing,
				// SelectSingleNode returns null and the InnerText access throws a
				// NullReferenceException, leaving earlier fields already overwritten. A
				// PreWOStatus text that is not a valid Guid makes ToGuid throw a FormatException
				// at the same point.
				_PreWOStatus = XmlConvert.ToGuid(xmlIn.SelectSingleNode("/QBIOptions/PreWOStatus").InnerText);
				_PostWOStatus = XmlConvert.ToGuid(xmlIn.SelectSingleNode("/QBIOptions/PostWOStatus").InnerText);
				_OutsideServiceChargeAs = xmlIn.SelectSingleNode("/QBIOptions/OutsideServiceChargeAs").InnerText;
				_WorkorderItemLoanChargeAs = xmlIn.SelectSingleNode("/QBIOptions/WorkorderItemLoanChargeAs").InnerText;
				_MiscExpenseChargeAs = xmlIn.SelectSingleNode("/QBIOptions/MiscExpenseChargeAs").InnerText;
				_QBInvoiceTemplate = xmlIn.SelectSingleNode("/QBIOptions/QBInvoiceTemplate").InnerText;
				// XmlConvert.ToBoolean accepts "true", "false", "1" and "0" and throws on anything
				// else.
				_SetMemoField = XmlConvert.ToBoolean(xmlIn.SelectSingleNode("/QBIOptions/SetMemoField").InnerText);
				_TransactionClass = xmlIn.SelectSingleNode("/QBIOptions/TransactionClass").InnerText;
				_ToBePrinted = XmlConvert.ToBoolean(xmlIn.SelectSingleNode("/QBIOptions/ToBePrinted").InnerText);
				// ToBeEmailed is optional. When the element is absent, the field keeps its current
				// value, which is true on a fresh instance.
				if(xmlIn.SelectSingleNode("/QBIOptions/ToBeEmailed") != null)
					_ToBeEmailed = XmlConvert.ToBoolean(xmlIn.SelectSingleNode("/QBIOptions/ToBeEmailed").InnerText);
				_InvoiceHeaderTemplate = xmlIn.SelectSingleNode("/QBIOptions/InvoiceHeaderTemplate").InnerText;
				_InvoiceFooterTemplate = xmlIn.SelectSingleNode("/QBIOptions/InvoiceFooterTemplate").InnerText;
				_InvoiceUnitTemplate = xmlIn.SelectSingleNode("/QBIOptions/InvoiceUnitTemplate").InnerText;
				_InvoiceServiceTemplate = xmlIn.SelectSingleNode("/QBIOptions/InvoiceServiceTemplate").InnerText;
				_InvoiceTravelTemplate = xmlIn.SelectSingleNode("/QBIOptions/InvoiceTravelTemplate").InnerText;
				_InvoiceOutsideServiceTemplate = xmlIn.SelectSingleNode("/QBIOptions/InvoiceOutsideServiceTemplate").InnerText;
				_InvoiceMiscExpenseTemplate = xmlIn.SelectSingleNode("/QBIOptions/InvoiceMiscExpenseTemplate").InnerText;
				_InvoiceLoanItemTemplate = xmlIn.SelectSingleNode("/QBIOptions/InvoiceLoanItemTemplate").InnerText;
				_AutoClose = XmlConvert.ToBoolean( xmlIn.SelectSingleNode("/QBIOptions/AutoClose").InnerText);
                // ImportItemTaxable and CustomerTaxCodeDefault are optional as well. A document
                // without them leaves the constructor defaults or earlier values in place.
                if (xmlIn.SelectSingleNode("/QBIOptions/ImportItemTaxable") != null)
                    _ImportItemTaxable = XmlConvert.ToBoolean(xmlIn.SelectSingleNode("/QBIOptions/ImportItemTaxable").InnerText);
                if(xmlIn.SelectSingleNode("/QBIOptions/CustomerTaxCodeDefault") != null)
                    _CustomerTaxCodeDefault = xmlIn.SelectSingleNode("/QBIOptions/CustomerTaxCodeDefault").InnerText;
				// Only QBInventoryIncomeAccountReference decides whether the four account
				// references are read. If it is present, the other three are then required and a
				// missing one throws. If it is absent, all four keep their current values.
				if (xmlIn.SelectSingleNode("/QBIOptions/QBInventoryIncomeAccountReference") != null)
				{
					_QBInventoryIncomeAccountReference = xmlIn.SelectSingleNode("/QBIOptions/QBInventoryIncomeAccountReference").InnerText;
					_QBInventoryCOGSAccountRef = xmlIn.SelectSingleNode("/QBIOptions/QBInventoryCOGSAccountRef").InnerText;
					_QBInventoryAssetAccountRef = xmlIn.SelectSingleNode("/QBIOptions/QBInventoryAssetAccountRef").InnerText;
                    _QBServiceIncomeAccountRef = xmlIn.SelectSingleNode("/QBIOptions/QBServiceIncomeAccountRef").InnerText;
                }
                // TermsDefault is optional. It is overwritten only when its element exists,
                // including with an empty string.
                if (xmlIn.SelectSingleNode("/QBIOptions/TermsDefault") != null)
                {
                    _TermsDefault = xmlIn.SelectSingleNode("/QBIOptions/TermsDefault").InnerText;
                }


            }
		}
		#endregion
		/// <summary>
		/// Casts the argument to QBIData, a different class from this one, so any other type throws
		/// InvalidCastException before a field changes. It copies the statuses, charge-as names,
		/// invoice template, memo, class, print flag and the eight text templates. ToBeEmailed,
		/// ImportItemTaxable, the account references, TermsDefault and CustomerTaxCodeDefault keep
		/// their current values. IsDirty is not set.
		/// </summary>
		internal void Copy(object from)
		{
			QBIData incoming = (QBIData)from;

			_InvoiceFooterTemplate = incoming.InvoiceFooterTemplate;

			_PreWOStatus = incoming.PreWOStatus;
			_PostWOStatus = incoming.PostWOStatus;
			_OutsideServiceChargeAs = incoming.OutsideServiceChargeAs;
			_WorkorderItemLoanChargeAs = incoming.WorkorderItemLoanChargeAs;
			_MiscExpenseChargeAs = incoming.MiscExpenseChargeAs;
			_QBInvoiceTemplate = incoming.QBInvoiceTemplate;
			_SetMemoField = incoming.SetMemoField;
			_TransactionClass = incoming.TransactionClass;
			_ToBePrinted = incoming.ToBePrinted;
			_InvoiceHeaderTemplate = incoming.InvoiceHeaderTemplate;
			_InvoiceFooterTemplate = incoming.InvoiceFooterTemplate;
			_InvoiceUnitTemplate = incoming.InvoiceUnitTemplate;
			_InvoiceServiceTemplate = incoming.InvoiceServiceTemplate;
			_InvoiceTravelTemplate = incoming.InvoiceTravelTemplate;
			_InvoiceOutsideServiceTemplate = incoming.InvoiceOutsideServiceTemplate;
			_InvoiceMiscExpenseTemplate = incoming.InvoiceMiscExpenseTemplate;
			_InvoiceLoanItemTemplate = incoming.InvoiceLoanItemTemplate;
			// AutoClose is forced to true whatever the source object holds, rather than copied.
			_AutoClose = true;
		}

	}
}
