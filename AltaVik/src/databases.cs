/*
 * Lets the user pick an existing database on the chosen server or type a name for a new one. The
 * list is filled once, when the page is built with the server-level connection string. WelvoNex
 * reads the choice through ExistingDatabase and NewDatabase, and at most one of them is non-null
 * because each depends on its own radio button.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using AltaVik.SetupFramework.SqlSvr;

namespace AltaVik
{
	public class databases : System.Windows.Forms.UserControl
	{
		#region " Windows Form Designer generated code "
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.Label title;
		private System.Windows.Forms.Label line;
		private System.Windows.Forms.RadioButton existingDatabasesTitle;
		private System.Windows.Forms.ComboBox existingDatabases;
		private System.Windows.Forms.RadioButton createDatabaseTitle;
		private System.Windows.Forms.TextBox createDatabase;

		/// <summary>
		/// Binds the list to GetSqlServerDatabases and selects the first entry. If loading throws,
		/// the error is shown and the page still appears with an empty list.
		/// </summary>
		public databases(string connectionString)
		{

			//This call is required by the Windows Form Designer.
			InitializeComponent();

			try
			{
				existingDatabases.DataSource = SqlServerUtil.GetSqlServerDatabases(connectionString);

				if (existingDatabases.Items.Count > 0)
				{
					existingDatabases.SelectedIndex = 0;
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}

			createDatabaseTitle.CheckedChanged += new EventHandler(createDatabaseTitle_CheckedChanged);
		}

		/// <summary>
		/// Enables only the input that belongs to the checked radio button; the create box starts
		/// disabled to match the default choice.
		/// </summary>
		private void createDatabaseTitle_CheckedChanged(object sender, EventArgs e)
		{
			existingDatabases.Enabled = !createDatabaseTitle.Checked;
			createDatabase.Enabled = createDatabaseTitle.Checked;
		}

		/// <summary>
		/// Null when the create option is checked or nothing is selected.
		/// </summary>
		public string ExistingDatabase
		{
			get
			{
				if (this.existingDatabasesTitle.Checked && this.existingDatabases.SelectedIndex >= 0)
				{
					return existingDatabases.SelectedItem.ToString();
				}

				return null;
			}
		}

		/// <summary>
		/// Null when the existing option is checked or the name box is empty; otherwise the text is
		/// returned as typed.
		/// </summary>
		public string NewDatabase
		{
			get
			{
				if (this.createDatabaseTitle.Checked && this.createDatabase.Text.Length > 0)
				{
					return this.createDatabase.Text;
				}

				return null;
			}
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
			this.title = new System.Windows.Forms.Label();
			this.line = new System.Windows.Forms.Label();
			this.existingDatabasesTitle = new System.Windows.Forms.RadioButton();
			this.existingDatabases = new System.Windows.Forms.ComboBox();
			this.createDatabaseTitle = new System.Windows.Forms.RadioButton();
			this.createDatabase = new System.Windows.Forms.TextBox();
			this.SuspendLayout();
			//
			//title
			//
			this.title.Location = new System.Drawing.Point(3, 9);
			this.title.Name = "title";
			this.title.Size = new System.Drawing.Size(217, 28);
			this.title.TabIndex = 0;
			this.title.Text = "Which SQL database would you like to connect to ?";
			//
			//line
			//
			this.line.BackColor = System.Drawing.SystemColors.ButtonShadow;
			this.line.Location = new System.Drawing.Point(3, 40);
			this.line.Name = "line";
			this.line.Size = new System.Drawing.Size(255, 1);
			this.line.TabIndex = 1;
			//
			//existingDatabasesTitle
			//
			this.existingDatabasesTitle.AutoSize = true;
			this.existingDatabasesTitle.Checked = true;
			this.existingDatabasesTitle.Location = new System.Drawing.Point(19, 43);
			this.existingDatabasesTitle.Name = "existingDatabasesTitle";
			this.existingDatabasesTitle.Size = new System.Drawing.Size(203, 17);
			this.existingDatabasesTitle.TabIndex = 2;
			this.existingDatabasesTitle.TabStop = true;
			this.existingDatabasesTitle.Text = "Connect to an existing SQL database";
			this.existingDatabasesTitle.UseVisualStyleBackColor = true;
			//
			//existingDatabases
			//
			this.existingDatabases.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.existingDatabases.FormattingEnabled = true;
			this.existingDatabases.Location = new System.Drawing.Point(19, 66);
			this.existingDatabases.Name = "existingDatabases";
			this.existingDatabases.Size = new System.Drawing.Size(218, 21);
			this.existingDatabases.TabIndex = 3;
			//
			//createDatabaseTitle
			//
			this.createDatabaseTitle.AutoSize = true;
			this.createDatabaseTitle.Location = new System.Drawing.Point(19, 106);
			this.createDatabaseTitle.Name = "createDatabaseTitle";
			this.createDatabaseTitle.Size = new System.Drawing.Size(222, 17);
			this.createDatabaseTitle.TabIndex = 4;
			this.createDatabaseTitle.Text = "Create a new database and connect to it";
			this.createDatabaseTitle.UseVisualStyleBackColor = true;
			//
			//createDatabase
			//
			this.createDatabase.Enabled = false;
			this.createDatabase.Location = new System.Drawing.Point(19, 129);
			this.createDatabase.Name = "createDatabase";
			this.createDatabase.Size = new System.Drawing.Size(218, 21);
			this.createDatabase.TabIndex = 5;
			//
			//databases
			//
			this.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.createDatabase);
			this.Controls.Add(this.createDatabaseTitle);
			this.Controls.Add(this.existingDatabases);
			this.Controls.Add(this.existingDatabasesTitle);
			this.Controls.Add(this.line);
			this.Controls.Add(this.title);
			this.Font = new System.Drawing.Font("Tahoma", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte) (0)));
			this.Name = "databases";
			this.Size = new System.Drawing.Size(261, 168);
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion
	}
}
