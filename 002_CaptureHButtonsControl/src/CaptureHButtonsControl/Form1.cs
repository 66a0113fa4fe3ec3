/*
 * Shows a fixed trial notice with two labels on a blue background and a Close button. The
 * constructor must call InitializeComponent before the form is shown, because that method creates
 * the labels and button and wires the Click and Load handlers.
 */
namespace CaptureHButtonsControl
{
	using System;
	using System.Drawing;
	using System.ComponentModel;
	using System.Windows.Forms;

	/// <summary>
	/// Summary description for Form1.
	/// </summary>
	public class Form1 : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Button butClose;

		public Form1()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			base.Dispose(disposing);
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            this.butClose = new System.Windows.Forms.Button();
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            // 
            // butClose
            // 
            this.butClose.Location = new System.Drawing.Point(80, 208);
            this.butClose.Text = "Close";
            this.butClose.Click += new System.EventHandler(this.butClose_Click);
            // 
            // label1
            // 
            this.label1.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular);
            this.label1.Location = new System.Drawing.Point(16, 56);
            this.label1.Size = new System.Drawing.Size(216, 112);
            this.label1.Text = "You are using a TRIAL version of CaptureHButtons.  This software requires a softw" +
                "are license from DorveRo.   You may purchase a license at www.DorveRo.co" +
                "m/CaptureHButtons";
            // 
            // label2
            // 
            this.label2.Font = new System.Drawing.Font("Tahoma", 11.25F, System.Drawing.FontStyle.Bold);
            this.label2.Location = new System.Drawing.Point(16, 16);
            this.label2.Size = new System.Drawing.Size(216, 24);
            this.label2.Text = "TRIAL VERSION ONLY";
            this.label2.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            // 
            // Form1
            // 
            this.BackColor = System.Drawing.Color.DeepSkyBlue;
            this.Controls.Add(this.label2);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.butClose);
            this.Text = "CaptureHButtons";
            this.Load += new System.EventHandler(this.Form1_Load);
		}
		#endregion

		private void butClose_Click(object sender, System.EventArgs e)
		{
			// Disposing the form destroys its window and controls, so the same instance cannot be
			// shown again.
			Dispose();
		}

		private void Form1_Load(object sender, System.EventArgs e)
		{
        
		}
	}
}
