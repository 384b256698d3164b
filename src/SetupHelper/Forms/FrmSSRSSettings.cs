/*
 * Wizard page that lets the user pick a local Reporting Services instance, shows its report server
 * web service URL and takes a web access URL, saving all three as page parameters. On load it
 * reads instance names from the registry and restores saved values, and the combo box's selection
 * handler looks up the service URL; Next is enabled only when that lookup yields a URL.
 * Interactively, ValidateInput checks the web access URL on a background worker before the base
 * validation. With /u, the load handler calls OnNext_Clicked directly, which either writes
 * settings for a fixed instance name or clears them and cancels.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Data;
using System.Text;
using System.Windows.Forms;
using Microsoft.Win32;
using System.Web.Services.Protocols;
using System.Web.Services;

namespace SetupHelper.Forms
{
  public class FrmSSRSSettings : SetupWizardBase
  {
    /// <summary>
    /// Keys used both with GetPageParameter on load and with WritePageParameter on Next, so each
    /// value must be read and written under the same key.
    /// </summary>
    public const string Para_RsInstanceName = "RsInstanceName";
    public const string Para_RsServerURL = "RsServerURL";
    public const string Para_MaxServerURL = "MaxServerURL";
    /// <summary>
    /// Set only by ParseArguments; when true, validation is skipped and OnNext_Clicked derives the
    /// settings instead of reading the controls.
    /// </summary>
    private bool m_SilentInstall;
    private IContainer components;
    private TextBox txtSsrsUrl;
    private Label lblSsrsUrl;
    private Label lblDesc;
    private ComboBox cbInst;
    private TextBox txtMaxUrl;
    private Label lblMaxUrl;
    private Label lblInst;

    public class InvalidRsServiceURL : Exception
    {
      public InvalidRsServiceURL()
      {
      }

      public InvalidRsServiceURL(string message)
        : base(message)
      {
      }
    }

    /// <summary>
    /// Thrown from validator_DoWork when the web access URL check returns false; it is logged there
    /// and rethrown so the worker fails.
    /// </summary>
    public class InvalidMaxServiceURL : Exception
    {
      public InvalidMaxServiceURL()
      {
      }

      public InvalidMaxServiceURL(string message)
        : base(message)
      {
      }
    }

    /// <summary>
    /// Returns the enum member's name, so the id is the text "MaxSSRSSettings".
    /// </summary>
    public override string WizardPageId
    {
      get { return Program.WizardPageId.MaxSSRSSettings.ToString(); }
    }

    public FrmSSRSSettings()
    {
      InitializeComponent();
    }

    /// <summary>
    /// Only "/u" is recognised; it switches the page to unattended mode. Other arguments are
    /// ignored.
    /// </summary>
    protected override void ParseArguments(string[] args)
    {
      for (int i = 0; i < args.Length; i++)
      {
        if (args[i] == "/u") { m_SilentInstall = true; }
        
      }
    }

    private void FrmSSRSSettings_Load(object sender, EventArgs e)
    {
      // Each value name under this key is a report server instance name. If the key is missing,
      // the list stays empty.
      RegistryKey rk = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\Microsoft\Microsoft SQL Server\Instance Names\RS");
      if (rk != null)
      {
        string[] insts = rk.GetValueNames();
        foreach (string inst in insts)
        {
          this.cbInst.Items.Add(inst);
        }
        rk.Close();
      }     

      // With no instance found, Next stays disabled.
      if (this.cbInst.Items.Count == 0)
      {
        // The chained assignment disables both URL boxes and Next together; unattended mode still
        // proceeds because OnNext_Clicked is called directly.
        this.txtSsrsUrl.Enabled = this.txtMaxUrl.Enabled = this.btnNext.Enabled = false;
      }
      else 
      {       
        // A saved name that is not in the list leaves the index at -1, so the first instance is
        // used. Setting the selection fires cbInst_SelectedIndexChanged, which fills txtSsrsUrl.
        this.cbInst.SelectedItem = GetPageParameter(Para_RsInstanceName);
        if (this.cbInst.SelectedIndex == -1)
        {
          this.cbInst.SelectedIndex = 0;
        }

        // This runs after the selection, so a saved URL replaces the one just looked up.
        if (!string.IsNullOrEmpty(GetPageParameter(Para_RsServerURL)))
        {
          this.txtSsrsUrl.Text = GetPageParameter(Para_RsServerURL);
        }

        if (string.IsNullOrEmpty(GetPageParameter(Para_MaxServerURL)))
        {
          // Placeholder host for the user to replace; interactive Next runs the web access URL
          // check on whatever text is here.
          this.txtMaxUrl.Text = "http://[YourValrariaWebServer]/ValrariaWebAccess";
        }
        else
        {
          this.txtMaxUrl.Text = GetPageParameter(Para_MaxServerURL);
        }
      }

      // This runs last because OnNext_Clicked reads the instance list filled above.
      if (m_SilentInstall)
      {
        OnNext_Clicked(null, null);
      }
    }

    protected override bool ValidateInput()
    {
      // Unattended runs skip both the worker check and base.ValidateInput.
      if (m_SilentInstall) return true;

       BackgroundWorker bw = new BackgroundWorker();
       bw.DoWork += new DoWorkEventHandler(validator_DoWork);
       bw.RunWorkerCompleted += new RunWorkerCompletedEventHandler(validator_RunWorkerCompleted);       

       // Order matters: validator_DoWork reads index 0 as the web access URL.
       string[] args = new string[] { txtMaxUrl.Text, txtSsrsUrl.Text };
       FrmBackgroundWorker f = new FrmBackgroundWorker(
                                                 bw, 
                                                 args, 
                                                 this.Text, "Validating the SQL Server Reporting Service Web Service URL...");

      // Only the web access URL (args[0]) is checked in the worker. Any result other than OK is
      // reported as an invalid web access URL.
      if (f.ShowDialog() != DialogResult.OK)
      {
        MessageBox.Show("Invalid Valraria Web Access URL.", this.Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
        return false;
      }

      // Reached only after the validation dialog returned OK.
      return base.ValidateInput(); 
    }

    void validator_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
    {
    }

    void validator_DoWork(object sender, DoWorkEventArgs e)
    {
      try
      {
        string[] args = e.Argument as string[];
        if (!ReportingServiceHelper.ValidateMaxWebServiceURL(args[0]))
        {
          throw new InvalidMaxServiceURL("Invalid Valraria Web Access URL.");                   
        }
      }
      catch (Exception ex)
      {
        Log.LogEntry(ex);
        // Rethrowing makes the worker end with an error instead of success.
        throw ex;        
      }      
    }
    
    protected override void OnNext_Clicked(object sender, EventArgs e)
    {
      if (!m_SilentInstall)
      {
        // Next is enabled only once an instance with a non-empty URL is selected, so SelectedItem
        // is set here.
        WritePageParameter(Para_RsInstanceName, this.cbInst.SelectedItem.ToString());
        WritePageParameter(Para_MaxServerURL, this.txtMaxUrl.Text.Trim());
        WritePageParameter(Para_RsServerURL, this.txtSsrsUrl.Text.Trim());
      }
      else
      {
        bool isInstalled = false;
        // Every item is checked, so several case-insensitive matches would each write the same
        // parameters again.
        foreach (object inst in cbInst.Items)
        {
          // The instance name is matched without regard to case.
          if (string.Compare(inst.ToString(), "VALRARIA", true) == 0)
          {
            try
            {                           
              // Stays empty when the lookup below is skipped.
              string wsUrl = "";
              string rsUrl = "";

              // With nothing selected, the report server URL is saved as empty.
              if (cbInst.SelectedIndex != -1)
              {
                ReportingServiceHelper.GetReportServerUrls(System.Environment.MachineName, "VALRARIA", out wsUrl, out rsUrl);
              }

              WritePageParameter(Para_RsInstanceName, "VALRARIA");
              // Built from the local machine name, so on a host named SRV01 the URL's host part is
              // SRV01.
              WritePageParameter(Para_MaxServerURL, string.Format("http://{0}/ValrariaWebAccess", System.Environment.MachineName));
              WritePageParameter(Para_RsServerURL, wsUrl);
              isInstalled = true;
            }
            catch (Exception ex) { Log.LogEntry(ex); }
          }
        }

        // The saved values are cleared and the wizard is cancelled instead of advancing.
        if (!isInstalled)
        {
          //if reporting service not found.. clear previous settings
          WritePageParameter(Para_RsInstanceName, "");
          WritePageParameter(Para_MaxServerURL, "");
          WritePageParameter(Para_RsServerURL, "");
          // The return keeps base.OnNext_Clicked from advancing the wizard after the cancel.
          base.OnCancel_Clicked(null, e);
          return;
        }
      }

      // Reached interactively, or in unattended mode once the instance was found; the parameters
      // are already written at this point.
      base.OnNext_Clicked(sender, e);
    }
    
    /// <summary>
    /// Next is enabled only when the lookup succeeds and returns a non-empty web service URL.
    /// </summary>
    private void cbInst_SelectedIndexChanged(object sender, EventArgs e)
    {
      try
      {        
        string wsUrl = "";
        string rsUrl = "";

        if (cbInst.SelectedIndex != -1)
        {          
          // Looks up the selected instance on the local machine; only wsUrl is put in the text
          // box.
          ReportingServiceHelper.GetReportServerUrls(System.Environment.MachineName, cbInst.SelectedItem.ToString(), out wsUrl, out rsUrl);
        }

        txtSsrsUrl.Text = wsUrl;

        // Enabled here, then the check below disables it again if the lookup returned an empty
        // URL.
        btnNext.Enabled = true;
        
      }
      catch 
      {
        // Clearing the text makes the check below disable Next when the lookup throws.
        txtSsrsUrl.Text = "";                
      }
      if (txtSsrsUrl.Text == "")
      {
        btnNext.Enabled = false;
      }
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

    /// <summary>
    /// Besides building the controls, this wires cbInst's SelectedIndexChanged and the form's Load
    /// handler that the logic above relies on; cbInst is a drop-down list, so only registry-listed
    /// names can be chosen, and txtSsrsUrl is read-only.
    /// </summary>
    private void InitializeComponent()
    {
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FrmSSRSSettings));
      this.lblSsrsUrl = new System.Windows.Forms.Label();
      this.txtSsrsUrl = new System.Windows.Forms.TextBox();
      this.lblInst = new System.Windows.Forms.Label();
      this.lblMaxUrl = new System.Windows.Forms.Label();
      this.txtMaxUrl = new System.Windows.Forms.TextBox();
      this.cbInst = new System.Windows.Forms.ComboBox();
      this.lblDesc = new System.Windows.Forms.Label();
      this.panMain.SuspendLayout();
      this.panBottom.SuspendLayout();
      this.SuspendLayout();
      // 
      // btnCancel
      // 
      this.btnCancel.TabIndex = 2;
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
      this.lblTitle.Text = "Valraria CRM SQL Reporting Services Integration";
      // 
      // lblSubTitle
      // 
      this.lblSubTitle.Text = "Install the Valraria CRM SQL Reporting Services Integration for Microsoft SQL Server Reporting Services";
      // 
      // panMain
      // 
      this.panMain.Controls.Add(this.lblDesc);
      this.panMain.Controls.Add(this.cbInst);
      this.panMain.Controls.Add(this.txtMaxUrl);
      this.panMain.Controls.Add(this.lblMaxUrl);
      this.panMain.Controls.Add(this.lblInst);
      this.panMain.Controls.Add(this.txtSsrsUrl);
      this.panMain.Controls.Add(this.lblSsrsUrl);
      // 
      // lblSsrsUrl
      // 
      this.lblSsrsUrl.AutoSize = true;
      this.lblSsrsUrl.Location = new System.Drawing.Point(12, 41);
      this.lblSsrsUrl.Name = "lblSsrsUrl";
      this.lblSsrsUrl.Size = new System.Drawing.Size(164, 13);
      this.lblSsrsUrl.TabIndex = 2;
      this.lblSsrsUrl.Text = "Report Server Web Service URL:";
      // 
      // txtSsrsUrl
      // 
      this.txtSsrsUrl.Location = new System.Drawing.Point(181, 38);
      this.txtSsrsUrl.Name = "txtSsrsUrl";
      this.txtSsrsUrl.ReadOnly = true;
      this.txtSsrsUrl.Size = new System.Drawing.Size(323, 21);
      this.txtSsrsUrl.TabIndex = 3;
      // 
      // lblInst
      // 
      this.lblInst.AutoSize = true;
      this.lblInst.Location = new System.Drawing.Point(15, 14);
      this.lblInst.Name = "lblInst";
      this.lblInst.Size = new System.Drawing.Size(161, 13);
      this.lblInst.TabIndex = 0;
      this.lblInst.Text = "SQL Reporting Service instance:";
      // 
      // lblMaxUrl
      // 
      this.lblMaxUrl.AutoSize = true;
      this.lblMaxUrl.Location = new System.Drawing.Point(41, 68);
      this.lblMaxUrl.Name = "lblMaxUrl";
      this.lblMaxUrl.Size = new System.Drawing.Size(141, 13);
      this.lblMaxUrl.TabIndex = 4;
      this.lblMaxUrl.Text = "Valraria Web Access URL:";
      // 
      // txtMaxUrl
      // 
      this.txtMaxUrl.Location = new System.Drawing.Point(181, 65);
      this.txtMaxUrl.Name = "txtMaxUrl";
      this.txtMaxUrl.Size = new System.Drawing.Size(323, 21);
      this.txtMaxUrl.TabIndex = 5;
      // 
      // cbInst
      // 
      this.cbInst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      this.cbInst.FormattingEnabled = true;
      this.cbInst.Location = new System.Drawing.Point(181, 11);
      this.cbInst.Name = "cbInst";
      this.cbInst.Size = new System.Drawing.Size(323, 21);
      this.cbInst.TabIndex = 1;
      this.cbInst.SelectedIndexChanged += new System.EventHandler(this.cbInst_SelectedIndexChanged);
      // 
      // lblDesc
      // 
      this.lblDesc.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.lblDesc.Location = new System.Drawing.Point(12, 103);
      this.lblDesc.Name = "lblDesc";
      this.lblDesc.Size = new System.Drawing.Size(492, 85);
      this.lblDesc.TabIndex = 6;
      this.lblDesc.Text = resources.GetString("lblDesc.Text");
      // 
      // FrmSSRSSettings
      // 
      this.AcceptButton = this.btnNext;
      this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
      this.ClientSize = new System.Drawing.Size(516, 417);
      this.Name = "FrmSSRSSettings";
      this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
      this.Text = "Valraria Components Settings - Reporting Services";
      this.Load += new System.EventHandler(this.FrmSSRSSettings_Load);
      this.panMain.ResumeLayout(false);
      this.panMain.PerformLayout();
      this.panBottom.ResumeLayout(false);
      this.ResumeLayout(false);

    }
    #endregion
  }
}
