using System;
using System.Xml;
using System.Xml.Serialization;
using System.Text;
using System.IO;
namespace GarroNex.PlugIn.PTI
	{
	/// <summary>
	/// Settings bag for the integration, round-tripped as XML through XMLData. IsDirty is set only
	/// by property setters that change a value; assigning XMLData or writing the fields directly
	/// leaves it untouched, so callers must reset it themselves after a save or load.
	/// </summary>
	[Serializable()]
	public class PTIDataEx
		{
		//Within this class use the _variablename not the property name
		//if you need to signal a change make it a property and dirty it if it's changed

		public bool IsDirty = false;

		/// <summary>
		/// Status to apply to WO before posting
		/// </summary>
		private Guid _PreWOStatus = Guid.Empty;
		/// <summary>
		/// Status to apply to WO after posting
		/// </summary>
		private Guid _PostWOStatus = Guid.Empty;

		/// <summary>
		/// ObjectPartExtendedType to apply that represents charging for outside service costs
		/// </summary>
		private string _OutsideServiceChargeAs = "";

		/// <summary>
		/// ObjectPartExtendedType to apply that represents charging for item loan costs
		/// </summary>
		private string _WorkorderItemLoanChargeAs = "";

		/// <summary>
		/// ObjectPartExtendedType to apply that resmebles misess with a single quantity of 1
		/// </summary>
		private string _MiscExpenseChargeAs = "";


		/// <summary>
		/// Set the memo line field of print details in PT
		/// </summary>
		private bool _SetMemoField = true;

		/// <summary>
		/// Invoice Header population template
		/// </summary>
		private string _InvoiceHeaderTemplate = "";


		/// <summary>
		/// Invoice Footer population template
		/// </summary>
		private string _InvoiceFooterTemplate = "";



		/// <summary>
		/// Unit Service populate template for Invoice Item row
		/// </summary>
		private string _InvoiceUnitTemplate = "";


		/// <summary>
		/// Service Service populate template for Invoice Item row
		/// </summary>
		private string _InvoiceServiceTemplate = "";


		/// <summary>
		/// Travel Service populate template for Invoice Item row
		/// </summary>
		private string _InvoiceTravelTemplate = "";


		/// <summary>
		/// Outside Expense populate template for Invoice Item row
		/// </summary>
		private string _InvoiceOutsideServiceTemplate = "";



		/// <summary>
		/// Misc Expense populate template for Invoice Item row
		/// </summary>
		private string _InvoiceMiscExpenseTemplate = "";



		/// <summary>
		/// Workorder Item (loan) populate template for Invoice Item row
		/// </summary>
		private string _InvoiceLoanItemTemplate = "";


		/// <summary>
		/// Auto close dialogs
		/// </summary>
		private bool _AutoClose = true;


		/// <summary>
		/// Defaults leave both statuses as Guid.Empty and every charge type and template as "", so
		/// NothingSet and both template checks report nothing configured. SetMemoField and
		/// AutoClose start true.
		/// </summary>
		public PTIDataEx()
			{
			}

		#region Properties

		public Guid PreWOStatus
			{
			get
				{
				return _PreWOStatus;
				}
			set
				{
				// Setting the same value again leaves IsDirty alone, so re-binding an unchanged
				// control does not mark the settings as changed. The same pattern holds for every
				// setter below.
				if (_PreWOStatus != value)
					{
					_PreWOStatus = value;
					IsDirty = true;
					}
				}
			}
		public Guid PostWOStatus
			{
			get
				{
				return _PostWOStatus;
				}
			set
				{
				if (_PostWOStatus != value)
					{
					_PostWOStatus = value;
					IsDirty = true;
					}
				}
			}

		public string OutsideServiceChargeAs
			{
			get
				{
				return _OutsideServiceChargeAs;
				}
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
			get
				{
				return _MiscExpenseChargeAs;
				}
			set
				{
				if (_MiscExpenseChargeAs != value)
					{
					_MiscExpenseChargeAs = value;
					IsDirty = true;
					}
				}
			}

		public string WorkorderItemLoanChargeAs
			{
			get
				{
				return _WorkorderItemLoanChargeAs;
				}
			set
				{
				if (_WorkorderItemLoanChargeAs != value)
					{
					_WorkorderItemLoanChargeAs = value;
					IsDirty = true;
					}
				}
			}
		public bool SetMemoField
			{
			get
				{
				return _SetMemoField;
				}
			set
				{
				if (_SetMemoField != value)
					{
					_SetMemoField = value;
					IsDirty = true;
					}
				}
			}
		public string InvoiceHeaderTemplate
			{
			get
				{
				return _InvoiceHeaderTemplate;
				}
			set
				{
				if (_InvoiceHeaderTemplate != value)
					{
					_InvoiceHeaderTemplate = value;
					IsDirty = true;
					}
				}
			}
		public string InvoiceFooterTemplate
			{
			get
				{
				return _InvoiceFooterTemplate;
				}
			set
				{
				if (_InvoiceFooterTemplate != value)
					{
					_InvoiceFooterTemplate = value;
					IsDirty = true;
					}
				}
			}
		public string InvoiceUnitTemplate
			{
			get
				{
				return _InvoiceUnitTemplate;
				}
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
			get
				{
				return _InvoiceServiceTemplate;
				}
			set
				{
				if (_InvoiceServiceTemplate != value)
					{
					_InvoiceServiceTemplate = value;
					IsDirty = true;
					}
				}
			}
		public string InvoiceTravelTemplate
			{
			get
				{
				return _InvoiceTravelTemplate;
				}
			set
				{
				if (_InvoiceTravelTemplate != value)
					{
					_InvoiceTravelTemplate = value;
					IsDirty = true;
					}
				}
			}
		public string InvoiceOutsideServiceTemplate
			{
			get
				{
				return _InvoiceOutsideServiceTemplate;
				}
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
			get
				{
				return _InvoiceMiscExpenseTemplate;
				}
			set
				{
				if (_InvoiceMiscExpenseTemplate != value)
					{
					_InvoiceMiscExpenseTemplate = value;
					IsDirty = true;
					}
				}
			}
		public string InvoiceLoanItemTemplate
			{
			get
				{
				return _InvoiceLoanItemTemplate;
				}
			set
				{
				if (_InvoiceLoanItemTemplate != value)
					{
					_InvoiceLoanItemTemplate = value;
					IsDirty = true;
					}
				}
			}

		//READONLY Properties
		//
		/// <summary>
		/// If there's a template set for Invoice header
		/// </summary>
		public bool HasInvoiceHeaderTemplate
			{
			// Only an exact "" counts as unset. A template of spaces still returns true here.
			get { return _InvoiceHeaderTemplate != ""; }
			}

		/// <summary>
		/// If there's a template set for Invoice footer or item Service Types
		/// </summary>
		public bool HasAnyInvoiceFooterTemplateFields
			{
			get
				{
				// True if any one of the footer or the six item-row templates is non-empty. The
				// header template is not part of this check.
				if (
					_InvoiceFooterTemplate == ""
					&& _InvoiceUnitTemplate == ""
					&& _InvoiceServiceTemplate == ""
					&& _InvoiceTravelTemplate == ""
					&& _InvoiceLoanItemTemplate == ""
					&& _InvoiceMiscExpenseTemplate == ""
					&& _InvoiceOutsideServiceTemplate == ""
					)

					return false;
				return true;
				}
			}

		public bool AutoClose
			{
			get
				{
				return _AutoClose;
				}
			set
				{
				if (_AutoClose != value)
					{
					_AutoClose = value;
					IsDirty = true;
					}
				}
			}

		/// <summary>
		/// Looks only at the two statuses and the three charge types. SetMemoField, AutoClose and
		/// all templates are ignored, so settings with only templates filled in still report true.
		/// </summary>
		public bool NothingSet
			{
			get
				{
				//return true if no status set and no charge types are set
				if (_PreWOStatus != System.Guid.Empty
					|| _PostWOStatus != System.Guid.Empty
					|| _OutsideServiceChargeAs != ""
					|| _WorkorderItemLoanChargeAs != ""
					|| _MiscExpenseChargeAs != ""
					)
					return false;
				return true;
				}
			}



		#endregion



		/// <summary>
		/// The XML packet that contains this cached data instance can be returned
		/// </summary>
		public String XMLData
			{
			get
				{
				System.Text.StringBuilder stringBuilder = new System.Text.StringBuilder();
				// The writer targets stringBuilder, so the XML text only exists once the writer
				// has been flushed and closed. That is why ToString comes last.
				System.Xml.XmlTextWriter xmlWriter = new System.Xml.XmlTextWriter(new System.IO.StringWriter(stringBuilder));
				xmlWriter.Formatting = System.Xml.Formatting.Indented;
				// Writes an XML declaration marked standalone. Because the writer wraps a
				// StringWriter, the declared encoding is UTF-16.
				xmlWriter.WriteStartDocument(true);
				xmlWriter.WriteStartElement("PTIData");

				// XmlConvert formats Guids and bools in a culture-independent way, for example
				// "true" rather than "True". The setter's XmlConvert.ToGuid and ToBoolean calls
				// depend on this.
				xmlWriter.WriteElementString("PreWOStatus", System.Xml.XmlConvert.ToString(_PreWOStatus));
				xmlWriter.WriteElementString("PostWOStatus", System.Xml.XmlConvert.ToString(_PostWOStatus));
				xmlWriter.WriteElementString("OutsideServiceChargeAs", _OutsideServiceChargeAs);
				xmlWriter.WriteElementString("WorkorderItemLoanChargeAs", _WorkorderItemLoanChargeAs);
				xmlWriter.WriteElementString("MiscExpenseChargeAs", _MiscExpenseChargeAs);
				xmlWriter.WriteElementString("SetMemoField", System.Xml.XmlConvert.ToString(_SetMemoField));
				xmlWriter.WriteElementString("InvoiceHeaderTemplate", _InvoiceHeaderTemplate);
				xmlWriter.WriteElementString("InvoiceFooterTemplate", _InvoiceFooterTemplate);
				xmlWriter.WriteElementString("InvoiceUnitTemplate", _InvoiceUnitTemplate);
				xmlWriter.WriteElementString("InvoiceServiceTemplate", _InvoiceServiceTemplate);
				xmlWriter.WriteElementString("InvoiceTravelTemplate", _InvoiceTravelTemplate);
				xmlWriter.WriteElementString("InvoiceOutsideServiceTemplate", _InvoiceOutsideServiceTemplate);
				xmlWriter.WriteElementString("InvoiceMiscExpenseTemplate", _InvoiceMiscExpenseTemplate);
				xmlWriter.WriteElementString("InvoiceLoanItemTemplate", _InvoiceLoanItemTemplate);
				xmlWriter.WriteElementString("AutoClose", System.Xml.XmlConvert.ToString(_AutoClose));


				xmlWriter.WriteEndElement();
				xmlWriter.WriteEndDocument();
				xmlWriter.Flush();
				xmlWriter.Close();
				return stringBuilder.ToString();
				}

			set
				{
				//Populate the info
				System.Xml.XmlDocument doc = new XmlDocument();
				// With no resolver, external entities and DTD references in the stored XML are not
				// fetched during LoadXml.
				doc.XmlResolver = null;
				try
					{
					doc.LoadXml(value);
					}
				catch (Exception exc)
					{
					// Only the parse step is wrapped. This passes exc.InnerException, not exc, as
					// the inner exception, so the parser's own exception object is not kept.
					throw new ApplicationException("PTIStatus xml barfed:" + exc.Message, exc.InnerException);
					}
				// Every element is required. If a node is missing, SelectSingleNode returns null
				// and .InnerText throws NullReferenceException, so a packet lacking any
				// later-added element, such as AutoClose, fails to load. Fields are assigned one
				// by one, so a throw partway leaves earlier fields already replaced.
				_PreWOStatus = System.Xml.XmlConvert.ToGuid(doc.SelectSingleNode("PTIData/PreWOStatus").InnerText);
				_PostWOStatus = System.Xml.XmlConvert.ToGuid(doc.SelectSingleNode("PTIData/PostWOStatus").InnerText);
				_OutsideServiceChargeAs = doc.SelectSingleNode("PTIData/OutsideServiceChargeAs").InnerText;
				_WorkorderItemLoanChargeAs = doc.SelectSingleNode("PTIData/WorkorderItemLoanChargeAs").InnerText;
				_MiscExpenseChargeAs = doc.SelectSingleNode("PTIData/MiscExpenseChargeAs").InnerText;
				_SetMemoField = System.Xml.XmlConvert.ToBoolean(doc.SelectSingleNode("PTIData/SetMemoField").InnerText);
				_InvoiceHeaderTemplate = doc.SelectSingleNode("PTIData/InvoiceHeaderTemplate").InnerText;
				_InvoiceFooterTemplate = doc.SelectSingleNode("PTIData/InvoiceFooterTemplate").InnerText;
				_InvoiceUnitTemplate = doc.SelectSingleNode("PTIData/InvoiceUnitTemplate").InnerText;
				_InvoiceServiceTemplate = doc.SelectSingleNode("PTIData/InvoiceServiceTemplate").InnerText;
				_InvoiceTravelTemplate = doc.SelectSingleNode("PTIData/InvoiceTravelTemplate").InnerText;
				_InvoiceOutsideServiceTemplate = doc.SelectSingleNode("PTIData/InvoiceOutsideServiceTemplate").InnerText;
				_InvoiceMiscExpenseTemplate = doc.SelectSingleNode("PTIData/InvoiceMiscExpenseTemplate").InnerText;
				_InvoiceLoanItemTemplate = doc.SelectSingleNode("PTIData/InvoiceLoanItemTemplate").InnerText;
				_AutoClose = System.Xml.XmlConvert.ToBoolean(doc.SelectSingleNode("PTIData/AutoClose").InnerText);
				}
			}//eof XML Data property
		}

	}
