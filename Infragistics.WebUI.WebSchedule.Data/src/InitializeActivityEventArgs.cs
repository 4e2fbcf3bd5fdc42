/*
 * Event data that pairs an Activity being initialized with the list that owns it. Both are set in
 * the internal constructor and can only be read afterwards.
 */
namespace Infragistics.WebUI.Data
{
	using System;
	using System.Collections;
	using Infragistics.WebUI.WebSchedule;
	
	/// <summary>
	/// Argument for the InitializeActivity event
	/// </summary>
    public class InitializeActivityEventArgs : EventArgs
    {
        private Infragistics.WebUI.WebSchedule.Activity newActivity;
        private System.Collections.IList ownerCollection;

		internal InitializeActivityEventArgs(Infragistics.WebUI.WebSchedule.Activity activity, System.Collections.IList ownerCollection)
        {
            this.newActivity = activity;
            this.ownerCollection = ownerCollection;
        }

        /// <summary>
        /// The Activity being initialized
        /// </summary>
        public Activity Activity
        {
            get
            {
                return this.newActivity;
            }
        }

		/// <summary>
		/// Hands back the same list object the constructor received, typed as ICollection, so
		/// internal code can count or enumerate it.
		/// </summary>
		internal ICollection Collection
        {
            get
            {
                return this.ownerCollection;
            }
        }
    }
}
