/*
 * Holds a set of plug-in settings: two work order status ids, three charge-as names, an invoice
 * template name, eight template strings, three flags, four account references and default terms.
 * Each property setter writes its backing field only when the new value differs, then raises the
 * shared IsDirty flag so callers can tell whether anything needs saving. XMLData turns the whole
 * set into one indented XML string and parses such a string back. Parsing writes the backing
 * fields directly, so loading leaves IsDirty unchanged. CopyFrom pulls most of the values from a
 * QBIData instance in the same way.
 */
using System;
using System.Xml;
using Resources;

namespace GarroNex.PlugIn.QBI
{
    /// <summary>
    /// Binary serialization of this type captures every field, including IsDirty, so a deserialized
    /// copy keeps whatever dirty state it had when it was saved.
    /// </summary>
    [Serializable]
    public class QBIDataEx
    {

        /// <summary>
        /// Set to true by any property setter that changes a value. Nothing here resets it, and
        /// neither the XMLData setter nor CopyFrom sets it, so the caller that saves the data owns
        /// clearing it.
        /// </summary>
        public bool IsDirty;

        //***********************
        // Propertys
        //***********************

        private Guid _PreWOStatus = Guid.Empty;
        /// <summary>
        /// Guid.Empty marks an unset status, and NothingSet tests the status fields against it.
        /// </summary>
        private Guid _PostWOStatus = Guid.Empty;

        /// <summary>
        /// String fields start as empty strings rather than null. Empty is the "not set" value that
        /// NothingSet and the Has... properties compare against.
        /// </summary>
        private string _OutsideServiceChargeAs = "";
        private string _WorkorderItemLoanChargeAs = "";
        private string _MiscExpenseChargeAs = "";
        private string _QBInvoiceTemplate = "";
        /// <summary>
        /// These flags default to true, so a fresh instance is not all-false. NothingSet ignores
        /// them.
        /// </summary>
        private bool _SetMemoField = true;

        private string _TransactionClass = "";
        private bool _ToBePrinted = true;





        /// <summary>
        /// Template strings. HasInvoiceHeaderTemplate checks only the header, and
        /// HasAnyInvoiceFooterTemplateFields checks the other seven.
        /// </summary>
        private string _InvoiceHeaderTemplate = "";
        private string _InvoiceFooterTemplate = "";
        private string _InvoiceUnitTemplate = "";
        private string _InvoiceServiceTemplate = "";
        private string _InvoiceTravelTemplate = "";
        private string _InvoiceOutsideServiceTemplate = "";
        private string _InvoiceMiscExpenseTemplate = "";
        private string _InvoiceLoanItemTemplate = "";
        /// <summary>
        /// Defaults to true, and CopyFrom forces it back to true whatever the source holds.
        /// </summary>
        private bool _AutoClose = true;

        /// <summary>
        /// The four account references and the default terms are optional when XML is loaded. If
        /// their elements are absent, these fields keep their current values.
        /// </summary>
        private string _QBInventoryIncomeAccountReference = "";
        private string _QBInventoryCOGSAccountRef = "";
        private string _QBInventoryAssetAccountRef = "";
        private string _QBServiceIncomeAccountRef = "";
        private string _TermsDefault = "";

        //Constructor
        public QBIDataEx()
        {

        }

