/*
 * Wizard page that asks for one server name. Load restores the name from the page's INI section,
 * and Next writes the trimmed name before the base class runs ValidateInput. A blank value is
 * therefore saved even though validation then keeps the page open.
 */
using System;
using System.Windows.Forms;

namespace SetupHelper.Forms
{
	/// <summary>
	/// Wizard page that collects the name of the licence server, and keeps it as a page parameter
	/// between visits. The page only records the name; it does not contact the server.
	/// </summary>
	public class FrmLicenseServer : SetupWizardBase
	{
		public const string Para_LicenseServerName = "LicenseServerName";

		private System.ComponentModel.IContainer components = null;
		private System.Windows.Forms.GroupBox groupBox1;
		private System.Windows.Forms.Label lblServerName;
		private System.Windows.Forms.TextBox txtServerName;

		public override string WizardPageId
		{
			get { return Program.WizardPageId.MaxSetLicenseServer.ToString(); }
		}

		public FrmLicenseServer()
		{
			InitializeComponent();
		}

		private void FrmLicenseServer_Load(object sender, EventArgs e)
		{
			// An empty saved value leaves the text box as the designer set it, which is blank.
			if (!String.IsNullOrEmpty(GetPageParameter(Para_LicenseServerName)))
			{
				txtServerName.Text = GetPageParameter(Para_LicenseServerName);
			}
		}

		protected override void OnNext_Clicked(Object sender, EventArgs e)
		{
			// Written before base.OnNext_Clicked validates, so the stored value can be empty.
			WritePageParameter(Para_LicenseServerName, txtServerName.Text.Trim());

			base.OnNext_Clicked(sender, e);
		}

		protected override bool ValidateInput()
		{
			// Trimmed first, so input of only spaces is rejected as blank.
			if (String.IsNullOrEmpty(txtServerName.Text.Trim()))
			{
				MessageBox.Show(String.Format("{0} cannot be blank.", "License server name"), this.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning);
				return false;
			}
			return true;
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
			this.lblServerName = new System.Windows.Forms.Label();
			this.txtServerName = new System.Windows.Forms.TextBox();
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
			this.lblSubTitle.Text = "License server";
			// 
			// panMain
			// 
			this.panMain.Controls.Add(this.groupBox1);
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.txtServerName);
			this.groupBox1.Controls.Add(this.lblServerName);
			this.groupBox1.Location = new System.Drawing.Point(12, 18);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new System.Drawing.Size(494, 54);
			this.groupBox1.TabIndex = 0;
			this.groupBox1.TabStop = false;
			this.groupBox1.Text = "Computer that runs the Valraria license server";
			// 
			// lblServerName
			// 
			this.lblServerName.AutoSize = true;
			this.lblServerName.Location = new System.Drawing.Point(19, 23);
			this.lblServerName.Name = "lblServerName";
			this.lblServerName.Size = new System.Drawing.Size(111, 13);
			this.lblServerName.TabIndex = 0;
			this.lblServerName.Text = "&License server name:";
			// 
			// txtServerName
			// 
			this.txtServerName.Location = new System.Drawing.Point(136, 20);
			this.txtServerName.Name = "txtServerName";
			this.txtServerName.Size = new System.Drawing.Size(277, 21);
			this.txtServerName.TabIndex = 1;
			// 
			// FrmLicenseServer
			// 
			this.AcceptButton = this.btnNext;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.ClientSize = new System.Drawing.Size(516, 417);
			this.Name = "FrmLicenseServer";
			this.ShowInTaskbar = true;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Valraria Components Settings - License server";
			this.TopMost = true;
			this.Load += new System.EventHandler(this.FrmLicenseServer_Load);
			this.panMain.ResumeLayout(false);
			this.panBottom.ResumeLayout(false);
			this.groupBox1.ResumeLayout(false);
			this.groupBox1.PerformLayout();
			this.ResumeLayout(false);

		}
	}
}
