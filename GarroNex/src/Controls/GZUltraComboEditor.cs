using System;
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;

namespace GARRATO.WinForm.Controls
{
    /// <summary>Raised when a list control needs its list (re)filled.</summary>
    public delegate void NeedMoreDataHandler();

    /// <summary>Event data of a list control's request for more data.</summary>
    public class NeedMoreDataEventArgs : EventArgs
    {
    }

    /// <summary>
    /// The program's combo editor: a combo editor whose list is filled on demand. The list is
    /// asked for (NeedMoreData) the first time it drops down while empty; AllowEmptySelection
    /// puts an empty entry at the top.
    /// </summary>
    public class GZUltraComboEditor : UltraComboEditor
    {
        private bool _allowEmptySelection = false;
        private ValueListItem _emptyValueListItem = null;

        /// <summary>Asks the owner to fill the list.</summary>
        public event NeedMoreDataHandler NeedMoreData;

        public GZUltraComboEditor()
        {
            this.BeforeDropDown += OnBeforeDropDown;
        }

        private void OnBeforeDropDown(object sender, System.ComponentModel.CancelEventArgs e)
        {
            bool onlyEmpty = Items.Count == 0 || (Items.Count == 1 && _emptyValueListItem != null);
            if (onlyEmpty && NeedMoreData != null)
                NeedMoreData();
        }

        /// <summary>When true the list starts with an empty entry (value Guid.Empty).</summary>
        public bool AllowEmptySelection
        {
            get { return _allowEmptySelection; }
            set
            {
                _allowEmptySelection = value;
                if (value && !Items.Contains(EmptyValueListItem))
                    Items.Add(EmptyValueListItem);
            }
        }

        /// <summary>The empty entry (value Guid.Empty) that AllowEmptySelection adds or a caller puts in the list.</summary>
        public ValueListItem EmptyValueListItem
        {
            get
            {
                if (_emptyValueListItem == null)
                    _emptyValueListItem = new ValueListItem(Guid.Empty, "");
                return _emptyValueListItem;
            }
        }

        /// <summary>Empties the list, keeping the empty entry when AllowEmptySelection is on.</summary>
        public void ClearList()
        {
            Items.Clear();
            _emptyValueListItem = null;
            if (_allowEmptySelection)
                Items.Add(EmptyValueListItem);
        }
    }
}
