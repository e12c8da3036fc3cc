/*
 * Collects the login for the wizard: Windows or SQL Server authentication, plus a username and
 * password that WelvoNex reads through three read-only properties. The username and password
 * controls are enabled only while SQL Server authentication is checked, and it is checked by
 * default.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace AltaVik
{
	public class credentials : System.Windows.Forms.UserControl
	{
		#region " Windows Form Designer generated code "
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.Label title;
		private System.Windows.Forms.Label line;
		private System.Windows.Forms.RadioButton winAuth;
		private System.Windows.Forms.RadioButton sqlAuth;
		private System.Windows.Forms.Label sqlUsernameTitle;
		private System.Windows.Forms.Label sqlPasswordTitle;
		private System.Windows.Forms.TextBox sqlUsername;
		private System.Windows.Forms.TextBox sqlPassword;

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
			this.winAuth = new System.Windows.Forms.RadioButton();
			this.sqlAuth = new System.Windows.Forms.RadioButton();
			this.sqlUsernameTitle = new System.Windows.Forms.Label();
			this.sqlPasswordTitle = new System.Windows.Forms.Label();
			this.sqlUsername = new System.Windows.Forms.TextBox();
			this.sqlPassword = new System.Windows.Forms.TextBox();
			this.SuspendLayout();
			//
			//title
			//
			this.title.Location = new System.Drawing.Point(3, 9);
			this.title.Name = "title";
			this.title.Size = new System.Drawing.Size(255, 34);
			this.title.TabIndex = 0;
			this.title.Text = "How should SQL Server verify the authenticity of the login ID ?";
			//
			//line
			//
			this.line.BackColor = System.Drawing.SystemColors.ControlDark;
			this.line.Location = new System.Drawing.Point(3, 43);
			this.line.Name = "line";
			this.line.Size = new System.Drawing.Size(255, 1);
			this.line.TabIndex = 1;
			//
			//winAuth
			//
			this.winAuth.AutoSize = true;
			this.winAuth.Location = new System.Drawing.Point(18, 59);
			this.winAuth.Name = "winAuth";
			this.winAuth.Size = new System.Drawing.Size(218, 17);
			this.winAuth.TabIndex = 2;
			this.winAuth.Text = "With integrated Windows authentication";
			this.winAuth.UseVisualStyleBackColor = true;
			//
			//sqlAuth
			//
			this.sqlAuth.AutoSize = true;
			this.sqlAuth.Checked = true;
			this.sqlAuth.Location = new System.Drawing.Point(18, 82);
			this.sqlAuth.Name = "sqlAuth";
			this.sqlAuth.Size = new System.Drawing.Size(176, 17);
			this.sqlAuth.TabIndex = 3;
			this.sqlAuth.TabStop = true;
			this.sqlAuth.Text = "With SQL Server authentication";
			this.sqlAuth.UseVisualStyleBackColor = true;
			//
			//sqlUsernameTitle
			//
			this.sqlUsernameTitle.AutoSize = true;
			this.sqlUsernameTitle.Location = new System.Drawing.Point(26, 114);
			this.sqlUsernameTitle.Name = "sqlUsernameTitle";
			this.sqlUsernameTitle.Size = new System.Drawing.Size(55, 13);
			this.sqlUsernameTitle.TabIndex = 4;
			this.sqlUsernameTitle.Text = "Username";
			//
			//sqlPasswordTitle
			//
			this.sqlPasswordTitle.AutoSize = true;
			this.sqlPasswordTitle.Location = new System.Drawing.Point(26, 137);
			this.sqlPasswordTitle.Name = "sqlPasswordTitle";
			this.sqlPasswordTitle.Size = new System.Drawing.Size(53, 13);
			this.sqlPasswordTitle.TabIndex = 5;
			this.sqlPasswordTitle.Text = "Password";
			//
			//sqlUsername
			//
			this.sqlUsername.Location = new System.Drawing.Point(87, 111);
			this.sqlUsername.Name = "sqlUsername";
			this.sqlUsername.Size = new System.Drawing.Size(145, 21);
			this.sqlUsername.TabIndex = 6;
			//
			//sqlPassword
			//
			this.sqlPassword.Location = new System.Drawing.Point(87, 134);
			this.sqlPassword.Name = "sqlPassword";
			this.sqlPassword.Size = new System.Drawing.Size(145, 21);
			this.sqlPassword.TabIndex = 7;
			this.sqlPassword.UseSystemPasswordChar = true;
			//
			//credentials
			//
			this.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.sqlPassword);
			this.Controls.Add(this.sqlUsername);
			this.Controls.Add(this.sqlPasswordTitle);
			this.Controls.Add(this.sqlUsernameTitle);
			this.Controls.Add(this.sqlAuth);
			this.Controls.Add(this.winAuth);
			this.Controls.Add(this.line);
			this.Controls.Add(this.title);
			this.Font = new System.Drawing.Font("Tahoma", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte) (0)));
			this.Name = "credentials";
			this.Size = new System.Drawing.Size(261, 164);
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion

		public credentials()
		{

			//This call is required by the Windows Form Designer.
			InitializeComponent();

			this.sqlAuth.CheckedChanged += new EventHandler(sqlAuth_CheckedChanged);
		}

		/// <summary>
		/// Both radio buttons sit in this control, so checking Windows authentication unchecks
		/// sqlAuth, which raises this handler and disables the login fields.
		/// </summary>
		private void sqlAuth_CheckedChanged(object sender, EventArgs e)
		{
			this.sqlPassword.Enabled = this.sqlPasswordTitle.Enabled = this.sqlUsername.Enabled = this.sqlUsernameTitle.Enabled = this.sqlAuth.Checked;
		}

		public bool IntegratedWindowsAuthentication
		{
			get
			{
				return winAuth.Checked;
			}
		}

		/// <summary>
		/// Returns the text even when the box is disabled.
		/// </summary>
		public string SqlUsername
		{
			get
			{
				return this.sqlUsername.Text;
			}
		}

		public string SqlPassword
		{
			get
			{
				return this.sqlPassword.Text;
			}
		}
	}
}
