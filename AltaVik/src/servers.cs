/*
 * Lets the user pick or type a SQL Server instance name, which WelvoNex reads through SqlServer
 * and checks in Step0.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using AltaVik.SetupFramework.SqlSvr;

namespace AltaVik
{
	public class servers : System.Windows.Forms.UserControl
	{
		#region " Windows Form Designer generated code "
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.Label title;
		private System.Windows.Forms.Label line;
		private System.Windows.Forms.Label question;
		private System.Windows.Forms.ComboBox sqlServers;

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
			this.question = new System.Windows.Forms.Label();
			this.sqlServers = new System.Windows.Forms.ComboBox();
			this.SuspendLayout();
			//
			//title
			//
			this.title.Location = new System.Drawing.Point(3, 13);
			this.title.Name = "title";
			this.title.Size = new System.Drawing.Size(280, 32);
			this.title.TabIndex = 0;
			this.title.Text = "This wizard will help you create an SQL Server connection";
			//
			//line
			//
			this.line.BackColor = System.Drawing.SystemColors.ControlDark;
			this.line.Location = new System.Drawing.Point(3, 46);
			this.line.Name = "line";
			this.line.Size = new System.Drawing.Size(240, 1);
			this.line.TabIndex = 1;
			//
			//question
			//
			this.question.AutoSize = true;
			this.question.Location = new System.Drawing.Point(3, 53);
			this.question.Name = "question";
			this.question.Size = new System.Drawing.Size(238, 13);
			this.question.TabIndex = 2;
			this.question.Text = "Which SQL Server would you like to connect to ?";
			//
			//sqlServers
			//
			this.sqlServers.FormattingEnabled = true;
			this.sqlServers.Location = new System.Drawing.Point(6, 71);
			this.sqlServers.Name = "sqlServers";
			this.sqlServers.Size = new System.Drawing.Size(238, 21);
			this.sqlServers.TabIndex = 3;
			//
			//servers
			//
			this.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.sqlServers);
			this.Controls.Add(this.question);
			this.Controls.Add(this.line);
			this.Controls.Add(this.title);
			this.Font = new System.Drawing.Font("Tahoma", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte) (0)));
			this.Name = "servers";
			this.Size = new System.Drawing.Size(261, 107);
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion

		public servers()
		{

			//This call is required by the Windows Form Designer.
			InitializeComponent();

			sqlServers.DropDown += new EventHandler(sqlServers_DropDown);
		}

		/// <summary>
		/// The list is filled again on every drop-down while the parent shows a wait cursor, so the
		/// control must already be in a parent, as WelvoNex's constructor ensures. On error the
		/// message is shown and the old list stays.
		/// </summary>
		private void sqlServers_DropDown(object sender, EventArgs e)
		{
			this.Parent.Cursor = Cursors.WaitCursor;

			try
			{
				sqlServers.DataSource = SqlServerUtil.GetSqlServerNames();
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
			finally
			{
				this.Parent.Cursor = Cursors.Arrow;
			}
		}

		/// <summary>
		/// Returns the box text, not the selected item, so a typed name also counts.
		/// </summary>
		public string SqlServer
		{
			get
			{
				return sqlServers.Text;
			}
		}
	}
}
