/*
 * Wizard page built on SetupWizardBase. Load restores saved values, and Next writes both trimmed
 * fields before letting the base class validate and close. ValidateInput reports only the first
 * blank field it finds.
 */
using System;
using System.Windows.Forms;

namespace SetupHelper.Forms
{
	/// <summary>
	/// Wizard page that collects the name and port of the web site the install will use, and
	/// keeps them as page parameters between visits.
	/// </summary>
	public class FrmWebsiteInfo : SetupWizardBase
	{
		public const string Para_WebsiteName = "WebsiteName";
		public const string Para_WebsitePort = "WebsitePort";

		private System.ComponentModel.IContainer components = null;
		private System.Windows.Forms.GroupBox groupBox1;
		private System.Windows.Forms.Label lblSiteName;
		private System.Windows.Forms.TextBox txtSiteName;
		private System.Windows.Forms.Label lblPort;
		private System.Windows.Forms.TextBox txtPort;

		public override string WizardPageId
		{
			get { return Program.WizardPageId.MaxSelectWebsite.ToString(); }
		}

		public FrmWebsiteInfo()
		{
			InitializeComponent();
		}

		private void FrmWebsiteInfo_Load(object sender, EventArgs e)
		{
			// Saved values are restored only when a site name was saved. Otherwise the designer
			// defaults stay.
			if (!String.IsNullOrEmpty(GetPageParameter(Para_WebsiteName)))
			{
				txtSiteName.Text = GetPageParameter(Para_WebsiteName);
				// The port is restored together with the name even when it was saved empty. In
				// that case the box shows blank instead of the designer's 80.
				txtPort.Text = GetPageParameter(Para_WebsitePort);
			}
		}

		protected override void OnNext_Clicked(Object sender, EventArgs e)
		{
			// Both fields are written before validation, so blank values reach the INI file too.
			WritePageParameter(Para_WebsiteName, txtSiteName.Text.Trim());
			WritePageParameter(Para_WebsitePort, txtPort.Text.Trim());

			base.OnNext_Clicked(sender, e);
		}

		protected override bool ValidateInput()
		{
			String errText = null;
			// The name is checked first, so when both fields are blank only the site name message
			// appears. Port text such as "abc" passes, because only blankness is tested.
			if (String.IsNullOrEmpty(txtSiteName.Text.Trim()))
			{
				errText = String.Format("{0} cannot be blank.", "Web site name");
			}
			else if (String.IsNullOrEmpty(txtPort.Text.Trim()))
			{
				errText = String.Format("{0} cannot be blank.", "Port");
			}

			if (errText != null)
			{
				MessageBox.Show(errText, this.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning);
			}
			// False makes the base OnNext_Clicked return before it records Next and closes the
			// page.
			return errText == null;
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.lblSiteName = new System.Windows.Forms.Label();
			this.txtSiteName = new System.Windows.Forms.TextBox();
			this.lblPort = new System.Windows.Forms.Label();
			this.txtPort = new System.Windows.Forms.TextBox();
			this.panMain.SuspendLayout();
			this.panBottom.SuspendLayout();
			this.groupBox1.SuspendLayout();
			this.SuspendLayout();
			// 
			// btnBack
			// 
			this.btnBack.TabIndex = 0;
			// 
			// btnNext
			// 
			this.btnNext.TabIndex = 1;
			// 
			// lblTitle
			// 
			this.lblTitle.TabIndex = 0;
			this.lblTitle.Text = "Valraria Components Settings";
			// 
			// lblSubTitle
			// 
			this.lblSubTitle.TabIndex = 1;
			this.lblSubTitle.Text = "Web site name and port";
			// 
			// panMain
			// 
			this.panMain.Controls.Add(this.groupBox1);
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.txtPort);
			this.groupBox1.Controls.Add(this.lblPort);
			this.groupBox1.Controls.Add(this.txtSiteName);
			this.groupBox1.Controls.Add(this.lblSiteName);
			this.groupBox1.Location = new System.Drawing.Point(12, 18);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new System.Drawing.Size(494, 80);
			this.groupBox1.TabIndex = 0;
			this.groupBox1.TabStop = false;
			this.groupBox1.Text = "Web site of the Valraria web applications";
			// 
			// lblSiteName
			// 
			this.lblSiteName.AutoSize = true;
			this.lblSiteName.Location = new System.Drawing.Point(40, 23);
			this.lblSiteName.Name = "lblSiteName";
			this.lblSiteName.Size = new System.Drawing.Size(90, 13);
			this.lblSiteName.TabIndex = 0;
			this.lblSiteName.Text = "&Web site name:";
			// 
			// txtSiteName
			// 
			this.txtSiteName.Location = new System.Drawing.Point(136, 20);
			this.txtSiteName.Name = "txtSiteName";
			this.txtSiteName.Size = new System.Drawing.Size(277, 21);
			this.txtSiteName.TabIndex = 1;
			this.txtSiteName.Text = "Default Web Site";
			// 
			// lblPort
			// 
			this.lblPort.AutoSize = true;
			this.lblPort.Location = new System.Drawing.Point(99, 50);
			this.lblPort.Name = "lblPort";
			this.lblPort.Size = new System.Drawing.Size(31, 13);
			this.lblPort.TabIndex = 2;
			this.lblPort.Text = "&Port:";
			// 
			// txtPort
			// 
			this.txtPort.Location = new System.Drawing.Point(136, 47);
			this.txtPort.Name = "txtPort";
			this.txtPort.Size = new System.Drawing.Size(80, 21);
			this.txtPort.TabIndex = 3;
			this.txtPort.Text = "80";
			// 
			// FrmWebsiteInfo
			// 
			this.AcceptButton = this.btnNext;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.ClientSize = new System.Drawing.Size(516, 417);
			this.Name = "FrmWebsiteInfo";
			this.ShowInTaskbar = true;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Valraria Components Settings - Web site";
			this.TopMost = true;
			this.Load += new System.EventHandler(this.FrmWebsiteInfo_Load);
			this.panMain.ResumeLayout(false);
			this.panBottom.ResumeLayout(false);
			this.groupBox1.ResumeLayout(false);
			this.groupBox1.PerformLayout();
			this.ResumeLayout(false);

		}
	}
}
