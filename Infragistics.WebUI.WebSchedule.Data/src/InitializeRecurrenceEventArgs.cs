namespace Infragistics.WebUI.Data
{
	using System;
	using System.Collections;

	/// <summary>
	/// Provides data for initializing a Recurrence object.
	/// </summary>
	public class InitializeRecurrenceEventArgs : EventArgs
	{
		// local variables
		private Infragistics.WebUI.WebSchedule.Recurrence newRecurrence;
		private IList ownerCollection;
		internal InitializeRecurrenceEventArgs(Infragistics.WebUI.WebSchedule.Recurrence recurrence, IList ownerCollection)
		{
			newRecurrence = recurrence;
			this.ownerCollection = ownerCollection;
		}

		/// <summary>
		/// Gets the Recurrence object which will new pattern will be assigned
		/// </summary>
		/// <value>A <see cref="Infragistics.WebUI.WebSchedule.Recurrence"/> object.</value>
		public Infragistics.WebUI.WebSchedule.Recurrence Recurrence
		{
			get{ return newRecurrence; }
		}
	
		internal System.Collections.ICollection Collection
		{
			get{ return ownerCollection;}
		}
	}
}
