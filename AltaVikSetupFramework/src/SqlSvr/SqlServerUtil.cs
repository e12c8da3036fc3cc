/*
 * Static helpers for a setup program that inspect and change SQL Server instances and databases.
 * Each method takes a connection string, opens its own SqlConnection, runs one query, stored
 * procedure or DDL statement, and closes the connection in a finally block, so no connection or
 * other state is shared between calls. Error handling varies by method: some swallow failures and
 * return a default, some log through InstallLog and rethrow, and some let exceptions reach the
 * caller. Database names spliced into DDL pass through QuoteIdentifier, while other values are
 * sent as SqlCommand parameters.
 */
using System;
using System.Collections;
using System.Collections.Specialized;
using System.Data;
using System.Data.SqlClient;
using System.EnterpriseServices;
using System.IO;
using System.Web;
using System.Web.Security;
using AltaVik.SetupFramework.Log;
using AltaVik.SetupInterop.Managed;

namespace AltaVik.SetupFramework.SqlSvr
{
    public class SqlServerUtil
    {
        /// <summary>
        /// Returns the available sqlserver elements on the domain
        /// </summary>
        public static ArrayList GetSqlServerNames()
        {
            // The list is returned exactly as SqlSvrUtil.GetSqlServers produces it, with no
            // filtering or sorting here.
            return SqlSvrUtil.GetSqlServers();
        }

        /// <summary>
        /// Lists the database names on the server the connection string reaches, leaving out the
        /// four system databases. Any failure is swallowed: an unreachable server gives an empty
        /// list, and an error partway through reading gives the names read so far.
        /// </summary>
        public static ArrayList GetSqlServerDatabases(string connStr)
        {
            ArrayList toReturn = new ArrayList();

            string sqlCmd = "select [name] from sysdatabases where [name] not in ( 'master', 'model', 'msdb', 'tempdb' ) ";

            using (SqlConnection dbConn = new SqlConnection())
            {
                using (SqlCommand cmd = new SqlCommand())
                {
                    try
                    {
                        dbConn.ConnectionString = connStr;
                        dbConn.Open();
                        cmd.Connection = dbConn;
                        cmd.CommandText = sqlCmd;
                        cmd.CommandType = CommandType.Text;
                        SqlDataReader reader = cmd.ExecuteReader();
                        while (reader.Read())
                        {
                            string n = reader.GetString(0);
                            toReturn.Add(n);
                        }
                        reader.Close();
                    }
                    catch { }
                    finally
                    {
                        try
                        {
                            dbConn.Close();
                        }
                        catch { }
                    }
                }
            }

            return toReturn;
        }

        /// <summary>
        /// ExecuteScalar returns null when the query yields no row, so a missing database gives
        /// false. The catch also gives false, so a bad connection string or unreachable server
        /// looks the same as a database that does not exist.
        /// </summary>
        public static bool CheckIfDataBaseExists(string connStr, string dataBase)
        {
            bool toReturn = false;

            string sqlCmd = "select [name] from sysdatabases where [name] = @name ";

            using (SqlConnection dbConn = new SqlConnection())
            {
                using (SqlCommand cmd = new SqlCommand())
                {
                    try
                    {
                        dbConn.ConnectionString = connStr;
                        dbConn.Open();
                        cmd.Connection = dbConn;
                        cmd.CommandText = sqlCmd;
                        cmd.CommandType = CommandType.Text;
                        // A null name is sent as DBNull, and "[name] = NULL" never matches, so a
                        // null name always yields false.
                        cmd.Parameters.AddWithValue("@name", (object)dataBase ?? DBNull.Value);
                        if (cmd.ExecuteScalar() != null)
                        {
                            toReturn = true;
                        }
                    }
                    catch
                    {
                        toReturn = false;
                    }
                    finally
                    {
                        try
                        {
                            dbConn.Close();
                        }
                        catch { }
                    }
                }
            }

            return toReturn;
        }

