using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace SetupHelper.Forms
{
	/// <summary>
	/// Base of the wizard pages: title band, page panel (panMain) and the Back, Next and Cancel
	/// buttons (panBottom), all created before the page's own InitializeComponent runs. The page's
	/// parameters live in its INI file (INIHelper.GetIniFile), in a section named after the page
	/// id. When the page closes, its outcome (WizardPageAction as a number) is written to
	/// Program.RunningINIFile, section "Results", under the page id.
	/// </summary>
	public class SetupWizardBase : Form
	{
		public const string ResultsSection = "Results";

		protected System.Windows.Forms.Button btnBack;
		protected System.Windows.Forms.Button btnNext;
		protected System.Windows.Forms.Button btnCancel;
		protected System.Windows.Forms.Label lblTitle;
		protected System.Windows.Forms.Label lblSubTitle;
		protected System.Windows.Forms.Panel panMain;
		protected System.Windows.Forms.Panel panBottom;
		private System.Windows.Forms.Panel panTop;

		/// <summary>
		/// Closing the window any other way than Next or Back counts as Cancel.
		/// </summary>
		private WizardPageAction m_Action = WizardPageAction.Cancel;

		/// <summary>
		/// The Program.WizardPageId name of the page. Virtual rather than abstract so that the
		/// designer can open the pages.
		/// </summary>
		public virtual string WizardPageId
		{
			get { return String.Empty; }
		}

		public SetupWizardBase()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Hands the arguments that follow the page name to the page.
		/// </summary>
		public void ReadArguments(List<string> args)
		{
			ParseArguments(args.ToArray());
		}

		protected virtual void ParseArguments(string[] args)
		{
		}

		/// <summary>
		/// False keeps the page open; the page itself tells the user why.
		/// </summary>
		protected virtual bool ValidateInput()
		{
			return true;
		}

		protected virtual void OnNext_Clicked(object sender, EventArgs e)
		{
			if (!ValidateInput())
			{
				return;
			}
			EndPage(WizardPageAction.Next);
		}

		protected virtual void OnBack_Clicked(object sender, EventArgs e)
		{
			EndPage(WizardPageAction.Back);
		}

		protected virtual void OnCancel_Clicked(object sender, EventArgs e)
		{
			EndPage(WizardPageAction.Cancel);
		}

		private void EndPage(WizardPageAction action)
		{
			m_Action = action;
			this.Close();
		}

		private string PageIniFile
		{
			get { return INIHelper.GetIniFile((Program.WizardPageId)Enum.Parse(typeof(Program.WizardPageId), WizardPageId)); }
		}

		/// <summary>
		/// The value saved by an earlier visit, or "" when there is none.
		/// </summary>
		protected string GetPageParameter(string name)
		{
			return INIHelper.ReadValue(PageIniFile, WizardPageId, name);
		}

		protected void WritePageParameter(string name, string value)
		{
			INIHelper.WriteValue(PageIniFile, WizardPageId, name, value);
		}

		protected override void OnFormClosed(FormClosedEventArgs e)
		{
			INIHelper.WriteValue(Program.RunningINIFile, ResultsSection, WizardPageId, ((int)m_Action).ToString());
			base.OnFormClosed(e);
		}

		private void InitializeComponent()
		{
			this.panTop = new System.Windows.Forms.Panel();
			this.lblTitle = new System.Windows.Forms.Label();
			this.lblSubTitle = new System.Windows.Forms.Label();
			this.panMain = new System.Windows.Forms.Panel();
			this.panBottom = new System.Windows.Forms.Panel();
			this.btnBack = new System.Windows.Forms.Button();
			this.btnNext = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			this.panTop.SuspendLayout();
			this.panBottom.SuspendLayout();
			this.SuspendLayout();
			// 
			// panTop
			// 
			this.panTop.BackColor = System.Drawing.SystemColors.Window;
			this.panTop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.panTop.Controls.Add(this.lblSubTitle);
			this.panTop.Controls.Add(this.lblTitle);
			this.panTop.Dock = System.Windows.Forms.DockStyle.Top;
			this.panTop.Location = new System.Drawing.Point(0, 0);
			this.panTop.Name = "panTop";
			this.panTop.Size = new System.Drawing.Size(516, 58);
			this.panTop.TabIndex = 0;
			// 
			// lblTitle
			// 
			this.lblTitle.AutoSize = true;
			this.lblTitle.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.lblTitle.Location = new System.Drawing.Point(12, 9);
			this.lblTitle.Name = "lblTitle";
			this.lblTitle.Size = new System.Drawing.Size(0, 13);
			this.lblTitle.TabIndex = 0;
			// 
			// lblSubTitle
			// 
			this.lblSubTitle.Location = new System.Drawing.Point(24, 27);
			this.lblSubTitle.Name = "lblSubTitle";
			this.lblSubTitle.Size = new System.Drawing.Size(480, 26);
			this.lblSubTitle.TabIndex = 1;
			// 
			// panMain
			// 
			this.panMain.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panMain.Location = new System.Drawing.Point(0, 58);
			this.panMain.Name = "panMain";
			this.panMain.Size = new System.Drawing.Size(516, 311);
			this.panMain.TabIndex = 1;
			// 
			// panBottom
			// 
			this.panBottom.Controls.Add(this.btnBack);
			this.panBottom.Controls.Add(this.btnNext);
			this.panBottom.Controls.Add(this.btnCancel);
			this.panBottom.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.panBottom.Location = new System.Drawing.Point(0, 369);
			this.panBottom.Name = "panBottom";
			this.panBottom.Size = new System.Drawing.Size(516, 48);
			this.panBottom.TabIndex = 2;
			// 
			// btnBack
			// 
			this.btnBack.Location = new System.Drawing.Point(255, 13);
			this.btnBack.Name = "btnBack";
			this.btnBack.Size = new System.Drawing.Size(75, 23);
			this.btnBack.TabIndex = 0;
			this.btnBack.Text = "< &Back";
			this.btnBack.UseVisualStyleBackColor = true;
			this.btnBack.Click += new System.EventHandler(this.OnBack_Clicked);
			// 
			// btnNext
			// 
			this.btnNext.Location = new System.Drawing.Point(330, 13);
			this.btnNext.Name = "btnNext";
			this.btnNext.Size = new System.Drawing.Size(75, 23);
			this.btnNext.TabIndex = 1;
			this.btnNext.Text = "&Next >";
			this.btnNext.UseVisualStyleBackColor = true;
			this.btnNext.Click += new System.EventHandler(this.OnNext_Clicked);
			// 
			// btnCancel
			// 
			this.btnCancel.Location = new System.Drawing.Point(429, 13);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Size = new System.Drawing.Size(75, 23);
			this.btnCancel.TabIndex = 2;
			this.btnCancel.Text = "Cancel";
			this.btnCancel.UseVisualStyleBackColor = true;
			this.btnCancel.Click += new System.EventHandler(this.OnCancel_Clicked);
			// 
			// SetupWizardBase
			// 
			// The pages set AutoScaleDimensions; setting it here too would scale these controls
			// twice.
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(516, 417);
			this.Controls.Add(this.panMain);
			this.Controls.Add(this.panBottom);
			this.Controls.Add(this.panTop);
			this.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "SetupWizardBase";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.panTop.ResumeLayout(false);
			this.panTop.PerformLayout();
			this.panBottom.ResumeLayout(false);
			this.ResumeLayout(false);

		}
	}
}
