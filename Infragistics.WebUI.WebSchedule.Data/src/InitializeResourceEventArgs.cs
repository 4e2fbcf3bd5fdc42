/*
 * Event data that pairs a Resource being initialized with the list that owns it. Only the Resource
 * is public, and neither value can be replaced after construction.
 */
namespace Infragistics.WebUI.Data
{
	using System;
	using System.Collections;
	using Infragistics.WebUI.WebSchedule;

	/// <summary>
	/// Argument for the InitializeResource event
	/// </summary>
	public class InitializeResourceEventArgs : EventArgs
    {
        private Infragistics.WebUI.WebSchedule.Resource newResource;
        private IList ownerCollection;

        internal InitializeResourceEventArgs(Infragistics.WebUI.WebSchedule.Resource resource, IList ownerCollection)
        {
            this.newResource = resource;
            this.ownerCollection = ownerCollection;
        }

        /// <summary>
        /// The Resource being initialized
        /// </summary>
        public Infragistics.WebUI.WebSchedule.Resource Resource
        {
            get
            {
                return this.newResource;
            }
        }

		/// <summary>
		/// Hands back the list the constructor received, typed as ICollection; it is null if null
		/// was passed in.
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