        /// <summary>
        /// Counts user tables in whichever database the connection string opens, and returns true
        /// when that count is zero. There is no catch, so connection and query errors reach the
        /// caller; the finally block still closes the connection.
        /// </summary>
        public static bool CheckIfDataBaseIsNew(string connStr, string dataBase)
        {
            bool toReturn = false;

            string sqlCmd = "select count(*) CNT from sysobjects where OBJECTPROPERTY(id, N'IsUserTable') = 1";

            using (SqlConnection dbConn = new SqlConnection())
            {
                using (SqlCommand cmd = new SqlCommand())
                {
                    try
                    {
                        dbConn.ConnectionString = connStr;
                        dbConn.Open();
                        cmd.Connection = dbConn;
                        cmd.CommandText = sqlCmd;
                        cmd.CommandType = CommandType.Text;
                        object o = cmd.ExecuteScalar();
                        // count(*) comes back as an int boxed in an object, so it is converted
                        // through its string form. For example, "0" parses to 0 and the method
                        // returns true.
                        if (int.Parse(o.ToString()) == 0)
                        {
                            toReturn = true;
                        }
                    }
                    finally
                    {
                        try
                        {
                            dbConn.Close();
                        }
                        catch { }
                    }
                }
            }

            return toReturn;
        }

        /// <summary>
        /// Calls the GetDBVersion stored procedure in the connected database and parses its scalar
        /// result. Any failure becomes -1. This covers a missing procedure, a null result
        /// (o.ToString throws) and a non-numeric value (int.Parse throws).
        /// </summary>
        public static int GetDataBaseVersion(string connStr)
        {
            int toReturn = 0;

            string storedProcName = "GetDBVersion";

            using (SqlConnection dbConn = new SqlConnection())
            {
                using (SqlCommand cmd = new SqlCommand())
                {
                    try
                    {
                        dbConn.ConnectionString = connStr;
                        dbConn.Open();
                        cmd.Connection = dbConn;
                        cmd.CommandText = storedProcName;
                        cmd.CommandType = CommandType.StoredProcedure;
                        object o = cmd.ExecuteScalar();
                        toReturn = int.Parse(o.ToString());
                    }
                    catch
                    {
                        toReturn = -1;
                    }
                    finally
                    {
                        try
                        {
                            dbConn.Close();
                        }
                        catch { }
                    }
                }
            }

            return toReturn;
        }

        /// <summary>
        /// Executes a non query command in the provided connection
        /// </summary>
        public static void ExecuteNonQuery(string connStr, SqlCommand cmd)
        {
            // The caller builds and owns cmd. This method only attaches a fresh connection, runs
            // the command and closes the connection; it does not dispose cmd. Exceptions from Open
            // or ExecuteNonQuery propagate to the caller.
            using (SqlConnection dbConn = new SqlConnection())
            {
                try
                {
                    dbConn.ConnectionString = connStr;
                    dbConn.Open();
                    cmd.Connection = dbConn;
                    cmd.ExecuteNonQuery();
                }
                finally
                {
                    try
                    {
                        dbConn.Close();
                    }
                    catch { }
                }
            }
        }

        /// <summary>
        /// Creates a database with the given name using a connection with administrator privilegies
        /// </summary>
        public static bool CreateDatabase(string connstr, string dbName)
        {
            // Needs a login allowed to create databases. A failed CREATE throws to the caller,
            // while a CREATE that succeeds but leaves no row in sysdatabases returns false.
            using (SqlConnection dbConn = new SqlConnection(connstr))
            {
                using (SqlCommand dbCmd = new SqlCommand())
                {
                    try
                    {
                        dbConn.Open();
                        dbCmd.Connection = dbConn;
                        // The name is bracket-quoted with a fixed collation. For example, "a]b"
                        // becomes [a]]b], and a null name becomes [].
                        dbCmd.CommandText = string.Format("CREATE DATABASE [{0}] COLLATE SQL_Latin1_General_CP1_CI_AS ", QuoteIdentifier(dbName));
                        dbCmd.CommandType = CommandType.Text;
                        dbCmd.ExecuteNonQuery();

                        // The same command object is reused for the check. The parameter is added
                        // only after the DDL has run, so the CREATE statement never carries it.
                        dbCmd.CommandText = "select [name] from sysdatabases where [name] = @name ";
                        dbCmd.Parameters.AddWithValue("@name", (object)dbName ?? DBNull.Value);

                        if (dbCmd.ExecuteScalar() != null)
                        {
                            return true;
                        }

                        return false;
                    }
                    finally
                    {
                        try
                        {
                            dbConn.Close();
                        }
                        catch { }
                    }
                }
            }
        }

