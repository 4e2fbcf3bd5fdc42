using System.Web.UI;

using Infragistics.WebUI.Shared;

namespace Infragistics.WebUI.WebSchedule
{
	/// <summary>
	/// Holds the preferences of a resource, such as its automatic email reminder behavior.
	/// </summary>
	public class ResourcePreference : WebDataObject
	{

        private DefaultableBoolean _emailRemindersEnabled;
		internal WebScheduleInfo _scheduleInfo;

		/// <summary>Constructor for the ResourcePreference class.</summary>
		public ResourcePreference() : this(null)
		{
		}
		/// <summary>Constructor for the ResourcePreference class.</summary>
		public ResourcePreference(WebScheduleInfo info) : base(false)
		{
            _emailRemindersEnabled = DefaultableBoolean.Default;
			_scheduleInfo = info;
		}

		/// <summary>
		/// Gets or sets automatic email remindering behavior for this instance.
		/// </summary>
		public DefaultableBoolean EnableEmailReminders
		{
            get { return _emailRemindersEnabled; }
            set { _emailRemindersEnabled = value; }
		}

		/// <summary>
		/// Gets email remindering behavior that is in effect. i.e. doesn't return Default under any circumstances.
		/// </summary>
		internal DefaultableBoolean EnableEmailRemindersResolved
		{
			get
			{	
                if (_emailRemindersEnabled == DefaultableBoolean.Default)
				{
					 if (this._scheduleInfo == null)
						return DefaultableBoolean.False;

                    bool currentCheck = this._scheduleInfo.EnableEmailReminders;
                    return !(currentCheck) ?  DefaultableBoolean.False : DefaultableBoolean.True;
				}
				else
				{
					 return _emailRemindersEnabled;
				}
			}
		}	

	}
}
