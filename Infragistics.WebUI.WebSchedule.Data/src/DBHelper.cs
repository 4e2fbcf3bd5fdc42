/*
 * Static helpers that open connections, run readers and build Text or StoredProcedure commands,
 * plus a routine that fills a ResourceBinding with fixed column names. The command builders choose
 * the provider from the connection's runtime type, so only OleDbConnection and SqlConnection are
 * accepted. ExecuteDataReader then opens the connection on demand before running the command.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.Data.SqlClient;

namespace Infragistics.WebUI.Data
{
	internal class DBHelper
	{
		#region Sync

		internal static IDbConnection 
		OpenConnection(IDbConnection connection)
		{
			connection.Open();
			// Returns the same instance it was given, so the call can be nested inside another
			// expression.
			return connection;
		}
		
		internal static IDataReader ExecuteDataReader(IDbCommand command)
		{
			if (command.Connection.State != ConnectionState.Open)
				command.Connection.Open();
			
			// CloseConnection ties the connection to the reader: closing or disposing the reader
			// also closes the connection, so the caller must close the reader.
			IDataReader reader = command.ExecuteReader(CommandBehavior.CloseConnection);
		   
			return reader;
		}

		internal static IDbCommand
		CreateTextCommand(IDbConnection connection)
		{
			IDbCommand command = null;

			if      (connection is OleDbConnection) { command = new OleDbCommand(); }
			else if (connection is SqlConnection)	{ command = new SqlCommand(); }

			if (null == command)
				throw new DataProviderException("Connection is of an unexpected Type: " + ((connection != null)? connection.GetType().AssemblyQualifiedName : "(null)"));

			// CommandText is left unset here, so the caller must supply the SQL before executing.
			command.Connection = connection;
			command.CommandType = CommandType.Text;
			return command;
		}


		internal static IDbCommand
		CreateStoredProcedureCommand(IDbConnection connection, string storedProcName)
		{
			IDbCommand command = null;

			if      (connection is OleDbConnection) { command = new OleDbCommand(); }
			else if (connection is SqlConnection)	{ command = new SqlCommand(); }

			if (null == command)
				throw new DataProviderException("Connection is of an unexpected Type: " + ((connection != null)? connection.GetType().AssemblyQualifiedName : "(null)"));

			command.Connection = connection;
			command.CommandText = storedProcName;
			command.CommandType = CommandType.StoredProcedure;
			return command;
		}

		internal static void
		SetDBResourceBinding(ResourceBinding resourceBinding)
		{
			// Overwrites any member names already on the binding with these column names.
			resourceBinding.NameMember	   = "Name";
			resourceBinding.DataKeyMember  = "ID";
			resourceBinding.EmailAddressMember =  "EmailAddress";
			resourceBinding.DescriptionMember = "Description";
		}
		#endregion
	}
}
