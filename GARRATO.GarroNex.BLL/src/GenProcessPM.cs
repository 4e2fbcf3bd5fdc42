using GARRATO.Data;
using Microsoft.Win32;
using DevExpress.XtraPrinting;
using DevExpress.XtraReports.UI;
using GARRATO.GarroNex.BLL;
namespace GARRATO.GarroNex.BLL
{
	//-------------------------------------------------
	public class GenProcessPM
	{
		//no instancing, only public methods called directly as statics
		private GenProcessPM(){}


		//-------------------------------------------------
		/// <summary>
		/// Check PM list for items needing a Wo and then generate
		/// </summary>
		public static void GeneratePMWorkorders()
		{
			//generate PM workorders that are ready

			WorkorderPMReadyForServiceList pmlist =WorkorderPMReadyForServiceList.GetList();
			foreach(WorkorderPMReadyForServiceList.WorkorderPMReadyForServiceListInfo info in pmlist)
			{
				//call the object method to make the record
				Workorder.NewServiceWorkorderFromPM(info.PMWorkorderID);
			}
		}


	}//eoc
}//eons
