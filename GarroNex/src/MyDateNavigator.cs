/*
 * Subclasses the DevExpress scheduler date navigator so that its base StartDate and EndDate can be
 * read through public properties.
 */
using DevExpress.XtraScheduler;


namespace GarroNex
{
	public class MyDateNavigator : DevExpress.XtraScheduler.DateNavigator
	{
		public MyDateNavigator() : base()
		{
		}
		public System.DateTime MyStartDate
		{
			get { return base.StartDate;}
		}
		public System.DateTime MyEndDate
		{
			get { return base.EndDate;}
		}
	}
}
