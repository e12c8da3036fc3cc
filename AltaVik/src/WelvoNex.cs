/*
 * Runs a four-page wizard in which the user picks a SQL Server instance, chooses how to log in,
 * and picks or creates a database; it then hands back a connection string. The integer step tracks
 * the page (0 servers, 1 credentials, 2 databases, 3 finish). Next dispatches to Step0–Step2, and
 * each one validates its page, builds the next page control and increments step only on success.
 * Back hides and shows pages and decrements step. The conn_* properties read the live page
 * controls and are joined into BasicConnectionString for server-level work and
 * FullConnectionString for database work. After the form closes, the caller calls
 * CreateConnectionString, which yields data only if the finish page was reached without Cancel.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using AltaVik.SetupFramework.SqlSvr;

namespace AltaVik
{
	public class WelvoNex : System.Windows.Forms.Form
	{
		/// <summary>
		/// Table queried in an existing database before that database is accepted; the constructor
		/// requires it to be non-empty.
		/// </summary>
		private string tableCheck;
		/// <summary>
		/// Optional column list for that query; when it is empty the query selects *.
		/// </summary>
		private string tableFieldCheck;

		/// <summary>
		/// Current page: 0 servers, 1 credentials, 2 databases, 3 finish.
		/// </summary>
		private int step = 0;

		servers serverPage;
		credentials credentialsPage;
		databases databasePage;
		finish finishPage;

		/// <summary>
		/// Set by Step2 to tell whether this wizard created the chosen database; passed on in the
		/// result.
		/// </summary>
		private bool isNewDatabase = false;
		/// <summary>
		/// True when the form was closed with Cancel before the finish page.
		/// </summary>
		private bool cancelled = false;

		#region " Windows Form Designer generated code "
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.PictureBox logo;
		private System.Windows.Forms.Label line;
		private System.Windows.Forms.Button cancel;
		private System.Windows.Forms.Button next;
		private System.Windows.Forms.Button back;

		/// <summary>
		/// Each page is placed 10 pixels right of the logo, level with its top; with the logo at
		/// (12,12) and 140 wide, that gives (162,12).
		/// </summary>
		public WelvoNex(string tableCheck, string tableFieldCheck)
		{
			if (string.IsNullOrEmpty(tableCheck))
				throw new ArgumentException("'tableCheck' cannot be null or empty.");

			//This call is required by the Windows Form Designer.
			InitializeComponent();

			this.tableCheck = tableCheck;
			this.tableFieldCheck = tableFieldCheck;

			// The logo image is read from a resource embedded in the executing assembly.
			this.logo.Image = Image.FromStream(Assembly.GetExecutingAssembly().GetManifestResourceStream("AltaVik.Resources.logo.jpg"));

			this.cancel.Click += new EventHandler(cancel_Click);
			this.back.Click += new EventHandler(back_Click);
			this.next.Click += new EventHandler(next_Click);

			serverPage = new servers();
			serverPage.Location = new System.Drawing.Point(logo.Left + logo.Width + 10, logo.Top);
			this.Controls.Add(serverPage);
		}

		/// <summary>
		/// On step 3 this button reads Finish, so closing there is not a cancellation; on any
		/// earlier page it is.
		/// </summary>
		private void cancel_Click(object sender, EventArgs e)
		{
			this.cancelled = step != 3;
			this.Close();
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			this.logo = new System.Windows.Forms.PictureBox();
			this.line = new System.Windows.Forms.Label();
			this.cancel = new System.Windows.Forms.Button();
			this.next = new System.Windows.Forms.Button();
			this.back = new System.Windows.Forms.Button();
			((System.ComponentModel.ISupportInitialize) (this.logo)).BeginInit();
			this.SuspendLayout();
			//
			//logo
			//
			this.logo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.logo.Location = new System.Drawing.Point(12, 12);
			this.logo.Name = "logo";
			this.logo.Size = new System.Drawing.Size(140, 231);
			this.logo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
			this.logo.TabIndex = 0;
			this.logo.TabStop = false;
			//
			//line
			//
			this.line.BackColor = System.Drawing.SystemColors.ButtonShadow;
			this.line.Location = new System.Drawing.Point(12, 248);
			this.line.Name = "line";
			this.line.Size = new System.Drawing.Size(418, 1);
			this.line.TabIndex = 1;
			//
			//cancel
			//
			this.cancel.Location = new System.Drawing.Point(365, 255);
			this.cancel.Name = "cancel";
			this.cancel.Size = new System.Drawing.Size(65, 26);
			this.cancel.TabIndex = 2;
			this.cancel.Text = "&Cancel";
			this.cancel.UseVisualStyleBackColor = true;
			//
			//next
			//
			this.next.Location = new System.Drawing.Point(294, 255);
			this.next.Name = "next";
			this.next.Size = new System.Drawing.Size(65, 26);
			this.next.TabIndex = 3;
			this.next.Text = "&Next";
			this.next.UseVisualStyleBackColor = true;
			//
			//back
			//
			this.back.Location = new System.Drawing.Point(223, 255);
			this.back.Name = "back";
			this.back.Size = new System.Drawing.Size(65, 26);
			this.back.TabIndex = 4;
			this.back.Text = "&Back";
			this.back.UseVisualStyleBackColor = true;
			this.back.Visible = false;
			//
			//WelvoNex
			//
			this.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(442, 289);
			this.Controls.Add(this.back);
			this.Controls.Add(this.next);
			this.Controls.Add(this.cancel);
			this.Controls.Add(this.line);
			this.Controls.Add(this.logo);
			this.Font = new System.Drawing.Font("Tahoma", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte) (0)));
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			this.MaximizeBox = false;
			this.Name = "WelvoNex";
			this.ShowIcon = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "WelvoNex";
			((System.ComponentModel.ISupportInitialize) (this.logo)).EndInit();
			this.ResumeLayout(false);
		}
		#endregion

		#region " Wizard steps "

		/// <summary>
		/// Accepts the server only if a name is entered and IsValidSQLServerName finds it; then it
		/// shows Back, hides the server page and adds a new credentials page.
		/// </summary>
		private void Step0()
		{
			if (string.IsNullOrEmpty(serverPage.SqlServer))
			{
				MessageBox.Show("Please select an SQL Server instance!", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning);
			}
			else if (!this.IsValidSQLServerName(serverPage.SqlServer))
			{
				MessageBox.Show("SQL Server instance does not exist!", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning);
			}
			else
			{
				this.back.Visible = true;

				serverPage.Visible = false;

				credentialsPage = new credentials();
				credentialsPage.Location = new System.Drawing.Point(logo.Left + logo.Width + 10, logo.Top);
				this.Controls.Add(credentialsPage);

				step++;
			}
		}

		/// <summary>
		/// Username and password are required only when Windows authentication is off. The login is
		/// then tried with BasicConnectionString, and only if that succeeds is a databases page
		/// built with the same string.
		/// </summary>
		private void Step1()
		{
			if (!credentialsPage.IntegratedWindowsAuthentication)
			{
				if (string.IsNullOrEmpty(credentialsPage.SqlUsername) || string.IsNullOrEmpty(credentialsPage.SqlPassword))
				{
					MessageBox.Show("'Username' and 'Password' fields required!", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning);
					return;
				}
			}

			string errors;

			if (!this.IsConnectionValid(this.BasicConnectionString, out errors))
			{
				MessageBox.Show(errors, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
			else
			{
				credentialsPage.Visible = false;
				// A new databases page is built on each success, so going Back and then Next again
				// reloads the database list.
				databasePage = new databases(this.BasicConnectionString);
				databasePage.Location = new System.Drawing.Point(logo.Left + logo.Width + 10, logo.Top);
				this.Controls.Add(databasePage);

				step++;
			}
		}

		/// <summary>
		/// The finish page is shown only if creating or checking the database succeeded; Back and
		/// Next are then hidden and Cancel becomes Finish, so step 3 is final.
		/// </summary>
		private void Step2()
		{
			if (string.IsNullOrEmpty(databasePage.ExistingDatabase) && string.IsNullOrEmpty(databasePage.NewDatabase))
			{
				MessageBox.Show("Please select an SQL database!", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning);
				return;
			}

			if (!string.IsNullOrEmpty(databasePage.NewDatabase))
			{
				if (!this.CreateNewDatabase())
					return;

				this.isNewDatabase = true;
			}
			else
			{
				if (!this.SelectExistingDatabase())
					return;

				this.isNewDatabase = false;
			}

			databasePage.Visible = false;

			finishPage = new finish();
			finishPage.Location = new System.Drawing.Point(logo.Left + logo.Width + 10, logo.Top);
			this.Controls.Add(finishPage);

			this.back.Visible = false;
			this.next.Visible = false;
			this.cancel.Text = "Finish";

			step++;
		}

		/// <summary>
		/// Returns true only after the new database exists and script.sql from the application
		/// folder has run in it. The checks run in order: the script file exists, the name is not
		/// taken, then the database is created. Any failure shows a message and returns false.
		/// </summary>
		private bool CreateNewDatabase()
		{
			if (!File.Exists(Path.Combine(Application.StartupPath, "script.sql")))
			{
				MessageBox.Show("The 'script.sql' file is missing from the application root folder.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
			else if (SqlServerUtil.CheckIfDataBaseExists(this.BasicConnectionString, databasePage.NewDatabase))
			{
				MessageBox.Show("Database already exists! Please choose another name.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
			else if (!SqlServerUtil.CreateDatabase(this.BasicConnectionString, databasePage.NewDatabase))
			{
				MessageBox.Show("Could not create database!", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
			else
			{
				// Declared outside the using blocks so that the finally clause can reach them.
				SqlConnection conn = null;
				StreamReader sr = null;

				try
				{
					using (sr = new StreamReader(Path.Combine(Application.StartupPath, "script.sql")))
					{
						// FullConnectionString ends with Database=<new name>, because
						// conn_Database falls back to NewDatabase, so the script runs inside the
						// new database.
						using (conn = new SqlConnection(this.FullConnectionString))
						{
							using (SqlCommand cmd = new SqlCommand(sr.ReadToEnd(), conn))
							{
								cmd.CommandType = CommandType.Text;
								// Gives the script up to 600 seconds, ten minutes.
								cmd.CommandTimeout = 600;

								conn.Open();
								cmd.ExecuteNonQuery();

								return true;
							}
						}
					}
				}
				catch (Exception ex)
				{
					// A failed script drops the new database so the name can be reused; any error
					// from the drop is ignored so the script's error is still reported.
					try
					{
						SqlServerUtil.DropDatabase(this.BasicConnectionString, databasePage.NewDatabase);
					}
					catch
					{
					}

					MessageBox.Show("Error creating database!\r\n" + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
				finally
				{
					if (conn != null && conn.State == ConnectionState.Open)
					{
						conn.Close();
					}

					if (sr != null)
					{
						sr.Close();
					}
				}
			}
			return false;
		}

		/// <summary>
		/// Accepts an existing database only if a query on tableCheck succeeds there; for
		/// tableCheck Users and an empty tableFieldCheck it runs SELECT * from Users. Any exception
		/// shows a message and returns false.
		/// </summary>
		private bool SelectExistingDatabase()
		{
			using (SqlConnection conn = new SqlConnection(this.FullConnectionString))
			{
				using (SqlCommand cmd = new SqlCommand("SELECT " + ((!string.IsNullOrEmpty(tableFieldCheck)) ? tableFieldCheck : "*") + " from " + tableCheck, conn))
				{
					cmd.CommandType = CommandType.Text;

					try
					{
						conn.Open();
						cmd.ExecuteNonQuery();

						return true;
					}
					catch
					{
						MessageBox.Show("Invalid database! Please choose another.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
					}
					finally
					{
						if (conn.State == ConnectionState.Open)
						{
							conn.Close();
						}
					}
				}
			}
			return false;
		}
		#endregion

		#region " Control events "
		/// <summary>
		/// At step 3 Next is hidden, so no case matches.
		/// </summary>
		private void next_Click(object sender, EventArgs e)
		{
			this.Cursor = Cursors.WaitCursor;

			switch (step)
			{
				case 0: this.Step0(); break;
				case 1: this.Step1(); break;
				case 2: this.Step2(); break;
			}

			this.Cursor = Cursors.Arrow;
		}

		/// <summary>
		/// Back is visible only on steps 1 and 2. The page being left is hidden, not disposed, so
		/// the earlier page reappears with its entries intact.
		/// </summary>
		private void back_Click(object sender, EventArgs e)
		{
			switch (step)
			{
				case 1:
					this.back.Visible = false;
					credentialsPage.Visible = false;
					serverPage.Visible = true;
					break;

				case 2:
					databasePage.Visible = false;
					credentialsPage.Visible = true;
					break;
			}

			step--;
		}
		#endregion

		#region " Connection string properties "

		/// <summary>
		/// Each conn_* property yields one key=value; fragment, or an empty string when its page
		/// does not exist yet or its value is empty, so the joins below leave absent parts out.
		/// </summary>
		private string conn_DataSource
		{
			get
			{
				if (serverPage != null && !string.IsNullOrEmpty(serverPage.SqlServer))
				{
					return "Data Source=" + serverPage.SqlServer + ";";
				}

				return "";
			}
		}

		private string conn_UserID
		{
			get
			{
				if (credentialsPage != null && !string.IsNullOrEmpty(credentialsPage.SqlUsername))
				{
					return "User ID=" + credentialsPage.SqlUsername + ";";
				}

				return "";
			}
		}

		private string conn_Password
		{
			get
			{
				if (credentialsPage != null && !string.IsNullOrEmpty(credentialsPage.SqlPassword))
				{
					// Quoting the password and doubling its quotes keeps ; or ' inside one value:
					// a'b becomes Password='a''b';.
					return "Password='" + credentialsPage.SqlPassword.Replace("'", "''") + "';";
				}

				return "";
			}
		}

		private string conn_Database
		{
			get
			{
				if (databasePage != null)
				{
					// ExistingDatabase wins if both are set.
					if (!string.IsNullOrEmpty(databasePage.ExistingDatabase) || !string.IsNullOrEmpty(databasePage.NewDatabase))
					{
						if (!string.IsNullOrEmpty(databasePage.ExistingDatabase))
						{
							return "Database=" + databasePage.ExistingDatabase + ";";
						}
						else
						{
							return "Database=" + databasePage.NewDatabase + ";";
						}
					}
				}

				return "";
			}
		}

		private string conn_IntegratedWinAuth
		{
			get
			{
				if (credentialsPage != null && credentialsPage.IntegratedWindowsAuthentication)
				{
					return "Integrated Security=SSPI;";
				}

				return "";
			}
		}

		/// <summary>
		/// Used before a database is chosen: to test the login and to list, create or drop
		/// databases.
		/// </summary>
		private string BasicConnectionString
		{
			get
			{
				return this.conn_DataSource + this.conn_IntegratedWinAuth + this.conn_UserID + this.conn_Password;
			}
		}

		/// <summary>
		/// With server SRV, user u, password x and database Shop this gives Data Source=SRV;User
		/// ID=u;Password='x';Database=Shop;.
		/// </summary>
		private string FullConnectionString
		{
			get
			{
				return this.conn_DataSource + this.conn_IntegratedWinAuth + this.conn_UserID + this.conn_Password + this.conn_Database;
			}
		}

		/// <summary>
		/// Returns true if opening the connection and querying master's syslogins both succeed;
		/// otherwise it returns false with the exception message in errors.
		/// </summary>
		private bool IsConnectionValid(string connectionString, out string errors)
		{
			errors = null;

			using (SqlConnection conn = new SqlConnection(connectionString))
			{
				using (SqlCommand cmd = new SqlCommand("use master select * from syslogins", conn))
				{
					cmd.CommandType = CommandType.Text;

					try
					{
						conn.Open();
						cmd.ExecuteNonQuery();

						return true;
					}
					catch(Exception ex)
					{
						errors = ex.Message;
						return false;
					}
					finally
					{
						if (conn.State == ConnectionState.Open)
						{
							conn.Close();
						}
					}
				}
			}
		}

		#endregion

		/// <summary>
		/// Enumerates the servers again on each call and compares without regard to case, so myhost
		/// matches MYHOST; a typed name that is not listed is rejected.
		/// </summary>
		private bool IsValidSQLServerName(string name)
		{
			ArrayList sqlServers = SqlServerUtil.GetSqlServerNames();

			foreach (string s in sqlServers)
			{
				if (s.ToLower() == name.ToLower())
				{
					return true;
				}
			}

			return false;
		}

		/// <summary>
		/// Returns null unless step 3 was reached and Cancel was not pressed before it.
		/// </summary>
		public SqlConnectionData CreateConnectionString()
		{
			if (this.cancelled || this.step != 3)
				return null;

			return new SqlConnectionData(this.FullConnectionString, this.isNewDatabase);
		}
	}
}
