/*
 * Wizard page that collects the virtual directory name for six web applications, and an Enabled
 * flag for five of them, then hands these to the wizard as page parameters. ParseArguments sets
 * the edition from the command line. The Load handler then restores saved values and hides rows
 * according to that edition, so the edition affects the layout only if ParseArguments has already
 * run. ValidateInput reports the first blank or duplicate name it finds, and OnNext_Clicked saves
 * the trimmed names and flags before handing control to the base wizard.
 */
using System;
using System.Windows.Forms;

namespace SetupHelper.Forms
{
	/// <summary>
	/// Wizard page that collects the virtual directory name and an Enabled flag for each web
	/// application, and keeps them as page parameters between visits.
	/// </summary>
	public class FrmVirtualAppInfo : SetupWizardBase
	{
		private System.ComponentModel.IContainer components = null;
		private System.Windows.Forms.GroupBox groupBox1;
		private System.Windows.Forms.GroupBox groupBox2;
		/// <summary>
		/// Each row shares one stem across its label, text box and check box, as in lblWireless,
		/// txtWirelessName and ckWireless. Employee is the row labelled Valraria Web Access, and
		/// Wireless is the row labelled Mobile Access. Reporter has a label and a text box but no
		/// check box.
		/// </summary>
		private System.Windows.Forms.CheckBox ckEmployee;
		private System.Windows.Forms.TextBox txtAdminName;
		private System.Windows.Forms.TextBox txtEmployeeName;
		private System.Windows.Forms.Label lblAdmin;
		private System.Windows.Forms.Label lblEmployee;
		private System.Windows.Forms.CheckBox ckAdmin;
		private System.Windows.Forms.CheckBox ckWireless;
		private System.Windows.Forms.CheckBox ckCustomer;
		private System.Windows.Forms.CheckBox ckPartner;
		private System.Windows.Forms.TextBox txtWirelessName;
		private System.Windows.Forms.TextBox txtPartnerName;
		private System.Windows.Forms.TextBox txtCustomerName;
		private System.Windows.Forms.Label lblWireless;
		private System.Windows.Forms.Label lblPartner;
		private System.Windows.Forms.Label lblCustomer;
		private System.Windows.Forms.TextBox txtReporterName;
		private System.Windows.Forms.Label lblReporter;

		/// <summary>
		/// The numbers match the values accepted after "/e" on the command line.
		/// </summary>
		private enum DorviRaEdition
		{
			/// <summary>
			/// Enterprise is the only edition that validates and saves the Reporter name. Team is
			/// the only edition that hides the Customer and Partner rows when the page loads.
			/// </summary>
			Enterprise = 1,
			Group = 2,
			Team = 3
		};

		/// <summary>
		/// Enterprise applies unless ParseArguments sees a valid "/e" value.
		/// </summary>
		private DorviRaEdition m_Edition = DorviRaEdition.Enterprise;

		public override string WizardPageId
		{
			// Returns the enum member's name, not its number, as this page's id.
			get { return Program.WizardPageId.MaxConfigureVirtualApps.ToString(); }
		}


		public FrmVirtualAppInfo()
		{
			// Sets up the controls and their default names, which stay in place when Load finds no
			// saved Web Access name.
			InitializeComponent();
		}

