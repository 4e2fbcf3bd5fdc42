using System;
using System.Drawing.Design;
using System.Security.Permissions;
using WinFormsUI = System.Drawing.Design;


namespace Infragistics.WebUI.WebSchedule
{
	internal class WebScheduleInfoConnectedEventArgs : EventArgs
	{
		private WebScheduleInfo oldScheduleInfo;
		private WebScheduleInfo newScheduleInfo;

		/// <summary>
		/// <see cref="WebScheduleInfoConnectedEventArgs"/> args for <see cref="WebScheduleInfoConnectedEventHandler"/> Delegate.
		/// </summary>
		/// <param name="oldScheduleInfo">The former of the two requesting <see cref="WebScheduleInfo"/> instances</param>
		/// <param name="newScheduleInfo">The latter of the two requesting <see cref="WebScheduleInfo"/> instances</param>
		public WebScheduleInfoConnectedEventArgs( WebScheduleInfo oldScheduleInfo, WebScheduleInfo newScheduleInfo )
		{
			this.oldScheduleInfo = oldScheduleInfo;
			this.newScheduleInfo = newScheduleInfo;
		}

		internal WebScheduleInfo OldScheduleInfo
		{
			get { return oldScheduleInfo; }
		}

		internal WebScheduleInfo NewScheduleInfo
		{
			get { return newScheduleInfo; }
		}
	}
}
