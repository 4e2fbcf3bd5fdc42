/*
 * Holds integration settings as a serializable set of properties. Each setter sets the shared
 * IsDirty flag only when the stored value actually changes. Strings default to empty, Guids to
 * Guid.Empty, and SetMemoField and ToBePrinted to true. The read-only checks at the end compare
 * backing fields with those defaults to report what has been configured.
 */
using System;

namespace GarroNex.PlugIn.QBOI
{
    [Serializable]
    public class QBIData
    {
        /// <summary>
        /// Set by any setter that changes a value. Nothing in this class clears it, so it stays
        /// true until code outside the class resets it.
        /// </summary>
        public bool IsDirty;

        #region Construction
        public QBIData() { }
        #endregion Construction


        private Guid _PreWOStatus = Guid.Empty;
        public Guid PreWOStatus
        {
            get { return _PreWOStatus; }
            // Assigning the current value leaves IsDirty untouched. For example, setting
            // PreWOStatus to Guid.Empty on a new object does not mark it dirty, but any other Guid
            // does.
            set
            {
                if (_PreWOStatus != value)
                {
                    _PreWOStatus = value;
                    IsDirty = true;
                }
            }
        }

        private Guid _PostWOStatus = Guid.Empty;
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


        /// <summary>
        /// String setters compare by value, not by reference. Assigning null differs from the ""
        /// default, so it marks the object dirty, and the checks below count it as set.
        /// </summary>
        private string _OutsideServiceChargeAs = "";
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


        private string _MiscExpenseChargeAs = "";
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


        private string _WorkorderItemLoanChargeAs = "";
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

        private string _QBInvoiceTemplate = "";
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
        /// The default is true, so assigning true on a fresh object changes nothing, while
        /// assigning false sets IsDirty.
        /// </summary>
        private bool _SetMemoField = true;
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

        private string _TransactionClass = "";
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

        /// <summary>
        /// Like SetMemoField, this defaults to true and is not looked at by NothingSet or the
        /// template checks.
        /// </summary>
        private bool _ToBePrinted = true;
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

        private string _InvoiceHeaderTemplate = "";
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

        private string _InvoiceFooterTemplate = "";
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

        private string _InvoiceUnitTemplate = "";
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

        private string _InvoiceServiceTemplate = "";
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

        private string _InvoiceTravelTemplate = "";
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

        private string _InvoiceOutsideServiceTemplate = "";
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

        private string _InvoiceMiscExpenseTemplate = "";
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

        private string _InvoiceLoanItemTemplate = "";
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
        /// True for any value other than "", including null.
        /// </summary>
        public bool HasInvoiceHeaderTemplate { get { return _InvoiceHeaderTemplate != ""; } }

        /// <summary>
        /// Covers the footer and the six per-line templates but not the header or
        /// QBInvoiceTemplate. For example, with only InvoiceUnitTemplate set this returns true, and
        /// with only InvoiceHeaderTemplate set it returns false.
        /// </summary>
        public bool HasAnyInvoiceFooterTemplateFields
        {
            get
            {
                if (_InvoiceTravelTemplate != "" || _InvoiceUnitTemplate != "" || _InvoiceServiceTemplate != ""
                    || _InvoiceOutsideServiceTemplate != "" || _InvoiceMiscExpenseTemplate != ""
                    || _InvoiceLoanItemTemplate != "" || _InvoiceFooterTemplate != "")
                    return true;
                else
                    return false;
            }
        }

        /// <summary>
        /// Checks seven fields: the three charge-as strings, both work order statuses,
        /// TransactionClass and QBInvoiceTemplate. The invoice templates and both bools are
        /// ignored. So an object with only InvoiceFooterTemplate set, or with ToBePrinted false,
        /// still reports NothingSet as true.
        /// </summary>
        public bool NothingSet
        {
            get
            {
                if (_OutsideServiceChargeAs != ""
                    || _MiscExpenseChargeAs != ""
                    || _WorkorderItemLoanChargeAs != ""
                    || _PreWOStatus != Guid.Empty
                    || _PostWOStatus != Guid.Empty
                    || _TransactionClass != ""
                    || _QBInvoiceTemplate != ""
                )
                    return false;
                else
                    return true;
            }
        }








    }
}