		private void FrmVirtualAppInfo_Load(object sender, EventArgs e)
		{
			// The Reporter row starts hidden on every edition.
			lblReporter.Visible = txtReporterName.Visible = false;

			// Saved values are restored only when a Web Access name was saved. Otherwise the
			// designer defaults stay. Reporter has a name but no Enabled flag.
			if (!String.IsNullOrEmpty(GetPageParameter("WebAccessName")))
			{
				txtEmployeeName.Text = GetPageParameter("WebAccessName");
				// bool.ToString() gives "True", which is what OnNext_Clicked writes. Any other
				// stored text unchecks the box.
				ckEmployee.Checked = GetPageParameter("WebAccessEnabled") == true.ToString();
				txtAdminName.Text = GetPageParameter("AdminName");
				ckAdmin.Checked = (GetPageParameter("AdminEnabled") == true.ToString());

				txtCustomerName.Text = GetPageParameter("CustomerName");
				ckCustomer.Checked = (GetPageParameter("CustomerEnabled") == true.ToString());

				txtPartnerName.Text = GetPageParameter("PartnerName");
				ckPartner.Checked = (GetPageParameter("PartnerEnabled") == true.ToString());

				txtWirelessName.Text = GetPageParameter("WirelessName");
				ckWireless.Checked = (GetPageParameter("WirelessEnabled") == true.ToString());

				// OnNext_Clicked writes ReporterName only in Enterprise, so in other editions this
				// reads a value saved earlier, or nothing at all.
				txtReporterName.Text = GetPageParameter("ReporterName");
			}

			// Group keeps every row visible. Team hides Customer and Partner, but their text stays
			// in place and is still validated and saved.
			if (m_Edition == DorviRaEdition.Group ||
				m_Edition == DorviRaEdition.Team)
			{
				// For "/e 2" the outer test passes but this one fails, so nothing is hidden. For
				// "/e 3" both tests pass.
				if (m_Edition == DorviRaEdition.Team)
				{
					lblCustomer.Visible = txtCustomerName.Visible = ckCustomer.Visible = false;
					lblPartner.Visible = txtPartnerName.Visible = ckPartner.Visible = false;
				}
			}
		}

		/// <summary>
		/// Reads "/e N", where N of 1, 2 or 3 picks the edition. A later "/e" overrides an earlier
		/// one. A "/e" in last position is ignored.
		/// </summary>
		protected override void ParseArguments(string[] args)
		{
			string arg = null;
			// args must not be null, because its Length is read here.
			for (int index = 0; index < args.Length; index++)
			{
				arg = args[index];
				// For ["/x", "/e"] the "/e" sits at index 1, and 1 + 1 < 2 is false, so it is
				// skipped.
				if (arg == "/e" && index + 1 < args.Length)
				{
					try
					{
						// Consumes the value so the loop does not read it again as a switch.
						arg = args[++index];
						// A non-numeric value, or one outside the Int16 range, throws here. The
						// empty catch then leaves the edition unchanged, and so does any other
						// number.
						if (Convert.ToInt16(arg) == 1)
						{
							// For "/e 3" the first two tests fail and the third sets Team. For "/e
							// 4" no test matches, so the edition stays as it was.
							m_Edition = DorviRaEdition.Enterprise;
						}
						else if (Convert.ToInt16(arg) == 2)
						{
							m_Edition = DorviRaEdition.Group;
						}
						else if (Convert.ToInt16(arg) == 3)
						{
							m_Edition = DorviRaEdition.Team;
						}
					}
					catch
					{ }
				}
			}
		}

		/// <summary>
		/// Names are stored trimmed, so " Admin " is saved as "Admin". Every parameter is written
		/// before the base call, so it is in place when the wizard moves on.
		/// </summary>
		protected override void OnNext_Clicked(Object sender, EventArgs e)
		{
			WritePageParameter("WebAccessName", txtEmployeeName.Text.Trim());
			// Flags are stored as "True" or "False", the exact text that Load compares against.
			WritePageParameter("WebAccessEnabled", ckEmployee.Checked.ToString());
			WritePageParameter("AdminName", txtAdminName.Text.Trim());
			WritePageParameter("AdminEnabled", ckAdmin.Checked.ToString());

			// Customer and Partner are saved even in Team, where their rows are hidden.
			WritePageParameter("CustomerName", txtCustomerName.Text.Trim());
			WritePageParameter("CustomerEnabled", ckCustomer.Checked.ToString());

			WritePageParameter("PartnerName", txtPartnerName.Text.Trim());
			WritePageParameter("PartnerEnabled", ckPartner.Checked.ToString());

			WritePageParameter("WirelessName", txtWirelessName.Text.Trim());
			WritePageParameter("WirelessEnabled", ckWireless.Checked.ToString());

			// Reporter is stored only for Enterprise, the only edition that validates it.
			if (m_Edition == DorviRaEdition.Enterprise)
			{
				WritePageParameter("ReporterName", txtReporterName.Text.Trim());
			}

			// Runs only after every parameter has been written.
			base.OnNext_Clicked(sender, e);
		}

