/*
 * Checks SqlServerUtil's discovery, create, list, exists and drop calls, and the plain statements
 * the login sends, against the SQL Server that CI starts on port 14333. Each test creates a
 * uniquely named database through master and drops it in a finally block.
 */
using System;
using System.Collections;
using System.Data.SqlClient;
using AltaVik.SetupFramework.SqlSvr;
using Xunit;

namespace WelleRio.Tests.CSharp
{
	/// <summary>
	/// The wizard's SQL calls (SqlServerUtil) and statements the login sends, against the SQL Server
	/// stand-in as CI starts it (stubs/SqlServer/start.sh).
	/// </summary>
	public class SqlServerStandInTests
	{
		/// <summary>
		/// Tests reach their own database by replacing the single "master" in this string.
		/// </summary>
		private const string Master = "Data Source=127.0.0.1,14333;User ID=sa;Password=WelleRio#1;Database=master";

		[Fact]
		public void TheWizardFindsTheServerAndCreatesAndListsADatabase()
		{
			ArrayList servers = SqlServerUtil.GetSqlServerNames();
			// Discovery must report the named instance; the match ignores case.
			Assert.Contains("localhost\\WELLERIO", (string[])servers.ToArray(typeof(string)), StringComparer.OrdinalIgnoreCase);

			string name = "StandIn" + Guid.NewGuid().ToString("N").Substring(0, 8);
			// The database must not exist before create and must be gone again after drop.
			Assert.False(SqlServerUtil.CheckIfDataBaseExists(Master, name));
			SqlServerUtil.CreateDatabase(Master, name);
			try
			{
				Assert.True(SqlServerUtil.CheckIfDataBaseExists(Master, name));
				Assert.Contains(name, SqlServerUtil.GetSqlServerDatabases(Master).ToArray());
			}
			finally
			{
				SqlServerUtil.DropDatabase(Master, name);
			}
			Assert.False(SqlServerUtil.CheckIfDataBaseExists(Master, name));
		}

		[Fact]
		public void AMissingTableGives208AndACreatedOneRoundTrips()
		{
			string name = "StandIn" + Guid.NewGuid().ToString("N").Substring(0, 8);
			SqlServerUtil.CreateDatabase(Master, name);
			try
			{
				using (SqlConnection conn = new SqlConnection(Master.Replace("master", name)))
				{
					conn.Open();
					SqlException ex = Assert.Throws<SqlException>(() => new SqlCommand("Select * from mntParams", conn).ExecuteNonQuery());
					// 208 is SQL Server's "invalid object name" error.
					Assert.Equal(208, ex.Number);
					new SqlCommand("Create table mntParams (mntId int  Identity (1,1) PRIMARY KEY , mntParamName varchar(500),mntParamValue varchar(500) ) ", conn).ExecuteNonQuery();
					new SqlCommand("Insert into mntParams ( mntParamName, mntParamValue ) values ('Activated', '0') ", conn).ExecuteNonQuery();
					// The filter is lower-case while the stored name is capitalized, so one
					// affected row shows that the comparison ignores case.
					Assert.Equal(1, new SqlCommand("update mntParams set mntParamValue='1' where mntParamName='activated'", conn).ExecuteNonQuery());
					using (SqlDataReader r = new SqlCommand("SELECT * FROM mntParams ", conn).ExecuteReader())
					{
						Assert.True(r.Read());
						// Identity(1,1) gives the first row id 1, and column 2 is mntParamValue
						// after the update.
						Assert.Equal(1, r.GetInt32(0));
						Assert.Equal("1", r.GetString(2));
						Assert.False(r.Read());
					}
				}
			}
			finally
			{
				// Clears pooled connections first, because SQL Server refuses to drop a database
				// that still has open connections.
				SqlConnection.ClearAllPools();
				SqlServerUtil.DropDatabase(Master, name);
			}
		}
	}
}
