// Stand-in for osql.exe, the SQL Server command-line tool that is not on this machine. The setup
// framework's ScriptElement.Run starts it from <setup folder>/database/tool/ with the switches
// -b -S server -d database (-Q "query" | -i file) (-U user -P password | -E).
// It runs the query, or the script file split into batches at lines holding only GO, against the
// server through System.Data.SqlClient and prints results and messages to stdout as osql does.
// Exit codes as osql: 1 when it cannot connect; with -b, 1 (and stop) on an error of severity 11
// or more; otherwise 0.
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.IO;
using System.Text;
using System.Text.RegularExpressions;

namespace OsqlStandIn
{
	static class Osql
	{
		static int Main(string[] args)
		{
			Dictionary<char, string> opts = new Dictionary<char, string>();
			bool exitOnError = false, trusted = false;
			for (int i = 0; i < args.Length; i++)
			{
				string a = args[i];
				if (a.Length < 2 || (a[0] != '-' && a[0] != '/'))
					continue;
				char c = a[1];
				if (c == 'b') { exitOnError = true; continue; }
				if (c == 'E') { trusted = true; continue; }
				// A value follows the switch directly (-Sserver) or as the next argument (-S server).
				string value = a.Length > 2 ? a.Substring(2) : (i + 1 < args.Length ? args[++i] : "");
				opts[c] = value;
			}

			SqlConnectionStringBuilder csb = new SqlConnectionStringBuilder();
			csb.DataSource = Get(opts, 'S', "(local)");
			if (opts.ContainsKey('d'))
				csb.InitialCatalog = opts['d'];
			if (trusted || !opts.ContainsKey('U'))
				csb.IntegratedSecurity = true;
			else
			{
				csb.UserID = opts['U'];
				csb.Password = Get(opts, 'P', Environment.GetEnvironmentVariable("OSQLPASSWORD") ?? "");
			}

			List<string> batches = new List<string>();
			if (opts.ContainsKey('Q'))
				batches.Add(opts['Q']);
			else if (opts.ContainsKey('i'))
				batches = SplitBatches(File.ReadAllText(opts['i']));
			else
				batches = SplitBatches(Console.In.ReadToEnd());

			SqlConnection conn = new SqlConnection(csb.ConnectionString);
			conn.InfoMessage += delegate(object s, SqlInfoMessageEventArgs e) { Console.WriteLine(e.Message); };
			try
			{
				conn.Open();
			}
			catch (SqlException ex)
			{
				Print(ex);
				return 1;
			}
			catch (Exception ex)
			{
				Console.WriteLine(ex.Message);
				return 1;
			}

			using (conn)
			{
				foreach (string batch in batches)
				{
					if (batch.Trim().Length == 0)
						continue;
					try
					{
						Run(conn, batch);
					}
					catch (SqlException ex)
					{
						Print(ex);
						if (exitOnError && ex.Class >= 11)
							return 1;
					}
				}
			}
			return 0;
		}

		static string Get(Dictionary<char, string> opts, char c, string def)
		{
			string v;
			return opts.TryGetValue(c, out v) ? v : def;
		}

		// GO on a line of its own ends a batch; the end of the input is an implied GO.
		static List<string> SplitBatches(string script)
		{
			List<string> batches = new List<string>();
			StringBuilder current = new StringBuilder();
			foreach (string line in script.Replace("\r\n", "\n").Split('\n'))
			{
				if (Regex.IsMatch(line, @"^\s*GO\s*$", RegexOptions.IgnoreCase))
				{
					batches.Add(current.ToString());
					current.Length = 0;
				}
				else
					current.Append(line).Append('\n');
			}
			batches.Add(current.ToString());
			return batches;
		}

		static void Run(SqlConnection conn, string batch)
		{
			using (SqlCommand cmd = new SqlCommand(batch, conn))
			{
				cmd.CommandTimeout = 0;
				using (SqlDataReader dr = cmd.ExecuteReader())
				{
					do
					{
						if (dr.FieldCount == 0)
							continue;
						string[] names = new string[dr.FieldCount];
						for (int i = 0; i < dr.FieldCount; i++)
							names[i] = dr.GetName(i);
						Console.WriteLine(" " + string.Join(" ", names));
						int rows = 0;
						while (dr.Read())
						{
							string[] values = new string[dr.FieldCount];
							for (int i = 0; i < dr.FieldCount; i++)
								values[i] = dr.IsDBNull(i) ? "NULL" : Convert.ToString(dr.GetValue(i));
							Console.WriteLine(" " + string.Join(" ", values));
							rows++;
						}
						Console.WriteLine("\n({0} row{1} affected)", rows, rows == 1 ? "" : "s");
					} while (dr.NextResult());
					if (dr.RecordsAffected >= 0)
						Console.WriteLine("({0} row{1} affected)", dr.RecordsAffected, dr.RecordsAffected == 1 ? "" : "s");
				}
			}
		}

		static void Print(SqlException ex)
		{
			foreach (SqlError e in ex.Errors)
				Console.WriteLine("Msg {0}, Level {1}, State {2}, Server {3}, Line {4}\n{5}",
					e.Number, e.Class, e.State, e.Server, e.LineNumber, e.Message);
		}
	}
}
