namespace GarroNex
{

	/// <summary>
	/// Command handler that intercepts the report designer's save and close commands
	/// </summary>
	public class SaveCommandHandler : DevExpress.XtraReports.UserDesigner.ICommandHandler
	{

		#region DevExpress 

		private DevExpress.XtraReports.UserDesigner.XRDesignPanel designPanel;
		public SaveCommandHandler(DevExpress.XtraReports.UserDesigner.XRDesignPanel panel)
		{
			this.designPanel = panel;
		}

		public virtual void HandleCommand(DevExpress.XtraReports.UserDesigner.ReportCommand command, object[] args, ref bool handled)
		{
			bool canHandle = this.CanHandleCommand(command);
			if (!(canHandle))
			{
				return;
			}
			handled = true;
		}

		public virtual bool CanHandleCommand(DevExpress.XtraReports.UserDesigner.ReportCommand command)
		{
			return command == DevExpress.XtraReports.UserDesigner.ReportCommand.SaveFileAs | command == DevExpress.XtraReports.UserDesigner.ReportCommand.SaveFile | command == DevExpress.XtraReports.UserDesigner.ReportCommand.CloseReport;
		}

		#endregion //DevExpress
	}
}