        /// <summary>
        /// Both statements run on one connection. Switching to SINGLE_USER WITH ROLLBACK IMMEDIATE
        /// disconnects other sessions and rolls back their work, so the DROP is not refused because
        /// the database is in use. The connection string should point at another database such as
        /// master, because SQL Server will not drop the database the current session is using.
        /// CommandTimeout is in seconds.
        /// </summary>
        public static void DropDatabase(string connstr, string dbName)
        {
            using (SqlConnection dbConn = new SqlConnection(connstr))
            {
                using (SqlCommand dbCmd = new SqlCommand())
                {
                    try
                    {
                        dbConn.Open();
                        dbCmd.Connection = dbConn;
                        dbCmd.CommandType = CommandType.Text;
                        dbCmd.CommandTimeout = 150000;
                        dbCmd.CommandText = string.Format(" Alter Database [{0}] set SINGLE_USER with Rollback Immediate ", QuoteIdentifier(dbName));
                        dbCmd.ExecuteNonQuery();
                        dbCmd.CommandText = string.Format("DROP DATABASE [{0}]", QuoteIdentifier(dbName));
                        dbCmd.ExecuteNonQuery();
                    }
                    finally
                    {
                        try
                        {
                            dbConn.Close();
                        }
                        catch { }
                    }
                }
            }
        }

        /// <summary>
        /// Verifica o espaco livre nas unidades do servidor.
        /// Colunas do resultado: Unidade, Espaco Livre (em MB)
        /// </summary>
        public static NameValueCollection GetFreeSpace(string masterConnStr)
        {
            // Returns one entry per drive reported by xp_fixeddrives. The key is the value in the
            // first column and the value is the second column turned into a string. Errors are
            // logged, not thrown, so the caller may get an empty or partial collection.
            NameValueCollection toReturn = new NameValueCollection();

            string storedProc = "xp_fixeddrives";

            using (SqlConnection dbConn = new SqlConnection(masterConnStr))
            {
                using (SqlCommand dbCmd = new SqlCommand())
                {
                    try
                    {
                        dbConn.Open();

                        dbCmd.Connection = dbConn;
                        dbCmd.CommandText = storedProc;
                        dbCmd.CommandType = CommandType.StoredProcedure;

                        SqlDataReader dr = dbCmd.ExecuteReader();
                        while (dr.Read())
                        {
                            toReturn.Add(dr.GetString(0), dr.GetValue(1).ToString());
                        }

                        dr.Close();
                    }
                    catch (Exception ex)
                    {
                        InstallLog.Write("There was an error while retrieving sql server disk space", ex);
                    }
                    finally
                    {
                        try
                        {
                            dbConn.Close();
                        }
                        catch { }
                    }
                }
            }
            return toReturn;
        }

        /// <summary>
        /// Obtém o tamanho do database, em megabytes, do banco de dados fornecido no parametro.
        /// </summary>
        public static double GetDatabaseSpace(string masterConnstr, string databaseName)
        {
            // Reads db_size (the second column of the first result set of sp_helpdb) as text such
            // as "12.50 MB". It strips the unit, asks the server to cast the rest to float, and
            // then converts to megabytes. Any failure is logged and gives 0, including a database
            // that does not exist.
            double toReturn = 0;

            string sql = " exec sp_helpdb @dbname ";
            string sql2 = "select cast( @size as float )";


            using (SqlConnection dbConn = new SqlConnection(masterConnstr))
            {
                using (SqlCommand dbCmd = new SqlCommand())
                {
                    try
                    {
                        string originalSize = null;
                        string size = null;

                        dbConn.Open();

                        dbCmd.Connection = dbConn;
                        dbCmd.CommandText = sql;
                        dbCmd.CommandType = CommandType.Text;
                        dbCmd.Parameters.AddWithValue("@dbname", (object)databaseName ?? DBNull.Value);

                        SqlDataReader dr = dbCmd.ExecuteReader();
                        // If several rows come back, only the last one's size is kept.
                        while (dr.Read())
                        {
                            originalSize = dr.GetString(1);
                            size = originalSize.ToLower().Replace("mb", "").Replace("kb", "").Trim();
                        }

                        dr.Close();

                        // The parameter collection is cleared so that @dbname from the previous
                        // command is not sent again. If no row was read, size is null, the cast
                        // returns DBNull, and the unboxing to double throws; the catch turns that
                        // into 0.
                        dbCmd.CommandText = sql2;
                        dbCmd.CommandType = CommandType.Text;
                        dbCmd.Parameters.Clear();
                        dbCmd.Parameters.AddWithValue("@size", (object)size ?? DBNull.Value);
                        // SQL float maps to a .NET double, so the unboxing cast matches the scalar
                        // type.
                        double totalSize = (double)dbCmd.ExecuteScalar();
                        toReturn = GetNumberInMb(originalSize, totalSize);
                    }
                    catch (Exception ex)
                    {
                        InstallLog.Write("There was an error while retrieving database " + databaseName + " space", ex);
                    }
                    finally
                    {
                        try
                        {
                            dbConn.Close();
                        }
                        catch { }
                    }
                }
            }

            return toReturn;
        }