		/// <summary>
		/// Reports only the first problem found: blank names first, then duplicates. A warning box
		/// is shown, and false keeps the page open.
		/// </summary>
		protected override bool ValidateInput()
		{
			// Stays null while no problem is found. Once it is set, each later check is skipped,
			// so only one message is shown.
			String errText = null;
			// Because of Trim, a name of only spaces, such as "   ", becomes "" and counts as
			// blank.
			if (String.IsNullOrEmpty(txtEmployeeName.Text.Trim()))
			{
				errText = String.Format("{0} name cannot be blank.", "Valraria Web Access");
			}

			if (errText == null && String.IsNullOrEmpty(txtAdminName.Text.Trim()))
			{
				errText = String.Format("{0} name cannot be blank.", "Web Access Administrator");
			}

			if (errText == null && String.IsNullOrEmpty(txtCustomerName.Text.Trim()))
			{
				errText = String.Format("{0} name cannot be blank.", "Customer Access");
			}

			if (errText == null && String.IsNullOrEmpty(txtPartnerName.Text.Trim()))
			{
				errText = String.Format("{0} name cannot be blank.", "Partner Access");
			}

			if (errText == null && String.IsNullOrEmpty(txtWirelessName.Text.Trim()))
			{
				errText = String.Format("{0} name cannot be blank.", "Wireless Access");
			}

			// In Enterprise the Reporter row is still hidden, so the name checked here is the
			// designer default "Reporter" or a restored value.
			if (errText == null && m_Edition == DorviRaEdition.Enterprise && String.IsNullOrEmpty(txtReporterName.Text.Trim()))
			{
				errText = String.Format("{0} name cannot be blank.", "Reporter");
			}

			// Duplicates are compared trimmed and without regard to case, so "Partner" clashes
			// with " partner". Each name is checked only against the names after it in this chain,
			// which still covers every pair once.
			if (errText == null && m_Edition == DorviRaEdition.Enterprise)
			{
				// The third argument, true, makes String.Compare ignore case using the current
				// culture. Outside Enterprise, Reporter is never compared. For example, in Team a
				// Wireless name of "reporter" does not clash with the default "Reporter".
				if (String.Compare(txtReporterName.Text.Trim(), txtWirelessName.Text.Trim(), true) == 0 ||
					String.Compare(txtReporterName.Text.Trim(), txtPartnerName.Text.Trim(), true) == 0 ||
					String.Compare(txtReporterName.Text.Trim(), txtCustomerName.Text.Trim(), true) == 0 ||
					String.Compare(txtReporterName.Text.Trim(), txtAdminName.Text.Trim(), true) == 0 ||
					String.Compare(txtReporterName.Text.Trim(), txtEmployeeName.Text.Trim(), true) == 0)
				{
					errText = String.Format("{0} name already exists. Provide unique virtual directory name.", "Reporter");
				}
			}

			if (errText == null)
			{
				// Wireless is checked against the four rows below it in this chain, which are
				// Partner, Customer, Administrator and Web Access.
				if (String.Compare(txtWirelessName.Text.Trim(), txtPartnerName.Text.Trim(), true) == 0 ||
					String.Compare(txtWirelessName.Text.Trim(), txtCustomerName.Text.Trim(), true) == 0 ||
					String.Compare(txtWirelessName.Text.Trim(), txtAdminName.Text.Trim(), true) == 0 ||
					String.Compare(txtWirelessName.Text.Trim(), txtEmployeeName.Text.Trim(), true) == 0)
				{
					errText = String.Format("{0} name already exists. Provide unique virtual directory name.", "Wireless Access");
				}
			}

			if (errText == null)
			{
				// Partner has already been compared with Reporter and Wireless above, so only the
				// remaining three names are checked here.
				if (String.Compare(txtPartnerName.Text.Trim(), txtCustomerName.Text.Trim(), true) == 0 ||
					String.Compare(txtPartnerName.Text.Trim(), txtAdminName.Text.Trim(), true) == 0 ||
					String.Compare(txtPartnerName.Text.Trim(), txtEmployeeName.Text.Trim(), true) == 0)
				{
					errText = String.Format("{0} name already exists. Provide unique virtual directory name.", "Partner Access");
				}
			}

			if (errText == null)
			{
				// Customer is compared only with Administrator and Web Access, because every other
				// pair involving Customer has already been checked.
				if (String.Compare(txtCustomerName.Text.Trim(), txtAdminName.Text.Trim(), true) == 0 ||
					String.Compare(txtCustomerName.Text.Trim(), txtEmployeeName.Text.Trim(), true) == 0)
				{
					errText = String.Format("{0} name already exists. Provide unique virtual directory name.", "Customer Access");
				}
			}

			// Last pair left: Administrator against Web Access.
			if (errText == null && (String.Compare(txtAdminName.Text.Trim(), txtEmployeeName.Text.Trim(), true) == 0))
			{
				errText = String.Format("{0} name already exists. Provide unique virtual directory name.", "Administrator");
			}

			if (errText != null)
			{
				// The form's own Text is used as the caption of the warning box.
				MessageBox.Show(errText, this.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning);
			}
			// True lets the wizard move on. False keeps the page open after the warning.
			return errText == null;
		}

