/*
 * Shows a fixed, always-on-top dialog with a title, subtitle, progress bar and message line, which
 * the caller advances through UpdateProgress. The user cannot close it, and it closes only when
 * CloseForm sets an OK result before closing.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace SetupHelper.Forms
{
  public class FrmProgressBar : Form
  {
    private IContainer components;
    private Label lblTitle;
    private Panel panel1;
    private Label lblSubTitle;
    private Panel panel2;
    private ProgressBar progressBar;
    private Panel panel3;
    private Label lblProgressMsg;

    public FrmProgressBar(string formText, string title, string subTitle, int startValue, int endValue)
    {
      InitializeComponent();

      this.Text = formText;
      this.lblTitle.Text = title;
      this.lblSubTitle.Text = subTitle;
      this.lblProgressMsg.Text = "";
      this.progressBar.Minimum = startValue;
      this.progressBar.Maximum = endValue;
    }
    public FrmProgressBar(string title, string subTitle)
      : this("Installation Status", title, subTitle, 0, 100)
    {

    }
    public FrmProgressBar(string title)
      : this(title, "")
    {
    }
    private void FrmProgressBar_Load(object sender, EventArgs e)
    {    
    }
    public void UpdateProgress(int value, string progressBarMessage)
    { 
      // Value must lie between the constructor's start and end values, or the ProgressBar throws
      // ArgumentOutOfRangeException.
      progressBar.Value = value;
      this.lblProgressMsg.Text = progressBarMessage;
    }

    private void FrmProgressBar_FormClosing(object sender, FormClosingEventArgs e)
    {
      // Any close not started by CloseForm, such as the title-bar button or Alt+F4, is cancelled.
      if (this.DialogResult != DialogResult.OK)
      {
        e.Cancel = true;
      }
    }

    public void CloseForm()
    {
      // Setting OK first lets FrmProgressBar_FormClosing allow the close.
      this.DialogResult = DialogResult.OK;
      this.Close();
    }
    protected override void Dispose(bool disposing)
    {
      if (disposing && components != null)
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    #region Windows Form Designer generated code

    private void InitializeComponent()
    {
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FrmProgressBar));
      this.lblTitle = new System.Windows.Forms.Label();
      this.panel1 = new System.Windows.Forms.Panel();
      this.lblSubTitle = new System.Windows.Forms.Label();
      this.panel2 = new System.Windows.Forms.Panel();
      this.progressBar = new System.Windows.Forms.ProgressBar();
      this.panel3 = new System.Windows.Forms.Panel();
      this.lblProgressMsg = new System.Windows.Forms.Label();
      this.SuspendLayout();
      // 
      // lblTitle
      // 
      this.lblTitle.Dock = System.Windows.Forms.DockStyle.Top;
      this.lblTitle.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.lblTitle.Location = new System.Drawing.Point(6, 6);
      this.lblTitle.Name = "lblTitle";
      this.lblTitle.Size = new System.Drawing.Size(447, 19);
      this.lblTitle.TabIndex = 0;
      this.lblTitle.Text = "Status";
      // 
      // panel1
      // 
      this.panel1.Dock = System.Windows.Forms.DockStyle.Top;
      this.panel1.Location = new System.Drawing.Point(6, 25);
      this.panel1.Name = "panel1";
      this.panel1.Size = new System.Drawing.Size(447, 2);
      this.panel1.TabIndex = 1;
      // 
      // lblSubTitle
      // 
      this.lblSubTitle.Dock = System.Windows.Forms.DockStyle.Top;
      this.lblSubTitle.Location = new System.Drawing.Point(6, 27);
      this.lblSubTitle.Name = "lblSubTitle";
      this.lblSubTitle.Size = new System.Drawing.Size(447, 55);
      this.lblSubTitle.TabIndex = 2;
      // 
      // panel2
      // 
      this.panel2.Dock = System.Windows.Forms.DockStyle.Top;
      this.panel2.Location = new System.Drawing.Point(6, 82);
      this.panel2.Name = "panel2";
      this.panel2.Size = new System.Drawing.Size(447, 2);
      this.panel2.TabIndex = 3;
      // 
      // progressBar
      // 
      this.progressBar.Dock = System.Windows.Forms.DockStyle.Top;
      this.progressBar.Location = new System.Drawing.Point(6, 84);
      this.progressBar.Name = "progressBar";
      this.progressBar.Size = new System.Drawing.Size(447, 23);
      this.progressBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous;
      this.progressBar.TabIndex = 4;
      // 
      // panel3
      // 
      this.panel3.Dock = System.Windows.Forms.DockStyle.Top;
      this.panel3.Location = new System.Drawing.Point(6, 107);
      this.panel3.Name = "panel3";
      this.panel3.Size = new System.Drawing.Size(447, 2);
      this.panel3.TabIndex = 5;
      // 
      // lblProgressMsg
      // 
      this.lblProgressMsg.Dock = System.Windows.Forms.DockStyle.Top;
      this.lblProgressMsg.Location = new System.Drawing.Point(6, 109);
      this.lblProgressMsg.Name = "lblProgressMsg";
      this.lblProgressMsg.Size = new System.Drawing.Size(447, 17);
      this.lblProgressMsg.TabIndex = 6;
      // 
      // FrmProgressBar
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.ClientSize = new System.Drawing.Size(459, 128);
      this.Controls.Add(this.lblProgressMsg);
      this.Controls.Add(this.panel3);
      this.Controls.Add(this.progressBar);
      this.Controls.Add(this.panel2);
      this.Controls.Add(this.lblSubTitle);
      this.Controls.Add(this.panel1);
      this.Controls.Add(this.lblTitle);
      this.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
      this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
      this.MaximizeBox = false;
      this.MinimizeBox = false;
      this.Name = "FrmProgressBar";
      this.Padding = new System.Windows.Forms.Padding(6, 6, 6, 12);
      this.ShowInTaskbar = false;
      this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
      this.Text = "Installation Status";
      this.TopMost = true;
      this.Load += new System.EventHandler(this.FrmProgressBar_Load);
      this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.FrmProgressBar_FormClosing);
      this.ResumeLayout(false);

    }
    #endregion
  }
}