        /// <summary>
        /// Divides by 1000 when the original text ends in "kb", and otherwise returns the value
        /// unchanged. For example, "2048.00 KB" gives 2048.0 from the server and returns 2.048.
        /// </summary>
        private static double GetNumberInMb(string number, double original)
        {
            double toReturn = 0;
            toReturn = original;

            if (number.Trim().ToLower().EndsWith("kb"))
            {
                toReturn = toReturn / 1000;
            }

            return toReturn;
        }

        /// <summary>
        /// Takes a file path from sysfiles of the connected database and returns only its
        /// directory. For example, a data file at D:\Data\x.mdf gives D:\Data. Errors are logged
        /// and then rethrown.
        /// </summary>
        public static string GetDatabaseLocation(string connstr)
        {
            string toReturn = null;

            string sql = "select top 1 [filename] from sysfiles";
            using (SqlConnection dbConn = new SqlConnection(connstr))
            {
                using (SqlCommand dbCmd = new SqlCommand())
                {
                    try
                    {
                        dbConn.Open();
                        dbCmd.Connection = dbConn;
                        dbCmd.CommandText = sql;
                        dbCmd.CommandType = CommandType.Text;
                        // A null scalar (no files) throws here and goes through the
                        // log-and-rethrow path.
                        string s = dbCmd.ExecuteScalar().ToString().Trim();
                        toReturn = Path.GetDirectoryName(s);
                    }
                    catch (Exception ex)
                    {
                        InstallLog.Write("There was an error while retrieving path for backup.", ex);
                        throw ex;
                    }
                    finally
                    {
                        try
                        {
                            dbConn.Close();
                        }
                        catch { }
                    }
                }
            }

            return toReturn;
        }

        /// <summary>
        /// Executa o backup do database fornecido no parâmetro, no local fornecido na variável location.
        /// </summary>
        public static string BackupDatabase(string connstr, string databaseName, string location)
        {
            // The database name is bracket-quoted into the statement, while the target path is
            // sent as a parameter. WITH INIT overwrites existing backup sets in that file. The
            // initial empty string is never returned, because any failure is rethrown after
            // logging. On success, the method returns the same location it was given.
            string toReturn = "";
            string sql = string.Format("BACKUP DATABASE [{0}] TO DISK = @location WITH INIT ", QuoteIdentifier(databaseName));
            using (SqlConnection dbConn = new SqlConnection(connstr))
            {
                using (SqlCommand dbCmd = new SqlCommand())
                {
                    try
                    {
                        dbConn.Open();
                        dbCmd.Connection = dbConn;
                        dbCmd.CommandText = sql;
                        dbCmd.CommandType = CommandType.Text;
                        // The timeout is in seconds, to allow long backups.
                        dbCmd.CommandTimeout = 10000;
                        dbCmd.Parameters.AddWithValue("@location", (object)location ?? DBNull.Value);
                        dbCmd.ExecuteNonQuery();
                        toReturn = location;
                    }
                    catch (Exception ex)
                    {
                        InstallLog.Write("There was an error while trying to backup database " + databaseName + ".", ex);
                        throw ex;
                    }
                    finally
                    {
                        try
                        {
                            dbConn.Close();
                        }
                        catch { }
                    }
                }
            }
            return toReturn;
        }

        /// <summary>
        /// A successful Open counts as online; no query is run. The failure log includes the
        /// connection string with its password replaced by MaskPassword.
        /// </summary>
        public static bool VerifyDatabaseIsOnline(string connstr)
        {
            using (SqlConnection dbConn = new SqlConnection(connstr))
            {
                try
                {
                    dbConn.Open();
                    return true;
                }
                catch (Exception ex)
                {
                    InstallLog.Write(string.Format("Error while trying to connect to sql server using connection string {0}.", MaskPassword(connstr)), ex);
                    return false;
                }
                finally
                {
                    try
                    {
                        dbConn.Close();
                    }
                    catch { }
                }
            }
        }

