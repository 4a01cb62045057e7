/*
 * Each call builds a new window sized to the image, shows it modally and disposes it when it
 * closes; the picture box zooms the image to fill that client area.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Jalvanor.NBM_TS
{
	/// <summary>
	/// Shows an image of a dataset in full size, reduced to fit the screen
	/// </summary>
	public class ImageBox : Office2007FormCustom
	{
		#region Members

		private System.ComponentModel.IContainer components = null;
		private PictureBox pictureBoxImage;

		#endregion

		#region Construction

		private ImageBox()
		{
			InitializeComponent();
		}

		#endregion

		#region Public methods

		/// <summary>
		/// Shows the image modal; Escape or a click closes it
		/// </summary>
		public static DialogResult ShowDialog(Image Img, string Caption)
		{
			using (ImageBox Box = new ImageBox())
			{
				Box.Text = Caption;
				Box.pictureBoxImage.Image = Img;

				// The limit is 90% of the primary screen's working area, and the scale is capped
				// at 1, so images are shrunk but never enlarged; each side is at least 100 pixels.
				// Example: a 1728x936 limit and a 3000x1500 image give a scale of 0.576 and a
				// 1728x864 client area, while a 50x50 image gets 100x100.
				Size szMax = Screen.PrimaryScreen.WorkingArea.Size;
				szMax = new Size(szMax.Width * 9 / 10, szMax.Height * 9 / 10);
				float rScale = Math.Min(1f, Math.Min((float)szMax.Width / Img.Width, (float)szMax.Height / Img.Height));
				Box.ClientSize = new Size(Math.Max(100, (int)(Img.Width * rScale)), Math.Max(100, (int)(Img.Height * rScale)));

				if (OKBox.MainForm != null)
					return Box.ShowDialog(OKBox.MainForm);
				return Box.ShowDialog();
			}
		}

		#endregion

		#region Event handling

		private void pictureBoxImage_Click(object sender, EventArgs e)
		{
			Close();
		}

		/// <summary>
		/// Escape reaches this handler because KeyPreview is set in InitializeComponent.
		/// </summary>
		private void ImageBox_KeyDown(object sender, KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Escape)
				Close();
		}

		#endregion

		#region Dispose and Designer code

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
			this.pictureBoxImage = new System.Windows.Forms.PictureBox();
			((System.ComponentModel.ISupportInitialize)(this.pictureBoxImage)).BeginInit();
			this.SuspendLayout();
			// 
			// pictureBoxImage
			// 
			this.pictureBoxImage.BackColor = System.Drawing.Color.White;
			this.pictureBoxImage.Dock = System.Windows.Forms.DockStyle.Fill;
			this.pictureBoxImage.Name = "pictureBoxImage";
			this.pictureBoxImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom;
			this.pictureBoxImage.TabIndex = 0;
			this.pictureBoxImage.TabStop = false;
			this.pictureBoxImage.Click += new System.EventHandler(this.pictureBoxImage_Click);
			// 
			// ImageBox
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.pictureBoxImage);
			this.KeyPreview = true;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "ImageBox";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.ImageBox_KeyDown);
			((System.ComponentModel.ISupportInitialize)(this.pictureBoxImage)).EndInit();
			this.ResumeLayout(false);
		}

		#endregion
	}
}
