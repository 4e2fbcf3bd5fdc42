using System;
using GARRATO.Data;
using CSLA;
using System.Data;


namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// This class is used to write to the integration log
	/// </summary>
    [Serializable()]
    public class IntegrationLog : BusinessBase
    {
		
	
				
		#region constructor
	
		private IntegrationLog(System.Guid IntegrationID, string Message)
		{
			_IntegrationID=IntegrationID;
			
			if(Message.Length > 500)
				_Message=Message.Substring(0,500);
			else
				_Message=Message;
				
		}
		#endregion

		#region Factory Methods


		public static void Log(System.Guid IntegrationID, string Message)
		{
			DataPortal.Update(new IntegrationLog(IntegrationID,Message));
		}
        #endregion



        #region "object variables"

		/// <summary>
		/// The IntegrationID this entry is attached to.
		/// </summary>
		private System.Guid _IntegrationID;
		
		///<Summary>
		///The message text, limited to 500 characters
		///</Summary>
		private string _Message;


		#endregion

		#region Data Access Portal


		/// <summary>
		/// Called by the server-side DataPortal; removes entries older than 45 days
		/// and then inserts this entry.
		/// </summary>
		protected override void DataPortal_Update()
		{
            DBCommandWrapper cmdDelete = DBUtil.GetCommandFromSQL(@"DELETE FROM aIntegrationLog WHERE (aCreated < @FORTYFIVE)");
			cmdDelete.AddInParameter("@FORTYFIVE", DbType.DateTime, DBUtil.ToUTC(DBUtil.CurrentWorkingDateTime.AddDays(-45)));
			DBUtil.DB.ExecuteNonQuery(cmdDelete);



						
			//Insert new entry
			DBCommandWrapper cmd = DBUtil.GetCommandFromSQL(@"INSERT INTO aIntegrationLog (aIntegrationID, aCreated, aCreator, aMessage )
            VALUES (@IntegrationID,@Created, @Creator, @Message )");
			cmd.AddInParameter("@IntegrationID",DbType.Guid, _IntegrationID);
			cmd.AddInParameter("@Creator",DbType.Guid, User.CurrentThreadUserID);
			cmd.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(DBUtil.CurrentWorkingDateTime));
			cmd.AddInParameter("@Message", DbType.String, _Message);
			DBUtil.DB.ExecuteNonQuery(cmd);
		}



		#endregion
	}
}