        /// <summary>
        /// Makes no change to the server; it only retries VerifyDatabaseIsOnline up to 10 times. It
        /// sleeps 700 ms after each failed attempt, including the last one, so a total failure
        /// waits about 7 seconds plus connection timeouts and writes ten log entries.
        /// </summary>
        public static bool TryPutDBOnline(string connstr)
        {
            for (int i = 0; i < 10; i++)
            {
                if (VerifyDatabaseIsOnline(connstr))
                {
                    return true;
                }

                System.Threading.Thread.Sleep(700);
            }

            return false;
        }

        /// <summary>
        /// Returns true only when every file listed by sp_helpfile for the connected database shows
        /// "Unlimited" in the maxsize column (index 5). A database with no listed files also
        /// returns true. Errors are logged and rethrown.
        /// </summary>
        public static bool HasUnlimitedGrowth(string connstr)
        {
            using (SqlConnection dbConn = new SqlConnection(connstr))
            {
                using (SqlCommand dbCmd = new SqlCommand())
                {
                    try
                    {
                        dbConn.Open();
                        dbCmd.CommandType = CommandType.StoredProcedure;
                        dbCmd.CommandText = "sp_helpfile";
                        dbCmd.Connection = dbConn;
                        SqlDataReader dr = dbCmd.ExecuteReader();
                        while (dr.Read())
                        {
                            if (dr.GetString(5).Trim().ToLower() != "unlimited")
                            {
                                // The reader is closed before the early return. The connection
                                // itself is closed in the finally block.
                                dr.Close();
                                return false;
                            }
                        }

                        dr.Close();
                        return true;
                    }
                    catch (Exception ex)
                    {
                        InstallLog.Write("ERROR while trying to get sql server database informations", ex);
                        throw ex;
                    }
                    finally
                    {
                        try
                        {
                            dbConn.Close();
                        }
                        catch { }
                    }
                }
            }
        }

        /// <summary>
        /// Loads the id and password columns of QA_Person into a DataTable. Any failure is
        /// swallowed, so a connection error returns an empty table with no columns, which the
        /// caller must tolerate.
        /// </summary>
        public static DataTable GetUsers(string connStr)
        {
            string sqlCmd = "select Pers_QA_PersonId, pers_password  from QA_Person";
            SqlCommand cmd = new SqlCommand();
            DataTable t = new DataTable();

            using (SqlConnection dbConn = new SqlConnection())
            {
                try
                {
                    cmd.CommandText = sqlCmd;

                    dbConn.ConnectionString = connStr;

                    dbConn.Open();

                    cmd.Connection = dbConn;

                    SqlDataAdapter da = new SqlDataAdapter(cmd);

                    da.Fill(t);
                }
                catch { }
                finally
                {
                    try
                    {
                        dbConn.Close();
                    }
                    catch { }
                }
            }

            return t;
        }

        public static void UpdateUserPassword(int userID, string passwd, string connstr)
        {
            string sql = "update QA_Person set pers_password = @passwd where Pers_QA_PersonId = @userID";
            string sqlEmpty = "update QA_Person set pers_password = NULL where Pers_QA_PersonId = @userID";
            string sqlToRun = null;
            if (passwd == null)
            {
                sqlToRun = sqlEmpty;
            }
            else
            {
                sqlToRun = sql;
            }

            SqlCommand cmd = new SqlCommand(sqlToRun);
            if (passwd != null)
            {
                cmd.Parameters.AddWithValue("@passwd", passwd);
            }
            cmd.Parameters.AddWithValue("@userID", userID);

            ExecuteNonQuery(connstr, cmd);
        }

        /// <summary>
        /// Only doubles ']' and does not add the brackets; callers wrap the result in [ ]. A null
        /// name becomes an empty string.
        /// </summary>
        private static string QuoteIdentifier(string name)
        {
            return name == null ? "" : name.Replace("]", "]]");
        }

        /// <summary>
        /// Rebuilds the connection string with any password replaced, so log entries do not carry
        /// it. The builder may reorder or normalise keywords. A string the builder cannot parse
        /// yields a fixed placeholder, so logging never throws here.
        /// </summary>
        private static string MaskPassword(string connstr)
        {
            try
            {
                SqlConnectionStringBuilder builder = new SqlConnectionStringBuilder(connstr);
                if (!string.IsNullOrEmpty(builder.Password))
                {
                    builder.Password = "*****";
                }
                return builder.ConnectionString;
            }
            catch
            {
                return "(unreadable)";
            }
        }
    }
}
