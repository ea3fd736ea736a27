using System;
using System.Data;

namespace cytelor.Data
{
	/// <summary>
	/// Where the company database keeps what links it to the portal: the firm's API key and the portal's
	/// ids of local records. Each call takes a new connection from the factory.
	/// </summary>
	public class PortalDatabase
	{
		private readonly Func<IDbConnection> connections;

		public PortalDatabase(Func<IDbConnection> connections)
		{
			this.connections = connections;
		}

		/// <summary>The firm's portal API key, empty when no one has signed in.</summary>
		public string ApiKey
		{
			get { return Convert.ToString(Scalar("SELECT PortalApiKey FROM tblMyCompanyInfo2 WHERE fldCompanyID = 0")); }
			set { Execute("UPDATE tblMyCompanyInfo2 SET PortalApiKey = @p0 WHERE fldCompanyID = 0", value); }
		}

		/// <summary>The portal's id of the local record, 0 when it has none.</summary>
		public int GetPortalID(PortalLink link, int id)
		{
			object value = Scalar("SELECT " + link.Column + " FROM " + link.Table + " WHERE " + link.Key + " = @p0", id);
			return value == null || value is DBNull ? 0 : Convert.ToInt32(value);
		}

		/// <summary>Stores the portal's id of the local record (a contact gets its ContactInformation row if it has none).</summary>
		public void SetPortalID(PortalLink link, int id, int portalID)
		{
			if(Convert.ToInt32(Scalar("SELECT COUNT(*) FROM " + link.Table + " WHERE " + link.Key + " = @p0", id)) == 0 && link.Table == PortalLink.Contact.Table)
				Execute("INSERT INTO " + link.Table + " (" + link.Key + ", " + link.Column + ") VALUES (@p0, @p1)", id, portalID);
			else
				Execute("UPDATE " + link.Table + " SET " + link.Column + " = @p1 WHERE " + link.Key + " = @p0", id, portalID);
		}

		private object Scalar(string sql, params object[] values)
		{
			using(IDbConnection connection = connections())
			using(IDbCommand command = Command(connection, sql, values))
				return command.ExecuteScalar();
		}

		private void Execute(string sql, params object[] values)
		{
			using(IDbConnection connection = connections())
			using(IDbCommand command = Command(connection, sql, values))
				command.ExecuteNonQuery();
		}

		private static IDbCommand Command(IDbConnection connection, string sql, object[] values)
		{
			connection.Open();
			IDbCommand command = connection.CreateCommand();
			command.CommandText = sql;
			for(int i = 0; i < values.Length; i++)
			{
				IDbDataParameter parameter = command.CreateParameter();
				parameter.ParameterName = "@p" + i;
				parameter.Value = values[i] ?? DBNull.Value;
				command.Parameters.Add(parameter);
			}
			return command;
		}
	}

	/// <summary>The column of a local table that holds the portal's id of its records.</summary>
	public sealed class PortalLink
	{
		public static readonly PortalLink Employee = new PortalLink("tblEmployees", "fldEmployeeID", "fldPortalUserID");
		public static readonly PortalLink Contact = new PortalLink("ContactInformation", "ContactID", "PortalID");
		public static readonly PortalLink ContactUser = new PortalLink("ContactInformation", "ContactID", "PortalUserID");
		public static readonly PortalLink Project = new PortalLink("tblProject", "fldProjectID", "PortalID");
		public static readonly PortalLink Schedule = new PortalLink("tblSchedule", "fldScheduleID", "PortalRequestID");
		public static readonly PortalLink Invoice = new PortalLink("tblInvoice", "fldInvoiceID", "PortalID");

		private PortalLink(string table, string key, string column)
		{
			Table = table;
			Key = key;
			Column = column;
		}

		public string Table { get; }
		public string Key { get; }
		public string Column { get; }
	}
}
