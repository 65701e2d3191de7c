using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Diagnostics;
using System.Windows.Forms;
using System.Threading;

namespace HelpSystem
{
	/// <summary>
	/// Keeps a local DataTable in step with the rows one SELECT returns from a remote database.
	/// Local edits survive a refresh and can be written back with SyncTable.
	/// </summary>
	internal class DataTableSynchronizer
	{
		private readonly DataTable table;
		private readonly string selectSQL;
		private readonly string connectionString;
		private readonly DbProviderFactory provider;
		private Thread backgroundReceiveThread;
		private volatile DataTable backgroundRemoteData;

		public DataTableSynchronizer(DataTable table, string selectSQL,
			string connectionString, DbProviderFactory provider)
		{
			this.table = table;
			this.selectSQL = selectSQL;
			this.connectionString = connectionString;
			this.provider = provider;
		}

		public void SyncTable(bool sendChanges, bool receiveChanges)
		{
			// Stop the background download thread if it is still running:
			Thread thread = backgroundReceiveThread;
			if(thread != null && thread.IsAlive)
				thread.Abort();
			// Drops any result the worker already stored, so a later
			// ProcessBackgroundReceiveChanges cannot overwrite what this call loads.
			backgroundRemoteData = null;

			if(receiveChanges)
				RefreshTable(LoadRemoteData(), table);

			if(sendChanges)
			{
				var dataAdapter = provider.CreateDataAdapter();

				using(DbConnection connection = provider.CreateConnection())
				{
					connection.ConnectionString = connectionString;
					connection.Open();
					var query = provider.CreateCommand();
					query.CommandText = selectSQL;
					query.CommandType = CommandType.Text;
					query.Connection = connection;
					dataAdapter.SelectCommand = query;

					// Rows are sent in batches of up to 100 statements. Because
					// ContinueUpdateOnError is false, the first failing row stops the update with
					// an exception.
					dataAdapter.UpdateBatchSize = 100;
					dataAdapter.ContinueUpdateOnError = false;
					// The command builder derives the insert, update and delete commands from the
					// select command, so the SELECT has to return the table's key columns.
					DbCommandBuilder cb = provider.CreateCommandBuilder();
					cb.DataAdapter = dataAdapter;

					dataAdapter.Update(table);
				}
			}
		}

		/// <summary>
		/// Starts retrieval of the latest remote data in a background thread.
		/// The data will be available when ProcessBackgroundReceiveChanges is called.
		/// </summary>
		public void StartBackgroundReceiveChanges()
		{
			// A call while a download is still running is ignored. The worker clears this field
			// when it ends, whether it succeeded or failed.
			if(backgroundReceiveThread != null)
				return;

			backgroundRemoteData = null;
			backgroundReceiveThread = new Thread(BackgroundReceiveChangesWorker);
			backgroundReceiveThread.IsBackground = true;
			backgroundReceiveThread.Start();
		}

		/// <summary>
		/// Takes the data retrieved in the background thread from StartBackgroundReceiveChanges
		/// and places it in the table member variable.
		/// </summary>
		/// <returns>true, if data has been received; or false, if no background data was received.</returns>
		public bool ProcessBackgroundReceiveChanges()
		{
			// Returns false when no download was started, when it is still running, or when it
			// failed.
			if(backgroundRemoteData != null)
			{
				RefreshTable(backgroundRemoteData, table);
				backgroundRemoteData = null;
				return true;
			}
			return false;
		}

		/// <summary>
		/// Runs on the background thread. A failed download leaves backgroundRemoteData null.
		/// </summary>
		private void BackgroundReceiveChangesWorker()
		{
			try
			{
				// Load the data setting it to a temporary location:
				backgroundRemoteData = LoadRemoteData();
			}
			catch(Exception)
			{
				// We don't care if we couldn't get the update. Just continue with the local copy.
			}
			finally
			{
				// Clear the thread object to indicate we are done:
				backgroundReceiveThread = null;
			}
		}

		/// <summary>
		/// Opens a new connection on each call. Load reads the whole result before the connection
		/// is closed.
		/// </summary>
		private DataTable LoadRemoteData()
		{
			using(DbConnection connection = provider.CreateConnection())
			{
				connection.ConnectionString = connectionString;
				connection.Open();
				var query = provider.CreateCommand();
				query.CommandText = selectSQL;
				query.CommandType = CommandType.Text;
				query.Connection = connection;
				DbDataReader rdr = query.ExecuteReader();

				var remoteData = new DataTable();
				remoteData.Load(rdr);
				return remoteData;
			}
		}

		/// <summary>
		/// Removes local rows whose key no longer exists remotely, then merges in the remote rows
		/// without overwriting pending local edits.
		/// </summary>
		private static void RefreshTable(DataTable remoteData, DataTable localData)
		{
			// Works on a snapshot because rows are removed from the live collection inside the
			// loop.
			var rowsToDelete = new DataRow[localData.Rows.Count];
			localData.Rows.CopyTo(rowsToDelete, 0);

			// A table loaded from a reader has no key. The local key columns are mapped by name,
			// for example local key {Id} to the remote "Id" column, so that Find and the merge can
			// match rows.
			if(remoteData.PrimaryKey.Length == 0)
			{
				var keyColumns = new DataColumn[localData.PrimaryKey.Length];
				for(int i = 0; i < localData.PrimaryKey.Length; i++)
					keyColumns[i] = remoteData.Columns[localData.PrimaryKey[i].ColumnName];
				remoteData.PrimaryKey = keyColumns;
			}

			foreach(DataRow localRow in rowsToDelete)
			{
				// Don't delete generated rows:
				if(localRow.RowState == DataRowState.Unchanged || localRow.RowState == DataRowState.Deleted)
				{
					// For a deleted row, GetPrimaryKey reads the original values.
					DataRow remoteRow = remoteData.Rows.Find(GetPrimaryKey(localRow));
					if(remoteRow == null)
						localData.Rows.Remove(localRow);
				}
			}

			try
			{
				// Update any other changed rows, but don't lose the local changes.
				localData.Load(remoteData.CreateDataReader(), LoadOption.PreserveChanges);
			}
			catch(ConstraintException ex)
			{
				Trace.TraceError("A Constraint Exception occurred: {0}", ex.Message);
				foreach(DataRow row in localData.GetErrors())
				{
					Trace.TraceError("Id = {0}; Error = \"{1}\"", row.ItemArray[0], row.RowError);
				}
				throw;
			}
		}

		private static object[] GetPrimaryKey(DataRow row)
		{
			DataColumn[] columns = row.Table.PrimaryKey;
			var keys = new object[columns.Length];
			// A deleted row has no current version, so its key has to be read from the original
			// version.
			if(row.RowState == DataRowState.Deleted)
			{
				for(int i = 0; i < columns.Length; i++)
					keys[i] = row[columns[i], DataRowVersion.Original];
			}
			else
			{
				for(int i = 0; i < columns.Length; i++)
					keys[i] = row[columns[i]];
			}
			return keys;
		}
	}
}