        /// <summary>
        /// Every settable property below follows the same pattern: compare, assign, mark dirty.
        /// Assigning a value equal to the current one, for example "A" to a field already holding
        /// "A", leaves IsDirty untouched.
        /// </summary>
        public string QBInventoryIncomeAccountReference
        {
            get { return _QBInventoryIncomeAccountReference; }
            set
            {
                // String inequality here compares content, not references, so an equal string from
                // another source does not count as a change.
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



        /// <summary>
        /// Guid inequality compares the full value, so only a different id marks the object dirty.
        /// </summary>
        public Guid PreWOStatus
        {
            get { return _PreWOStatus; }
            set
            {
                if (_PreWOStatus != value)
                {
                    _PreWOStatus = value;
                    IsDirty = true;
                }

            }
        }

        public Guid PostWOStatus
        {
            get { return _PostWOStatus; }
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
            get { return _MiscExpenseChargeAs; }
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
            get { return _QBInvoiceTemplate; }
            set
            {
                if (_QBInvoiceTemplate != value)
                {
                    _QBInvoiceTemplate = value;
                    IsDirty = true;
                }

            }
        }

        /// <summary>
        /// Booleans follow the same rule: setting true when the field is already true has no effect
        /// on IsDirty.
        /// </summary>
        public bool SetMemoField
        {
            get { return _SetMemoField; }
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
            get { return _TransactionClass; }
            set
            {
                if (_TransactionClass != value)
                {
                    _TransactionClass = value;
                    IsDirty = true;
                }

            }
        }

        public bool ToBePrinted
        {
            get { return _ToBePrinted; }
            set
            {
                if (_ToBePrinted != value)
                {
                    _ToBePrinted = value;
                    IsDirty = true;
                }

            }
        }



        public string InvoiceHeaderTemplate
        {
            get { return _InvoiceHeaderTemplate; }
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
            get { return _InvoiceFooterTemplate; }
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
            get { return _InvoiceServiceTemplate; }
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
            get { return _InvoiceTravelTemplate; }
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
            get { return _InvoiceMiscExpenseTemplate; }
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


        //************************
        // Convenience
        //************************

        public bool HasInvoiceHeaderTemplate { get { return _InvoiceHeaderTemplate != ""; } }

        /// <summary>
        /// True when the footer template or any of the six per-line templates is non-empty. The
        /// header template does not count, so an object with only a header set returns false.
        /// </summary>
        public bool HasAnyInvoiceFooterTemplateFields
        {
            get
            {
                // Each comparison is against "", so a null assigned through a setter counts as
                // set.
                if (_InvoiceFooterTemplate != "" || _InvoiceUnitTemplate != ""
                || _InvoiceServiceTemplate != "" || _InvoiceTravelTemplate != ""
                || _InvoiceLoanItemTemplate != "" || _InvoiceMiscExpenseTemplate != ""
                || _InvoiceOutsideServiceTemplate != "") return true;
                return false;
            }
        }




        /// <summary>
        /// Not read by NothingSet or the Has... properties. It is written to and read from XML as a
        /// boolean.
        /// </summary>
        public bool AutoClose
        {
            get { return _AutoClose; }
            set
            {
                if (_AutoClose != value)
                {
                    _AutoClose = value;
                    IsDirty = true;
                }

            }
        }





        //Say whether nothing has been set
        public bool NothingSet
        {
            get
            {
                // Only these seven fields decide the result. Template strings, flags, account
                // references and terms are ignored. For example, an object whose only non-default
                // value is InvoiceHeaderTemplate still reports true.
                if (_PreWOStatus == Guid.Empty && _PostWOStatus == Guid.Empty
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


        //******************************
        // Serialization
        //******************************

        public string XMLData
        {
            // Builds the XML in memory: the writer wraps a StringWriter over a StringBuilder, and
            // the builder's text is returned at the end.
            get
            {
                System.Text.StringBuilder s = new System.Text.StringBuilder();
                System.Xml.XmlTextWriter o = new System.Xml.XmlTextWriter(new System.IO.StringWriter(s));
                o.Formatting = Formatting.Indented;
                // Writes the XML declaration with standalone set to yes before the root element.
                o.WriteStartDocument(true);
                // Element names come from StringTable lookups. The setter finds nodes with a
                // separate set of looked-up strings, so both sets must stay in agreement for a
                // written string to load back.
                o.WriteStartElement(StringTable.GetString(20534));


                // Guids and booleans go through XmlConvert so the setter can read them back with
                // XmlConvert.ToGuid and ToBoolean. Booleans are written as "true" or "false".
                o.WriteElementString(StringTable.GetString(20557), XmlConvert.ToString(_PreWOStatus));
                o.WriteElementString(StringTable.GetString(20580), XmlConvert.ToString(_PostWOStatus));

                o.WriteElementString(StringTable.GetString(20605), _OutsideServiceChargeAs);
                o.WriteElementString(StringTable.GetString(20650), _WorkorderItemLoanChargeAs);
                o.WriteElementString(StringTable.GetString(20701), _MiscExpenseChargeAs);
                o.WriteElementString(StringTable.GetString(20740), _QBInvoiceTemplate);
                o.WriteElementString(StringTable.GetString(20775), XmlConvert.ToString(_SetMemoField));

                o.WriteElementString(StringTable.GetString(20800), _TransactionClass);
                o.WriteElementString(StringTable.GetString(20833), XmlConvert.ToString(_ToBePrinted));

                o.WriteElementString(StringTable.GetString(20856), _InvoiceHeaderTemplate);
                o.WriteElementString(StringTable.GetString(20899), _InvoiceFooterTemplate);
                o.WriteElementString(StringTable.GetString(20942), _InvoiceUnitTemplate);
                o.WriteElementString(StringTable.GetString(20981), _InvoiceServiceTemplate);
                o.WriteElementString(StringTable.GetString(21026), _InvoiceTravelTemplate);
                o.WriteElementString(StringTable.GetString(21069), _InvoiceOutsideServiceTemplate);
                o.WriteElementString(StringTable.GetString(21128), _InvoiceMiscExpenseTemplate);
                o.WriteElementString(StringTable.GetString(21181), _InvoiceLoanItemTemplate);

                o.WriteElementString(StringTable.GetString(21228), XmlConvert.ToString(_AutoClose));

                o.WriteElementString(StringTable.GetString(21247), _QBInventoryIncomeAccountReference);
                o.WriteElementString(StringTable.GetString(21314), _QBInventoryCOGSAccountRef);
                o.WriteElementString(StringTable.GetString(21365), _QBInventoryAssetAccountRef);
                o.WriteElementString(StringTable.GetString(21418), _QBServiceIncomeAccountRef);
                o.WriteElementString(StringTable.GetString(21469), _TermsDefault);
                // Closes the root element. Every element is written on each call, even when its
                // value is empty.
                o.WriteEndElement();
                o.WriteEndDocument();
                // Flush and Close must run before reading the builder, or buffered output would be
                // missing from the returned string.
                o.Flush();
                o.Close();


                return s.ToString();

            }
            // Replaces the current values with those parsed from the string. Writing the backing
            // fields rather than the properties keeps IsDirty unchanged.
            set
            {

                //parse the xml data directly into the Propertys
                System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
                // With no resolver, the document does not fetch external resources referenced by
                // the XML while it loads.
                doc.XmlResolver = null;
                try
                {
                    // Any load failure is caught here before any field is changed, so a malformed
                    // string leaves the object as it was.
                    doc.LoadXml(value);
                }
                catch (System.Exception ex)
                {
                    // The new exception's message is a looked-up prefix followed by the parser's
                    // message.
                    throw new ApplicationException(StringTable.GetString(21494) + ex.Message, ex.InnerException);
                }

                // From here on, every required node must exist. SelectSingleNode returns null for
                // a missing node, and reading InnerText then throws. Fields assigned before the
                // failure stay overwritten, leaving a partly updated object.
                _PreWOStatus = XmlConvert.ToGuid(doc.SelectSingleNode(StringTable.GetString(21609)).InnerText);
                _PostWOStatus = XmlConvert.ToGuid(doc.SelectSingleNode(StringTable.GetString(21658)).InnerText);

                _OutsideServiceChargeAs = doc.SelectSingleNode(StringTable.GetString(21709)).InnerText;
                _WorkorderItemLoanChargeAs = doc.SelectSingleNode(StringTable.GetString(21780)).InnerText;
                _MiscExpenseChargeAs = doc.SelectSingleNode(StringTable.GetString(21857)).InnerText;
                _QBInvoiceTemplate = doc.SelectSingleNode(StringTable.GetString(21922)).InnerText;
                // XmlConvert.ToBoolean accepts "true", "false", "1" and "0" and throws
                // FormatException for other text. ToGuid throws the same way for text that is not
                // a Guid.
                _SetMemoField = XmlConvert.ToBoolean(doc.SelectSingleNode(StringTable.GetString(21983)).InnerText);

                _TransactionClass = doc.SelectSingleNode(StringTable.GetString(22034)).InnerText;
                _ToBePrinted = XmlConvert.ToBoolean(doc.SelectSingleNode(StringTable.GetString(22093)).InnerText);

                _InvoiceHeaderTemplate = doc.SelectSingleNode(StringTable.GetString(22142)).InnerText;
                _InvoiceFooterTemplate = doc.SelectSingleNode(StringTable.GetString(22211)).InnerText;
                _InvoiceUnitTemplate = doc.SelectSingleNode(StringTable.GetString(22280)).InnerText;
                _InvoiceServiceTemplate = doc.SelectSingleNode(StringTable.GetString(22345)).InnerText;
                _InvoiceTravelTemplate = doc.SelectSingleNode(StringTable.GetString(22416)).InnerText;
                _InvoiceOutsideServiceTemplate = doc.SelectSingleNode(StringTable.GetString(22485)).InnerText;
                _InvoiceMiscExpenseTemplate = doc.SelectSingleNode(StringTable.GetString(22570)).InnerText;
                _InvoiceLoanItemTemplate = doc.SelectSingleNode(StringTable.GetString(22649)).InnerText;

                // AutoClose is the last required value. Everything after this point is optional.
                _AutoClose = XmlConvert.ToBoolean(doc.SelectSingleNode(StringTable.GetString(22722)).InnerText);

                // Only the first node of the account reference group is tested. If it is present,
                // the next three are read without checks and must exist too. If it is absent, all
                // four fields keep their current values.
                if (doc.SelectSingleNode(StringTable.GetString(22767)) != null)
                {
                    _QBInventoryIncomeAccountReference = doc.SelectSingleNode(StringTable.GetString(22767)).InnerText;

                    _QBInventoryCOGSAccountRef = doc.SelectSingleNode(StringTable.GetString(22860)).InnerText;
                    _QBInventoryAssetAccountRef = doc.SelectSingleNode(StringTable.GetString(22937)).InnerText;
                    _QBServiceIncomeAccountRef = doc.SelectSingleNode(StringTable.GetString(23016)).InnerText;
                }

                // Default terms are read only when the node exists. Otherwise the current value is
                // kept.
                if (doc.SelectSingleNode(StringTable.GetString(23093)) != null)
                    _TermsDefault = doc.SelectSingleNode(StringTable.GetString(23093)).InnerText;

            }
        }



        /// <summary>
        /// Update object from another object
        /// </summary>
        internal void CopyFrom(object o_)
        {
            // The argument must be a QBIData. Any other type throws InvalidCastException before
            // anything is copied.
            QBIData o = (QBIData)o_;

            _InvoiceFooterTemplate = o.InvoiceFooterTemplate;


            // Values are copied into backing fields through the source's properties, bypassing
            // this object's setters, so IsDirty does not change. The four account references and
            // TermsDefault are not copied.
            _PreWOStatus = o.PreWOStatus;
            _PostWOStatus = o.PostWOStatus;
            _OutsideServiceChargeAs = o.OutsideServiceChargeAs;
            _WorkorderItemLoanChargeAs = o.WorkorderItemLoanChargeAs;
            _MiscExpenseChargeAs = o.MiscExpenseChargeAs;
            _QBInvoiceTemplate = o.QBInvoiceTemplate;
            _SetMemoField = o.SetMemoField;

            _TransactionClass = o.TransactionClass;
            _ToBePrinted = o.ToBePrinted;


            _InvoiceHeaderTemplate = o.InvoiceHeaderTemplate;
            _InvoiceFooterTemplate = o.InvoiceFooterTemplate;
            _InvoiceUnitTemplate = o.InvoiceUnitTemplate;
            _InvoiceServiceTemplate = o.InvoiceServiceTemplate;
            _InvoiceTravelTemplate = o.InvoiceTravelTemplate;
            _InvoiceOutsideServiceTemplate = o.InvoiceOutsideServiceTemplate;
            _InvoiceMiscExpenseTemplate = o.InvoiceMiscExpenseTemplate;
            _InvoiceLoanItemTemplate = o.InvoiceLoanItemTemplate;

            // Set to true regardless of the source object's setting.
            _AutoClose = true;
        }
    }
}
