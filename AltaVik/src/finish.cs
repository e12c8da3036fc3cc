/*
 * Shows the wizard's closing thank-you message and takes no input; WelvoNex shows it at step 3,
 * where Cancel is relabelled Finish.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace AltaVik
{
	public class finish : System.Windows.Forms.UserControl
	{
		#region " Windows Form Designer generated code "
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.Label title;
		private System.Windows.Forms.Label line;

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
			this.SuspendLayout();
			//
			//title
			//
			this.title.Font = new System.Drawing.Font("Tahoma", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte) (0)));
			this.title.Location = new System.Drawing.Point(3, 12);
			this.title.Name = "title";
			this.title.Size = new System.Drawing.Size(261, 52);
			this.title.TabIndex = 0;
			this.title.Text = "Thank you for completing the SQL Server connection string creation wizard! \r\nTo " +
				"complete the process, please press finish.";
			//
			//line
			//
			this.line.BackColor = System.Drawing.SystemColors.ControlDark;
			this.line.Location = new System.Drawing.Point(3, 64);
			this.line.Name = "line";
			this.line.Size = new System.Drawing.Size(245, 1);
			this.line.TabIndex = 1;
			//
			//finish
			//
			this.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.line);
			this.Controls.Add(this.title);
			this.Font = new System.Drawing.Font("Tahoma", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte) (0)));
			this.Name = "finish";
			this.Size = new System.Drawing.Size(280, 77);
			this.ResumeLayout(false);
		}
		#endregion

		public finish()
		{

			//This call is required by the Windows Form Designer.
			InitializeComponent();

		}
	}
}
