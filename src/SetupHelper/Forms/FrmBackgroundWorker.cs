/*
 * Runs a caller-supplied BackgroundWorker behind a dialog. The constructor stores the worker and
 * its argument and subscribes to completion. The Shown event starts the work, and the completion
 * handler sets DialogResult and closes the form. The worker must not already be busy when the
 * dialog appears, because RunWorkerAsync throws in that case.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace SetupHelper.Forms
{
	/// <summary>
	/// Shows a message while a background worker runs, started with the given argument once the
	/// dialog is shown. The dialog closes itself when the work ends: OK when it ended without an
	/// error and was not cancelled, Abort otherwise.
	/// </summary>
	public class FrmBackgroundWorker : Form
	{
		private System.ComponentModel.IContainer components = null;
		private System.Windows.Forms.Label lblMessage;
		private System.Windows.Forms.ProgressBar progressBar;

		private BackgroundWorker m_Worker;
		private object m_Argument;

		public FrmBackgroundWorker(BackgroundWorker worker, object argument, string title, string message)
		{
			InitializeComponent();

			m_Worker = worker;
			m_Argument = argument;
			this.Text = title;
			this.lblMessage.Text = message;
			// Subscribed once per dialog. Reusing the same worker for several dialogs leaves
			// earlier handlers attached.
			m_Worker.RunWorkerCompleted += new RunWorkerCompletedEventHandler(worker_RunWorkerCompleted);
		}

		private void FrmBackgroundWorker_Shown(object sender, EventArgs e)
		{
			// Starting on Shown rather than in the constructor means completion cannot close the
			// form before it has been displayed.
			m_Worker.RunWorkerAsync(m_Argument);
		}

		private void worker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
		{
			// An exception thrown in DoWork arrives here as e.Error and yields Abort. A ShowDialog
			// caller reads the resulting DialogResult.
			this.DialogResult = (e.Error == null && !e.Cancelled) ? DialogResult.OK : DialogResult.Abort;
			this.Close();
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
			this.lblMessage = new System.Windows.Forms.Label();
			this.progressBar = new System.Windows.Forms.ProgressBar();
			this.SuspendLayout();
			// 
			// lblMessage
			// 
			this.lblMessage.Location = new System.Drawing.Point(12, 12);
			this.lblMessage.Name = "lblMessage";
			this.lblMessage.Size = new System.Drawing.Size(392, 40);
			this.lblMessage.TabIndex = 0;
			// 
			// progressBar
			// 
			this.progressBar.Location = new System.Drawing.Point(12, 58);
			this.progressBar.Name = "progressBar";
			this.progressBar.Size = new System.Drawing.Size(392, 18);
			this.progressBar.Style = System.Windows.Forms.ProgressBarStyle.Marquee;
			this.progressBar.TabIndex = 1;
			// 
			// FrmBackgroundWorker
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(416, 90);
			this.ControlBox = false;
			this.Controls.Add(this.progressBar);
			this.Controls.Add(this.lblMessage);
			this.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "FrmBackgroundWorker";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.TopMost = true;
			this.Shown += new System.EventHandler(this.FrmBackgroundWorker_Shown);
			this.ResumeLayout(false);

		}
	}
}
