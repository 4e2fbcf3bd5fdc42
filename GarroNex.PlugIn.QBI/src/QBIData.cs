/*
 * Holds one set of QuickBooks integration settings for the plugin: two work-order status IDs, the
 * charge-as names, an invoice template name, a transaction class, two flags and eight invoice text
 * templates. Every property setter compares the new value with the stored one and sets IsDirty
 * only when they differ, so callers can tell whether anything was actually changed. Three
 * read-only checks report which settings hold a value, treating Guid.Empty and "" as unset. The
 * class is marked Serializable, so its fields, IsDirty included, can be saved and restored
 * together.
 */
using System;

using GARRATO.GarroNex.BLL;

namespace GarroNex.PlugIn.QBI
{
    /// <summary>
    /// Summary description for QBIData.
    /// </summary>
    /// 

    [Serializable]
    public class QBIData
    {
        /// <summary>
        /// Set to true by any setter whose value changes. Nothing in this class ever sets it back
        /// to false, so whoever saves the settings must clear it. A new instance starts false
        /// because field initializers do not go through the setters.
        /// </summary>
        public bool IsDirty = false;
        /// <summary>
        /// Guid.Empty is the "not chosen" value; NothingSet tests the two status fields against it.
        /// </summary>
        private Guid _PreWOStatus = System.Guid.Empty;
        private Guid _PostWOStatus = System.Guid.Empty;
        /// <summary>
        /// "" marks a string setting as unset; HasInvoiceHeaderTemplate,
        /// HasAnyInvoiceFooterTemplateFields and NothingSet all compare against "".
        /// </summary>
        private string _OutsideServiceChargeAs = "";
        private string _WorkorderItemLoanChargeAs = "";
        private string _MiscExpenseChargeAs = "";
        private string _QBInvoiceTemplate = "";
        /// <summary>
        /// Both flags start true, and NothingSet never reads them, so their defaults do not count
        /// as configured settings.
        /// </summary>
        private bool _SetMemoField = true;
        private string _TransactionClass = "";
        private bool _ToBePrinted = true;

        /// <summary>
        /// NothingSet does not check these eight templates; only the two Has... properties below
        /// read them.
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
        /// Leaves every field at its initializer value, so a new instance is all unset and not
        /// dirty.
        /// </summary>
        public QBIData()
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
                // Guid comparison is by value, so assigning the stored status again leaves IsDirty
                // untouched. Example: setting Guid.Empty on a new instance keeps IsDirty false.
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
                // String != compares contents, so assigning an equal string does not mark the
                // object dirty. Assigning null while the field holds "" does count as a change:
                // null is stored and IsDirty becomes true.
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

        public string QBInvoiceTemplate
        {
            get
            {
                return _QBInvoiceTemplate;
            }
            set
            {
                if (_QBInvoiceTemplate != value)
                {
                    _QBInvoiceTemplate = value;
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
                // Same change test as the other setters. Setting true on a new instance, where the
                // default is already true, leaves IsDirty false.
                if (_SetMemoField != value)
                {
                    _SetMemoField = value;
                    IsDirty = true;
                }
            }
        }

        public string TransactionClass
        {
            get
            {
                return _TransactionClass;
            }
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
            get
            {
                return _ToBePrinted;
            }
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
            get
            {
                return _InvoiceHeaderTemplate;
            }
            set
            {
                if (_InvoiceHeaderTemplate != value)
                {
                    // After a change here, HasInvoiceHeaderTemplate reflects the new value
                    // straight away, because it reads the field directly.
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

        public bool HasInvoiceHeaderTemplate
        {
            get
            {
                // Only the exact value "" counts as empty, so null or whitespace returns true.
                if (_InvoiceHeaderTemplate != "")
                    return true;
                else
                    return false;
            }
        }

        public bool HasAnyInvoiceFooterTemplateFields
        {
            get
            {
                // Despite the name, this checks the footer and all six line-item templates, but
                // not the header. It returns on the first non-empty one. Example: if only
                // InvoiceTravelTemplate is "x", the footer, unit and service checks fail and the
                // travel check returns true.
                if (_InvoiceFooterTemplate != "") return true;
                if (_InvoiceUnitTemplate != "") return true;
                if (_InvoiceServiceTemplate != "") return true;
                if (_InvoiceTravelTemplate != "") return true;
                if (_InvoiceLoanItemTemplate != "") return true;
                if (_InvoiceMiscExpenseTemplate != "") return true;
                if (_InvoiceOutsideServiceTemplate != "") return true;
                return false;
            }
        }

        public bool NothingSet
        {
            get
            {
                // Checks seven settings: both statuses, the three charge-as names, the transaction
                // class and the invoice template name. Any non-unset value returns false. Example:
                // an object with only InvoiceHeaderTemplate filled in still reports true.
                if (_PreWOStatus != System.Guid.Empty) return false;
                if (_PostWOStatus != System.Guid.Empty) return false;
                if (_OutsideServiceChargeAs != "") return false;
                if (_WorkorderItemLoanChargeAs != "") return false;
                if (_MiscExpenseChargeAs != "") return false;
                if (_TransactionClass != "") return false;
                if (_QBInvoiceTemplate != "") return false;
                // Reached only when all seven checked settings still hold their initial Guid.Empty
                // or "" values.
                return true;
            }
        }

        #endregion

    }
}