		protected override void Dispose(bool disposing)
		{
			// components is disposed only when disposing is true and it has been set.
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Builds the two group boxes and their rows and sets the default names. btnNext is made
		/// the AcceptButton, so Enter triggers Next. The Load handler is also attached here, so
		/// FrmVirtualAppInfo_Load runs only because of this wiring. Tab order restarts at zero
		/// inside each group box, and panMain, panBottom, btnBack, btnNext and the title labels
		/// come from SetupWizardBase.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FrmVirtualAppInfo));
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.ckAdmin = new System.Windows.Forms.CheckBox();
			this.ckEmployee = new System.Windows.Forms.CheckBox();
			this.txtAdminName = new System.Windows.Forms.TextBox();
			this.txtEmployeeName = new System.Windows.Forms.TextBox();
			this.lblAdmin = new System.Windows.Forms.Label();
			this.lblEmployee = new System.Windows.Forms.Label();
			this.groupBox2 = new System.Windows.Forms.GroupBox();
			this.txtReporterName = new System.Windows.Forms.TextBox();
			this.lblReporter = new System.Windows.Forms.Label();
			this.ckWireless = new System.Windows.Forms.CheckBox();
			this.ckCustomer = new System.Windows.Forms.CheckBox();
			this.ckPartner = new System.Windows.Forms.CheckBox();
			this.txtWirelessName = new System.Windows.Forms.TextBox();
			this.txtPartnerName = new System.Windows.Forms.TextBox();
			this.txtCustomerName = new System.Windows.Forms.TextBox();
			this.lblWireless = new System.Windows.Forms.Label();
			this.lblPartner = new System.Windows.Forms.Label();
			this.lblCustomer = new System.Windows.Forms.Label();
			this.panMain.SuspendLayout();
			this.panBottom.SuspendLayout();
			this.groupBox1.SuspendLayout();
			this.groupBox2.SuspendLayout();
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
			this.lblSubTitle.Text = "Virtual directory name and accessibility";
			// 
			// panMain
			// 
			this.panMain.Controls.Add(this.groupBox2);
			this.panMain.Controls.Add(this.groupBox1);
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.ckAdmin);
			this.groupBox1.Controls.Add(this.ckEmployee);
			this.groupBox1.Controls.Add(this.txtAdminName);
			this.groupBox1.Controls.Add(this.txtEmployeeName);
			this.groupBox1.Controls.Add(this.lblAdmin);
			this.groupBox1.Controls.Add(this.lblEmployee);
			this.groupBox1.Location = new System.Drawing.Point(12, 18);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new System.Drawing.Size(494, 80);
			this.groupBox1.TabIndex = 0;
			this.groupBox1.TabStop = false;
			this.groupBox1.Text = "Valraria Web Access virtual directory name and accessibility";
			// 
			// ckAdmin
			// 
			this.ckAdmin.AutoSize = true;
			this.ckAdmin.Location = new System.Drawing.Point(419, 49);
			this.ckAdmin.Name = "ckAdmin";
			this.ckAdmin.Size = new System.Drawing.Size(65, 17);
			this.ckAdmin.TabIndex = 5;
			this.ckAdmin.Text = "Enabled";
			this.ckAdmin.UseVisualStyleBackColor = true;
			// 
			// ckEmployee
			// 
			this.ckEmployee.AutoSize = true;
			this.ckEmployee.Location = new System.Drawing.Point(419, 22);
			this.ckEmployee.Name = "ckEmployee";
			this.ckEmployee.Size = new System.Drawing.Size(65, 17);
			this.ckEmployee.TabIndex = 2;
			this.ckEmployee.Text = "Enabled";
			this.ckEmployee.UseVisualStyleBackColor = true;
			// 
			// txtAdminName
			// 
			this.txtAdminName.Location = new System.Drawing.Point(136, 47);
			this.txtAdminName.Name = "txtAdminName";
			this.txtAdminName.Size = new System.Drawing.Size(277, 21);
			this.txtAdminName.TabIndex = 4;
			this.txtAdminName.Text = "ValrariaAdmin";
			// 
			// txtEmployeeName
			// 
			this.txtEmployeeName.Location = new System.Drawing.Point(136, 20);
			this.txtEmployeeName.Name = "txtEmployeeName";
			this.txtEmployeeName.Size = new System.Drawing.Size(277, 21);
			this.txtEmployeeName.TabIndex = 1;
			this.txtEmployeeName.Text = "ValrariaWebAccess";
			// 
			// lblAdmin
			// 
			this.lblAdmin.AutoSize = true;
			this.lblAdmin.Location = new System.Drawing.Point(55, 50);
			this.lblAdmin.Name = "lblAdmin";
			this.lblAdmin.Size = new System.Drawing.Size(75, 13);
			this.lblAdmin.TabIndex = 3;
			this.lblAdmin.Text = "&Administrator:";
			// 
			// lblEmployee
			// 
			this.lblEmployee.AutoSize = true;
			this.lblEmployee.Location = new System.Drawing.Point(11, 23);
			this.lblEmployee.Name = "lblEmployee";
			this.lblEmployee.Size = new System.Drawing.Size(119, 13);
			this.lblEmployee.TabIndex = 0;
			this.lblEmployee.Text = "Valraria W&eb Access:";
			// 
			// groupBox2
			// 
			this.groupBox2.Controls.Add(this.txtReporterName);
			this.groupBox2.Controls.Add(this.lblReporter);
			this.groupBox2.Controls.Add(this.ckWireless);
			this.groupBox2.Controls.Add(this.ckCustomer);
			this.groupBox2.Controls.Add(this.ckPartner);
			this.groupBox2.Controls.Add(this.txtWirelessName);
			this.groupBox2.Controls.Add(this.txtPartnerName);
			this.groupBox2.Controls.Add(this.txtCustomerName);
			this.groupBox2.Controls.Add(this.lblWireless);
			this.groupBox2.Controls.Add(this.lblPartner);
			this.groupBox2.Controls.Add(this.lblCustomer);
			this.groupBox2.Location = new System.Drawing.Point(12, 117);
			this.groupBox2.Name = "groupBox2";
			this.groupBox2.Size = new System.Drawing.Size(491, 137);
			this.groupBox2.TabIndex = 1;
			this.groupBox2.TabStop = false;
			this.groupBox2.Text = "Other virtual directory name and accessibility";
			// 
			// txtReporterName
			// 
			this.txtReporterName.Location = new System.Drawing.Point(136, 101);
			this.txtReporterName.Name = "txtReporterName";
			this.txtReporterName.Size = new System.Drawing.Size(277, 21);
			this.txtReporterName.TabIndex = 10;
			this.txtReporterName.Text = "Reporter";
			// 
			// lblReporter
			// 
			this.lblReporter.AutoSize = true;
			this.lblReporter.Location = new System.Drawing.Point(76, 104);
			this.lblReporter.Name = "lblReporter";
			this.lblReporter.Size = new System.Drawing.Size(54, 13);
			this.lblReporter.TabIndex = 9;
			this.lblReporter.Text = "&Reporter:";
			// 
			// ckWireless
			// 
			this.ckWireless.AutoSize = true;
			this.ckWireless.Location = new System.Drawing.Point(419, 22);
			this.ckWireless.Name = "ckWireless";
			this.ckWireless.Size = new System.Drawing.Size(65, 17);
			this.ckWireless.TabIndex = 2;
			this.ckWireless.Text = "Enabled";
			this.ckWireless.UseVisualStyleBackColor = true;
			// 
			// ckCustomer
			// 
			this.ckCustomer.AutoSize = true;
			this.ckCustomer.Location = new System.Drawing.Point(419, 48);
			this.ckCustomer.Name = "ckCustomer";
			this.ckCustomer.Size = new System.Drawing.Size(65, 17);
			this.ckCustomer.TabIndex = 5;
			this.ckCustomer.Text = "Enabled";
			this.ckCustomer.UseVisualStyleBackColor = true;
			// 
			// ckPartner
			// 
			this.ckPartner.AutoSize = true;
			this.ckPartner.Location = new System.Drawing.Point(419, 75);
			this.ckPartner.Name = "ckPartner";
			this.ckPartner.Size = new System.Drawing.Size(65, 17);
			this.ckPartner.TabIndex = 8;
			this.ckPartner.Text = "Enabled";
			this.ckPartner.UseVisualStyleBackColor = true;
			// 
			// txtWirelessName
			// 
			this.txtWirelessName.Location = new System.Drawing.Point(136, 20);
			this.txtWirelessName.Name = "txtWirelessName";
			this.txtWirelessName.Size = new System.Drawing.Size(277, 21);
			this.txtWirelessName.TabIndex = 1;
			this.txtWirelessName.Text = "ValrariaMobileAccess";
			// 
			// txtPartnerName
			// 
			this.txtPartnerName.Location = new System.Drawing.Point(136, 73);
			this.txtPartnerName.Name = "txtPartnerName";
			this.txtPartnerName.Size = new System.Drawing.Size(277, 21);
			this.txtPartnerName.TabIndex = 7;
			this.txtPartnerName.Text = "ValrariaPartner";
			// 
			// txtCustomerName
			// 
			this.txtCustomerName.Location = new System.Drawing.Point(136, 46);
			this.txtCustomerName.Name = "txtCustomerName";
			this.txtCustomerName.Size = new System.Drawing.Size(277, 21);
			this.txtCustomerName.TabIndex = 4;
			this.txtCustomerName.Text = "ValrariaCustomer";
			// 
			// lblWireless
			// 
			this.lblWireless.AutoSize = true;
			this.lblWireless.Location = new System.Drawing.Point(53, 23);
			this.lblWireless.Name = "lblWireless";
			this.lblWireless.Size = new System.Drawing.Size(77, 13);
			this.lblWireless.TabIndex = 0;
			this.lblWireless.Text = "&Mobile Access:";
			// 
			// lblPartner
			// 
			this.lblPartner.AutoSize = true;
			this.lblPartner.Location = new System.Drawing.Point(47, 76);
			this.lblPartner.Name = "lblPartner";
			this.lblPartner.Size = new System.Drawing.Size(83, 13);
			this.lblPartner.TabIndex = 6;
			this.lblPartner.Text = "&Partner Access:";
			// 
			// lblCustomer
			// 
			this.lblCustomer.AutoSize = true;
			this.lblCustomer.Location = new System.Drawing.Point(37, 49);
			this.lblCustomer.Name = "lblCustomer";
			this.lblCustomer.Size = new System.Drawing.Size(93, 13);
			this.lblCustomer.TabIndex = 3;
			this.lblCustomer.Text = "C&ustomer Access:";
			// 
			// FrmVirtualAppInfo
			// 
			this.AcceptButton = this.btnNext;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.ClientSize = new System.Drawing.Size(516, 417);
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.Name = "FrmVirtualAppInfo";
			this.ShowInTaskbar = true;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Valraria Components Settings - Virtual directory name and accessibility";
			this.TopMost = true;
			this.Load += new System.EventHandler(this.FrmVirtualAppInfo_Load);
			this.panMain.ResumeLayout(false);
			this.panBottom.ResumeLayout(false);
			this.groupBox1.ResumeLayout(false);
			this.groupBox1.PerformLayout();
			this.groupBox2.ResumeLayout(false);
			this.groupBox2.PerformLayout();
			this.ResumeLayout(false);

		}
	}
}
