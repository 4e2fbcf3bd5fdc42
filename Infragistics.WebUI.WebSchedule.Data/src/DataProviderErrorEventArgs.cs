namespace Infragistics.WebUI.Data
{
    using System;
    using Infragistics.WebUI.WebSchedule;

    /// <summary>
    /// This class provides all relevant error information to the error handling class (typically the ScheduleDataControl)
    /// </summary>
    public class DataProviderErrorEventArgs : EventArgs
    {
        private bool hasNoException;
        private Exception exception;
        private ErrorCondition errorCondition;
        private Infragistics.WebUI.WebSchedule.DataContext dataContext;
        private RecoveryStatus recovery;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="e"></param>
        /// <param name="dc"></param>
        /// <param name="ec"></param>
        public DataProviderErrorEventArgs(Exception e, Infragistics.WebUI.WebSchedule.DataContext dc, ErrorCondition ec)
        {
            if (e == null)
            {
                this.hasNoException = true;
                this.exception = new Exception(string.Empty);
            }
            else
            {
                this.exception = e;
            }
            this.dataContext = dc;
            this.errorCondition = ec;
            this.recovery = RecoveryStatus.Abort;
        }

        /// <summary>
        /// Error info message
        /// </summary>
        public string Message
        {
            get
            {
                return this.exception.Message;
            }
        }

        /// <summary>
        /// The current DataContext object
        /// </summary>
        public Infragistics.WebUI.WebSchedule.DataContext DataContext
        {
            get
            {
                return this.dataContext;
            }
        }

        /// <summary>
        /// Provides the actual exception that was thrown
        /// </summary>
        public Exception Exception
        {
            get
            {
                if (!this.hasNoException)
                {
                    return this.exception;
                }
                return null;
            }
        }

        /// <summary>
        /// The current ErrorCondition
        /// </summary>
        public ErrorCondition Condition
        {
            get
            {
                return this.errorCondition;
            }
        }

				/// <summary>
				/// The current Recovery status operation
				/// </summary>
		internal RecoveryStatus Recovery
		{
			get
			{
				return this.recovery;
			}
			set
			{
				recovery = value;
			}
		}
    }
}
