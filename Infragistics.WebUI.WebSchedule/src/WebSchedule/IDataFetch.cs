/*
 * Declares a single Fetch operation that receives a DataContext.
 */
namespace Infragistics.WebUI.WebSchedule
{
	public interface IDataFetch
	{
		void Fetch(DataContext context);
	}
}
