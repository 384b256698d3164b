/*
 * Wizard page built on SetupWizardBase. Load restores the saved mode and server name from the
 * page's INI section, and the radio buttons enable the name box only for an existing server. Next
 * stores both values and then hands control to the base class, which validates and closes only
 * when validation passes. The values are therefore written even when validation keeps the page
 * open.
 */
using System;
using System.Windows.Forms;

namespace SetupHelper.Forms
{
	/// <summary>
	/// Wizard page that chooses between installing the bundled database server
	/// (ActionMode.Install) and using an existing one (ActionMode.NotInstall) with its name, and
	/// keeps the choice as page parameters between visits.
	/// </summary>
	public class FrmDbServerOption : SetupWizardBase
	{
		public const string Para_ActionMode = "ActionMode";
		public const string Para_DbServerName = "DbServerName";

		private System.ComponentModel.IContainer components = null;
		private System.Windows.Forms.GroupBox groupBox1;
		private System.Windows.Forms.RadioButton rbInstall;
		private System.Windows.Forms.RadioButton rbExisting;
		private System.Windows.Forms.Label lblServerName;
		private System.Windows.Forms.TextBox txtServerName;

		public override string WizardPageId
		{
			get { return Program.WizardPageId.MaxSelectDbOption.ToString(); }
		}

		public FrmDbServerOption()
		{
			InitializeComponent();
		}

		private void FrmDbServerOption_Load(object sender, EventArgs e)
		{
			// The server name is kept whichever option was saved, so it is there again when the
			// user switches back to an existing server.
			if (GetPageParameter(Para_ActionMode) == ActionMode.NotInstall.ToString())
			{
				// Only a saved NotInstall checks this button. Any other saved value, including an
				// empty one, leaves the designer default Install.
				rbExisting.Checked = true;
			}
			txtServerName.Text = GetPageParameter(Para_DbServerName);
			// Called directly because setting Checked to the value it already has raises no
			// CheckedChanged. In the Install case nothing else would set the enabled state.
			rbOption_CheckedChanged(null, null);
		}

		private void rbOption_CheckedChanged(object sender, EventArgs e)
		{
			// Both radio buttons call this on every switch, so it runs twice. The result depends
			// only on rbExisting.
			lblServerName.Enabled = txtServerName.Enabled = rbExisting.Checked;
		}

		protected override void OnNext_Clicked(Object sender, EventArgs e)
		{
			// Stored as the enum name, which is the string that Load compares against.
			WritePageParameter(Para_ActionMode, (rbExisting.Checked ? ActionMode.NotInstall : ActionMode.Install).ToString());
			WritePageParameter(Para_DbServerName, txtServerName.Text.Trim());

			base.OnNext_Clicked(sender, e);
		}

		/// <summary>
		/// The server name is needed only for an existing server.
		/// </summary>
		protected override bool ValidateInput()
		{
			// The text is trimmed first, so a name of only spaces counts as blank.
			if (rbExisting.Checked && String.IsNullOrEmpty(txtServerName.Text.Trim()))
			{
				MessageBox.Show(String.Format("{0} cannot be blank.", "Database server name"), this.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning);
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
			this.rbInstall = new System.Windows.Forms.RadioButton();
			this.rbExisting = new System.Windows.Forms.RadioButton();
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
			this.lblSubTitle.Text = "Database server";
			// 
			// panMain
			// 
			this.panMain.Controls.Add(this.groupBox1);
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.txtServerName);
			this.groupBox1.Controls.Add(this.lblServerName);
			this.groupBox1.Controls.Add(this.rbExisting);
			this.groupBox1.Controls.Add(this.rbInstall);
			this.groupBox1.Location = new System.Drawing.Point(12, 18);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new System.Drawing.Size(494, 106);
			this.groupBox1.TabIndex = 0;
			this.groupBox1.TabStop = false;
			this.groupBox1.Text = "Database server of the Valraria data";
			// 
			// rbInstall
			// 
			this.rbInstall.AutoSize = true;
			this.rbInstall.Checked = true;
			this.rbInstall.Location = new System.Drawing.Point(14, 22);
			this.rbInstall.Name = "rbInstall";
			this.rbInstall.Size = new System.Drawing.Size(250, 17);
			this.rbInstall.TabIndex = 0;
			this.rbInstall.TabStop = true;
			this.rbInstall.Text = "&Install the database server included in the setup";
			this.rbInstall.UseVisualStyleBackColor = true;
			this.rbInstall.CheckedChanged += new System.EventHandler(this.rbOption_CheckedChanged);
			// 
			// rbExisting
			// 
			this.rbExisting.AutoSize = true;
			this.rbExisting.Location = new System.Drawing.Point(14, 45);
			this.rbExisting.Name = "rbExisting";
			this.rbExisting.Size = new System.Drawing.Size(180, 17);
			this.rbExisting.TabIndex = 1;
			this.rbExisting.Text = "&Use an existing database server";
			this.rbExisting.UseVisualStyleBackColor = true;
			this.rbExisting.CheckedChanged += new System.EventHandler(this.rbOption_CheckedChanged);
			// 
			// lblServerName
			// 
			this.lblServerName.AutoSize = true;
			this.lblServerName.Location = new System.Drawing.Point(32, 74);
			this.lblServerName.Name = "lblServerName";
			this.lblServerName.Size = new System.Drawing.Size(98, 13);
			this.lblServerName.TabIndex = 2;
			this.lblServerName.Text = "Database &server:";
			// 
			// txtServerName
			// 
			this.txtServerName.Location = new System.Drawing.Point(136, 71);
			this.txtServerName.Name = "txtServerName";
			this.txtServerName.Size = new System.Drawing.Size(277, 21);
			this.txtServerName.TabIndex = 3;
			// 
			// FrmDbServerOption
			// 
			this.AcceptButton = this.btnNext;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.ClientSize = new System.Drawing.Size(516, 417);
			this.Name = "FrmDbServerOption";
			this.ShowInTaskbar = true;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Valraria Components Settings - Database server";
			this.TopMost = true;
			this.Load += new System.EventHandler(this.FrmDbServerOption_Load);
			this.panMain.ResumeLayout(false);
			this.panBottom.ResumeLayout(false);
			this.groupBox1.ResumeLayout(false);
			this.groupBox1.PerformLayout();
			this.ResumeLayout(false);

		}
	}
}
