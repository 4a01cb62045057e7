/*
 * Shows a fixed-size, centred window with the logo, the product name and a version line; the
 * constructor builds the controls and then replaces the placeholder version text.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Jalvanor.NBM_TS
{
	/// <summary>
	/// Shown by CApplicationStarter with the version from NBM-TS.ver while the main window loads;
	/// the main window closes it.
	/// </summary>
	public class SplashScreen : Form
	{
		#region Members

		private System.ComponentModel.IContainer components = null;
		private System.Windows.Forms.PictureBox pictureBoxLogo;
		private System.Windows.Forms.Label labelProductName;
		private System.Windows.Forms.Label labelVersion;

		#endregion

		#region Construction

		public SplashScreen( Version AppVersion, string AppVersionExt )
		{
			InitializeComponent( );

			labelVersion.Text = "NBM-TS Version " + AppVersion.ToString( 3 ) + AppVersionExt;
		}

		#endregion

		#region Dispose and Designer code

		protected override void Dispose( bool disposing )
		{
			if ( disposing && ( components != null ) )
			{
				components.Dispose( );
			}
			base.Dispose( disposing );
		}

		private void InitializeComponent( )
		{
			this.pictureBoxLogo = new System.Windows.Forms.PictureBox( );
			this.labelProductName = new System.Windows.Forms.Label( );
			this.labelVersion = new System.Windows.Forms.Label( );
			( ( System.ComponentModel.ISupportInitialize )( this.pictureBoxLogo ) ).BeginInit( );
			this.SuspendLayout( );
			// 
			// pictureBoxLogo
			// 
			this.pictureBoxLogo.Image = global::Jalvanor.Properties.Resources.JalvanorLogoWhiteBG;
			this.pictureBoxLogo.Location = new System.Drawing.Point( 12, 12 );
			this.pictureBoxLogo.Name = "pictureBoxLogo";
			this.pictureBoxLogo.Size = new System.Drawing.Size( 376, 120 );
			this.pictureBoxLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom;
			this.pictureBoxLogo.TabStop = false;
			// 
			// labelProductName
			// 
			this.labelProductName.Font = new System.Drawing.Font( "Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold );
			this.labelProductName.Location = new System.Drawing.Point( 12, 140 );
			this.labelProductName.Name = "labelProductName";
			this.labelProductName.Size = new System.Drawing.Size( 376, 23 );
			this.labelProductName.Text = "Jalvanor Broadband Field Meter - Transfer Software";
			this.labelProductName.TextAlign = System.Drawing.ContentAlignment.TopCenter;
			// 
			// labelVersion
			// 
			this.labelVersion.Location = new System.Drawing.Point( 12, 166 );
			this.labelVersion.Name = "labelVersion";
			this.labelVersion.Size = new System.Drawing.Size( 376, 23 );
			this.labelVersion.Text = "labelVersion";
			this.labelVersion.TextAlign = System.Drawing.ContentAlignment.TopCenter;
			// 
			// SplashScreen
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF( 6F, 13F );
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.White;
			this.ClientSize = new System.Drawing.Size( 400, 200 );
			this.Controls.Add( this.labelVersion );
			this.Controls.Add( this.labelProductName );
			this.Controls.Add( this.pictureBoxLogo );
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			this.ControlBox = false;
			this.Name = "SplashScreen";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "NBM-TS";
			( ( System.ComponentModel.ISupportInitialize )( this.pictureBoxLogo ) ).EndInit( );
			this.ResumeLayout( false );
		}

		#endregion
	}
}
