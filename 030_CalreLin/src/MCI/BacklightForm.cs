/*
 * Windows Forms dialog for backlight settings. It has a logo toggle button, an indicator group
 * with Off, On, Flash, Dim and Bright radio buttons, three vertical track bars, each over a
 * read-only text box, and a startup delay box in milliseconds. InitializeComponent creates, places
 * and nests every control. The Load handler then builds the CompanyLogo record from fixed values.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace MCI
{
	public class BacklightForm : System.Windows.Forms.Form
	{
		/// <summary>
		/// Stays null until the Load event runs, so code that runs between the constructor and Load
		/// finds no record.
		/// </summary>
		protected Backlight CompanyLogo;

		internal System.Windows.Forms.GroupBox GroupBox2;
		internal System.Windows.Forms.RadioButton RadioButton4;
		internal System.Windows.Forms.RadioButton RadioButton6;
		internal System.Windows.Forms.RadioButton radioButton1;
		internal System.Windows.Forms.RadioButton RadioButton5;
		internal System.Windows.Forms.RadioButton RadioButton3;
		internal System.Windows.Forms.TrackBar TrackBar2;
		internal System.Windows.Forms.TextBox TextBox2;
		internal System.Windows.Forms.TrackBar IndicatorFlashRate;
		internal System.Windows.Forms.TextBox TextBox5;
		internal System.Windows.Forms.TrackBar TrackBar1;
		internal System.Windows.Forms.TextBox TextBox1;
		internal System.Windows.Forms.GroupBox GroupBox3;
		internal System.Windows.Forms.TextBox TextBox4;
		internal System.Windows.Forms.Label Label5;
		internal System.Windows.Forms.Label Label4;
		private System.Windows.Forms.GroupBox groupBox1;
		internal System.Windows.Forms.CheckBox CompanyLogoCheckBox;
		private System.Windows.Forms.GroupBox groupBox4;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components;

		public BacklightForm()
		{
			//This call is required by the Windows Form Designer.
			InitializeComponent();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		[System.Runtime.ExceptionServices.HandleProcessCorruptedStateExceptions]
		protected override void Dispose(bool disposing)
		{
			// Owned components are released only on an explicit Dispose, not on the finalizer
			// path.
			if (disposing)
			{
				// InitializeComponent never assigns components, so this check keeps Dispose from
				// dereferencing null.
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new ComponentResourceManager(typeof(MCI.BacklightForm));
			this.GroupBox2 = new System.Windows.Forms.GroupBox();
			this.RadioButton4 = new System.Windows.Forms.RadioButton();
			this.RadioButton6 = new System.Windows.Forms.RadioButton();
			radioButton1 = new System.Windows.Forms.RadioButton();
			this.RadioButton5 = new System.Windows.Forms.RadioButton();
			this.RadioButton3 = new System.Windows.Forms.RadioButton();
			this.TrackBar2 = new System.Windows.Forms.TrackBar();
			this.TextBox2 = new System.Windows.Forms.TextBox();
			this.IndicatorFlashRate = new System.Windows.Forms.TrackBar();
			this.TextBox5 = new System.Windows.Forms.TextBox();
			this.TrackBar1 = new System.Windows.Forms.TrackBar();
			this.TextBox1 = new System.Windows.Forms.TextBox();
			this.GroupBox3 = new System.Windows.Forms.GroupBox();
			this.TextBox4 = new System.Windows.Forms.TextBox();
			this.Label5 = new System.Windows.Forms.Label();
			this.Label4 = new System.Windows.Forms.Label();
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.CompanyLogoCheckBox = new System.Windows.Forms.CheckBox();
			this.groupBox4 = new System.Windows.Forms.GroupBox();
			this.GroupBox2.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)this.TrackBar2).BeginInit();
			((System.ComponentModel.ISupportInitialize)this.IndicatorFlashRate).BeginInit();
			((System.ComponentModel.ISupportInitialize)this.TrackBar1).BeginInit();
			this.GroupBox3.SuspendLayout();
			this.groupBox1.SuspendLayout();
			this.SuspendLayout();
			// 
			// GroupBox2
			// 
			this.GroupBox2.Controls.Add(this.RadioButton4);
			this.GroupBox2.Controls.Add(this.RadioButton6);
			this.GroupBox2.Controls.Add(this.radioButton1);
			this.GroupBox2.Controls.Add(this.RadioButton5);
			this.GroupBox2.Controls.Add(this.RadioButton3);
			this.GroupBox2.Controls.Add(this.TrackBar2);
			this.GroupBox2.Controls.Add(this.TextBox2);
			this.GroupBox2.Controls.Add(this.IndicatorFlashRate);
			this.GroupBox2.Controls.Add(this.TextBox5);
			this.GroupBox2.Controls.Add(this.TrackBar1);
			this.GroupBox2.Controls.Add(this.TextBox1);
			this.GroupBox2.Location = new System.Drawing.Point(490, 69);
			this.GroupBox2.Name = "GroupBox2";
			this.GroupBox2.Size = new System.Drawing.Size(165, 203);
			this.GroupBox2.TabIndex = 7;
			this.GroupBox2.TabStop = false;
			this.GroupBox2.Text = "Selected Indicator Name";
			this.GroupBox2.UseCompatibleTextRendering = true;
			// 
			// RadioButton4
			// 
			this.RadioButton4.AutoSize = true;
			this.RadioButton4.Location = new System.Drawing.Point(8, 21);
			this.RadioButton4.Name = "RadioButton4";
			this.RadioButton4.Size = new System.Drawing.Size(39, 17);
			this.RadioButton4.TabIndex = 3;
			this.RadioButton4.TabStop = true;
			this.RadioButton4.Text = "Off";
			this.RadioButton4.UseVisualStyleBackColor = true;
			// 
			// RadioButton6
			// 
			this.RadioButton6.AutoSize = true;
			this.RadioButton6.Location = new System.Drawing.Point(106, 21);
			this.RadioButton6.Name = "RadioButton6";
			this.RadioButton6.Size = new System.Drawing.Size(50, 17);
			this.RadioButton6.TabIndex = 2;
			this.RadioButton6.TabStop = true;
			this.RadioButton6.Text = "Flash";
			this.RadioButton6.UseVisualStyleBackColor = true;
			// 
			// radioButton1
			// 
			this.radioButton1.AutoSize = true;
			this.radioButton1.Location = new System.Drawing.Point(58, 54);
			this.radioButton1.Name = "radioButton1";
			this.radioButton1.Size = new System.Drawing.Size(52, 17);
			this.radioButton1.TabIndex = 2;
			this.radioButton1.TabStop = true;
			this.radioButton1.Text = "Bright";
			this.radioButton1.UseVisualStyleBackColor = true;
			// 
			// RadioButton5
			// 
			this.RadioButton5.AutoSize = true;
			this.RadioButton5.Location = new System.Drawing.Point(57, 21);
			this.RadioButton5.Name = "RadioButton5";
			this.RadioButton5.Size = new System.Drawing.Size(39, 17);
			this.RadioButton5.TabIndex = 2;
			this.RadioButton5.TabStop = true;
			this.RadioButton5.Text = "On";
			this.RadioButton5.UseVisualStyleBackColor = true;
			// 
			// RadioButton3
			// 
			this.RadioButton3.AutoSize = true;
			this.RadioButton3.Location = new System.Drawing.Point(8, 54);
			this.RadioButton3.Name = "RadioButton3";
			this.RadioButton3.Size = new System.Drawing.Size(43, 17);
			this.RadioButton3.TabIndex = 2;
			this.RadioButton3.TabStop = true;
			this.RadioButton3.Text = "Dim";
			this.RadioButton3.UseVisualStyleBackColor = true;
			// 
			// TrackBar2
			// 
			this.TrackBar2.AutoSize = false;
			this.TrackBar2.CausesValidation = false;
			this.TrackBar2.Location = new System.Drawing.Point(60, 77);
			this.TrackBar2.Name = "TrackBar2";
			this.TrackBar2.Orientation = System.Windows.Forms.Orientation.Vertical;
			this.TrackBar2.Size = new System.Drawing.Size(27, 84);
			this.TrackBar2.TabIndex = 0;
			this.TrackBar2.TabStop = false;
			this.TrackBar2.TickStyle = System.Windows.Forms.TickStyle.None;
			// 
			// TextBox2
			// 
			this.TextBox2.Location = new System.Drawing.Point(60, 167);
			this.TextBox2.Name = "TextBox2";
			this.TextBox2.ReadOnly = true;
			this.TextBox2.Size = new System.Drawing.Size(27, 20);
			this.TextBox2.TabIndex = 0;
			this.TextBox2.TabStop = false;
			// 
			// IndicatorFlashRate
			// 
			this.IndicatorFlashRate.AutoSize = false;
			this.IndicatorFlashRate.CausesValidation = false;
			this.IndicatorFlashRate.Location = new System.Drawing.Point(119, 54);
			this.IndicatorFlashRate.Name = "IndicatorFlashRate";
			this.IndicatorFlashRate.Orientation = System.Windows.Forms.Orientation.Vertical;
			this.IndicatorFlashRate.Size = new System.Drawing.Size(27, 107);
			this.IndicatorFlashRate.TabIndex = 0;
			this.IndicatorFlashRate.TabStop = false;
			this.IndicatorFlashRate.TickStyle = System.Windows.Forms.TickStyle.None;
			// 
			// TextBox5
			// 
			this.TextBox5.Location = new System.Drawing.Point(119, 167);
			this.TextBox5.Name = "TextBox5";
			this.TextBox5.ReadOnly = true;
			this.TextBox5.Size = new System.Drawing.Size(27, 20);
			this.TextBox5.TabIndex = 0;
			this.TextBox5.TabStop = false;
			// 
			// TrackBar1
			// 
			this.TrackBar1.AutoSize = false;
			this.TrackBar1.CausesValidation = false;
			this.TrackBar1.Location = new System.Drawing.Point(16, 77);
			this.TrackBar1.Name = "TrackBar1";
			this.TrackBar1.Orientation = System.Windows.Forms.Orientation.Vertical;
			this.TrackBar1.Size = new System.Drawing.Size(27, 84);
			this.TrackBar1.TabIndex = 0;
			this.TrackBar1.TabStop = false;
			this.TrackBar1.TickStyle = System.Windows.Forms.TickStyle.None;
			// 
			// TextBox1
			// 
			this.TextBox1.Location = new System.Drawing.Point(16, 167);
			this.TextBox1.Name = "TextBox1";
			this.TextBox1.ReadOnly = true;
			this.TextBox1.Size = new System.Drawing.Size(27, 20);
			this.TextBox1.TabIndex = 0;
			this.TextBox1.TabStop = false;
			// 
			// GroupBox3
			// 
			this.GroupBox3.Controls.Add(this.TextBox4);
			this.GroupBox3.Controls.Add(this.Label5);
			this.GroupBox3.Controls.Add(this.Label4);
			this.GroupBox3.Location = new System.Drawing.Point(490, 13);
			this.GroupBox3.Name = "GroupBox3";
			this.GroupBox3.Size = new System.Drawing.Size(165, 50);
			this.GroupBox3.TabIndex = 11;
			this.GroupBox3.TabStop = false;
			this.GroupBox3.Text = "Startup";
			// 
			// TextBox4
			// 
			this.TextBox4.Location = new System.Drawing.Point(57, 19);
			this.TextBox4.Name = "TextBox4";
			this.TextBox4.Size = new System.Drawing.Size(53, 20);
			this.TextBox4.TabIndex = 8;
			// 
			// Label5
			// 
			this.Label5.AutoSize = true;
			this.Label5.Location = new System.Drawing.Point(116, 22);
			this.Label5.Name = "Label5";
			this.Label5.Size = new System.Drawing.Size(34, 13);
			this.Label5.TabIndex = 9;
			this.Label5.Text = "mSec";
			// 
			// Label4
			// 
			this.Label4.AutoSize = true;
			this.Label4.Location = new System.Drawing.Point(17, 23);
			this.Label4.Name = "Label4";
			this.Label4.Size = new System.Drawing.Size(34, 13);
			this.Label4.TabIndex = 7;
			this.Label4.Text = "Delay";
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.CompanyLogoCheckBox);
			this.groupBox1.Location = new System.Drawing.Point(13, 13);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new System.Drawing.Size(460, 558);
			this.groupBox1.TabIndex = 12;
			this.groupBox1.TabStop = false;
			this.groupBox1.Text = "Back-Light Label";
			// 
			// CompanyLogoCheckBox
			// 
			this.CompanyLogoCheckBox.Appearance = System.Windows.Forms.Appearance.Button;
			this.CompanyLogoCheckBox.CheckAlign = System.Drawing.ContentAlignment.TopLeft;
			this.CompanyLogoCheckBox.FlatAppearance.BorderColor = System.Drawing.Color.White;
			this.CompanyLogoCheckBox.FlatAppearance.BorderSize = 0;
			this.CompanyLogoCheckBox.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.GradientActiveCaption;
			this.CompanyLogoCheckBox.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ActiveCaption;
			this.CompanyLogoCheckBox.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.GradientActiveCaption;
			this.CompanyLogoCheckBox.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.CompanyLogoCheckBox.Image = ((System.Drawing.Image)(resources.GetObject("CompanyLogoCheckBox.Image")));
			this.CompanyLogoCheckBox.ImageAlign = System.Drawing.ContentAlignment.TopCenter;
			this.CompanyLogoCheckBox.Location = new System.Drawing.Point(281, 19);
			this.CompanyLogoCheckBox.Name = "CompanyLogoCheckBox";
			this.CompanyLogoCheckBox.Size = new System.Drawing.Size(163, 120);
			this.CompanyLogoCheckBox.TabIndex = 4;
			this.CompanyLogoCheckBox.TabStop = false;
			this.CompanyLogoCheckBox.Tag = "";
			this.CompanyLogoCheckBox.Text = "Company Logo";
			this.CompanyLogoCheckBox.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage;
			this.CompanyLogoCheckBox.UseVisualStyleBackColor = true;
			// 
			// groupBox4
			// 
			this.groupBox4.Location = new System.Drawing.Point(490, 289);
			this.groupBox4.Name = "groupBox4";
			this.groupBox4.Size = new System.Drawing.Size(165, 100);
			this.groupBox4.TabIndex = 13;
			this.groupBox4.TabStop = false;
			this.groupBox4.Text = "groupBox4";
			// 
			// BacklightForm
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.White;
			this.ClientSize = new System.Drawing.Size(668, 588);
			this.Controls.Add(this.groupBox4);
			this.Controls.Add(this.groupBox1);
			this.Controls.Add(this.GroupBox3);
			this.Controls.Add(this.GroupBox2);
			this.MaximizeBox = false;
			this.Name = "BacklightForm";
			this.Text = "BacklightForm";
			this.Load += new System.EventHandler(this.BacklightForm_Load);
			this.GroupBox2.ResumeLayout(false);
			this.GroupBox2.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.TrackBar2)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.IndicatorFlashRate)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.TrackBar1)).EndInit();
			this.GroupBox3.ResumeLayout(false);
			this.GroupBox3.PerformLayout();
			this.groupBox1.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		/// <summary>
		/// Builds the logo record with number 1, Red, dim 25, bright 75 and flash rate 0; none of
		/// these values are written into the form's controls.
		/// </summary>
		private void BacklightForm_Load(System.Object sender, System.EventArgs e)
		{
			//Front panel backlight settings
			CompanyLogo = new Backlight("Company Logo", 1, "Tester Power ON", Backlight.eColor.Red, 25, 75, 0);
		}
	}
}
