/*
 * Drop-down editor with eight compass buttons for choosing a FadeDirection. The constructor builds
 * the buttons, stores the starting value and colours its button orange. A click parses the
 * direction from the button's name, stores it and closes the drop-down through the editor service,
 * so the caller reads FadeDirection afterwards. On load the button panel is centred.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace DorteRix.Controls.Bars
{
	internal class FadeDirectionTypeEditorControl : UserControl
	{
		private IContainer components;

		private Button buttonNW;

		private Button buttonN;

		private Button buttonNE;

		private Button buttonW;

		private Button buttonSW;

		private Button buttonE;

		private Button buttonS;

		private Button buttonSE;

		private Panel panel;

		private FadeDirection pFadeDirection;

		private IWindowsFormsEditorService pEditorService;

		public FadeDirection FadeDirection
		{
			get
			{
				return this.pFadeDirection;
			}
			set
			{
				this.pFadeDirection = value;
			}
		}

		public FadeDirectionTypeEditorControl(IWindowsFormsEditorService editorService, FadeDirection fadeDirection)
		{
			this.InitializeComponent();
			this.pFadeDirection = fadeDirection;
			this.pEditorService = editorService;
			this.SelectFadeDirectionButton();
		}

		private void button_Click(object sender, EventArgs e)
		{
			Control control = sender as Button;
			// Substring(6) drops the "button" prefix, so "buttonNE" becomes "NE". That must match
			// an enum member name, so renaming a button breaks parsing.
			this.pFadeDirection = (FadeDirection)Enum.Parse(typeof(FadeDirection), control.Name.Substring(6));
			this.pEditorService.CloseDropDown();
		}

		protected override void Dispose(bool disposing)
		{
			try
			{
				if (disposing && this.components != null)
				{
					this.components.Dispose();
				}
				base.Dispose(disposing);
			}
			catch (Exception exception)
			{
				ExceptionHandler.Process(exception);
			}
		}

		private void FadeDirectionTypeEditorControl_Load(object sender, EventArgs e)
		{
			// For a width of 127 and a panel width of 109, (127 - 109) / 2 = 9 is added to Left. A
			// panel wider than the control gives a negative value, which is clamped to 0 below.
			int left = base.Left + (base.Width - this.panel.Width) / 2;
			int top = base.Top + (base.Height - this.panel.Height) / 2;
			if (left < 0)
			{
				left = 0;
			}
			if (top < 0)
			{
				top = 0;
			}
			this.panel.Left = left;
			this.panel.Top = top;
		}

		private void InitializeComponent()
		{
			this.buttonSE = new Button();
			this.buttonS = new Button();
			this.buttonE = new Button();
			this.buttonSW = new Button();
			this.buttonW = new Button();
			this.buttonNE = new Button();
			this.buttonN = new Button();
			this.buttonNW = new Button();
			this.panel = new Panel();
			this.panel.SuspendLayout();
			base.SuspendLayout();
			this.buttonSE.FlatAppearance.BorderSize = 0;
			this.buttonSE.FlatAppearance.CheckedBackColor = Color.FromArgb(255, 224, 192);
			this.buttonSE.FlatAppearance.MouseDownBackColor = Color.FromArgb(255, 128, 0);
			this.buttonSE.FlatAppearance.MouseOverBackColor = Color.FromArgb(255, 255, 192);
			this.buttonSE.FlatStyle = FlatStyle.Flat;
			this.buttonSE.Font = new Font("Arial", 6.75f, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.buttonSE.Location = new Point(72, 70);
			this.buttonSE.Name = "buttonSE";
			this.buttonSE.Size = new Size(30, 30);
			this.buttonSE.TabIndex = 7;
			this.buttonSE.Text = "SE";
			this.buttonSE.UseVisualStyleBackColor = true;
			this.buttonSE.Click += new EventHandler(this.button_Click);
			this.buttonS.FlatAppearance.BorderSize = 0;
			this.buttonS.FlatAppearance.CheckedBackColor = Color.FromArgb(255, 224, 192);
			this.buttonS.FlatAppearance.MouseDownBackColor = Color.FromArgb(255, 128, 0);
			this.buttonS.FlatAppearance.MouseOverBackColor = Color.FromArgb(255, 255, 192);
			this.buttonS.FlatStyle = FlatStyle.Flat;
			this.buttonS.Font = new Font("Arial", 6.75f, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.buttonS.Location = new Point(40, 70);
			this.buttonS.Name = "buttonS";
			this.buttonS.Size = new Size(30, 30);
			this.buttonS.TabIndex = 6;
			this.buttonS.Text = "S";
			this.buttonS.UseVisualStyleBackColor = true;
			this.buttonS.Click += new EventHandler(this.button_Click);
			this.buttonE.FlatAppearance.BorderSize = 0;
			this.buttonE.FlatAppearance.CheckedBackColor = Color.FromArgb(255, 224, 192);
			this.buttonE.FlatAppearance.MouseDownBackColor = Color.FromArgb(255, 128, 0);
			this.buttonE.FlatAppearance.MouseOverBackColor = Color.FromArgb(255, 255, 192);
			this.buttonE.FlatStyle = FlatStyle.Flat;
			this.buttonE.Font = new Font("Arial", 6.75f, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.buttonE.Location = new Point(72, 39);
			this.buttonE.Name = "buttonE";
			this.buttonE.Size = new Size(30, 30);
			this.buttonE.TabIndex = 5;
			this.buttonE.Text = "E";
			this.buttonE.UseVisualStyleBackColor = true;
			this.buttonE.Click += new EventHandler(this.button_Click);
			this.buttonSW.FlatAppearance.BorderSize = 0;
			this.buttonSW.FlatAppearance.CheckedBackColor = Color.FromArgb(255, 224, 192);
			this.buttonSW.FlatAppearance.MouseDownBackColor = Color.FromArgb(255, 128, 0);
			this.buttonSW.FlatAppearance.MouseOverBackColor = Color.FromArgb(255, 255, 192);
			this.buttonSW.FlatStyle = FlatStyle.Flat;
			this.buttonSW.Font = new Font("Arial", 6.75f, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.buttonSW.Location = new Point(8, 70);
			this.buttonSW.Name = "buttonSW";
			this.buttonSW.Size = new Size(30, 30);
			this.buttonSW.TabIndex = 4;
			this.buttonSW.Text = "SW";
			this.buttonSW.UseVisualStyleBackColor = true;
			this.buttonSW.Click += new EventHandler(this.button_Click);
			this.buttonW.FlatAppearance.BorderSize = 0;
			this.buttonW.FlatAppearance.CheckedBackColor = Color.FromArgb(255, 224, 192);
			this.buttonW.FlatAppearance.MouseDownBackColor = Color.FromArgb(255, 128, 0);
			this.buttonW.FlatAppearance.MouseOverBackColor = Color.FromArgb(255, 255, 192);
			this.buttonW.FlatStyle = FlatStyle.Flat;
			this.buttonW.Font = new Font("Arial", 6.75f, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.buttonW.Location = new Point(8, 39);
			this.buttonW.Name = "buttonW";
			this.buttonW.Size = new Size(30, 30);
			this.buttonW.TabIndex = 3;
			this.buttonW.Text = "W";
			this.buttonW.UseVisualStyleBackColor = true;
			this.buttonW.Click += new EventHandler(this.button_Click);
			this.buttonNE.FlatAppearance.BorderSize = 0;
			this.buttonNE.FlatAppearance.CheckedBackColor = Color.FromArgb(255, 224, 192);
			this.buttonNE.FlatAppearance.MouseDownBackColor = Color.FromArgb(255, 128, 0);
			this.buttonNE.FlatAppearance.MouseOverBackColor = Color.FromArgb(255, 255, 192);
			this.buttonNE.FlatStyle = FlatStyle.Flat;
			this.buttonNE.Font = new Font("Arial", 6.75f, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.buttonNE.Location = new Point(72, 8);
			this.buttonNE.Name = "buttonNE";
			this.buttonNE.Size = new Size(30, 30);
			this.buttonNE.TabIndex = 2;
			this.buttonNE.Text = "NE";
			this.buttonNE.UseVisualStyleBackColor = true;
			this.buttonNE.Click += new EventHandler(this.button_Click);
			this.buttonN.FlatAppearance.BorderSize = 0;
			this.buttonN.FlatAppearance.CheckedBackColor = Color.FromArgb(255, 224, 192);
			this.buttonN.FlatAppearance.MouseDownBackColor = Color.FromArgb(255, 128, 0);
			this.buttonN.FlatAppearance.MouseOverBackColor = Color.FromArgb(255, 255, 192);
			this.buttonN.FlatStyle = FlatStyle.Flat;
			this.buttonN.Font = new Font("Arial", 6.75f, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.buttonN.Location = new Point(40, 8);
			this.buttonN.Name = "buttonN";
			this.buttonN.Size = new Size(30, 30);
			this.buttonN.TabIndex = 1;
			this.buttonN.Text = "N";
			this.buttonN.UseVisualStyleBackColor = true;
			this.buttonN.Click += new EventHandler(this.button_Click);
			this.buttonNW.FlatAppearance.BorderSize = 0;
			this.buttonNW.FlatAppearance.CheckedBackColor = Color.FromArgb(255, 224, 192);
			this.buttonNW.FlatAppearance.MouseDownBackColor = Color.FromArgb(255, 128, 0);
			this.buttonNW.FlatAppearance.MouseOverBackColor = Color.FromArgb(255, 255, 192);
			this.buttonNW.FlatStyle = FlatStyle.Flat;
			this.buttonNW.Font = new Font("Arial", 6.75f, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.buttonNW.Location = new Point(8, 8);
			this.buttonNW.Name = "buttonNW";
			this.buttonNW.Size = new Size(30, 30);
			this.buttonNW.TabIndex = 0;
			this.buttonNW.Text = "NW";
			this.buttonNW.UseVisualStyleBackColor = true;
			this.buttonNW.Click += new EventHandler(this.button_Click);
			this.panel.Controls.Add(this.buttonNW);
			this.panel.Controls.Add(this.buttonSE);
			this.panel.Controls.Add(this.buttonN);
			this.panel.Controls.Add(this.buttonS);
			this.panel.Controls.Add(this.buttonNE);
			this.panel.Controls.Add(this.buttonE);
			this.panel.Controls.Add(this.buttonW);
			this.panel.Controls.Add(this.buttonSW);
			this.panel.Location = new Point(8, 8);
			this.panel.Name = "panel";
			this.panel.Size = new Size(109, 103);
			this.panel.TabIndex = 8;
			base.AutoScaleDimensions = new SizeF(6f, 13f);
			base.AutoScaleMode = AutoScaleMode.Font;
			base.Controls.Add(this.panel);
			base.Name = "FadeDirectionTypeEditorControl";
			base.Size = new Size(127, 117);
			base.Load += new EventHandler(this.FadeDirectionTypeEditorControl_Load);
			this.panel.ResumeLayout(false);
			base.ResumeLayout(false);
		}

		private void SelectFadeDirectionButton()
		{
			Color orange = Color.Orange;
			// At most one button is highlighted. A value outside the eight cases leaves all
			// buttons plain.
			switch (this.pFadeDirection)
			{
				case FadeDirection.N:
				{
					this.buttonN.BackColor = orange;
					break;
				}
				case FadeDirection.NE:
				{
					this.buttonNE.BackColor = orange;
					break;
				}
				case FadeDirection.E:
				{
					this.buttonE.BackColor = orange;
					break;
				}
				case FadeDirection.SE:
				{
					this.buttonSE.BackColor = orange;
					break;
				}
				case FadeDirection.S:
				{
					this.buttonS.BackColor = orange;
					break;
				}
				case FadeDirection.SW:
				{
					this.buttonSW.BackColor = orange;
					break;
				}
				case FadeDirection.W:
				{
					this.buttonW.BackColor = orange;
					break;
				}
				case FadeDirection.NW:
				{
					this.buttonNW.BackColor = orange;
					break;
				}
			}
		}
	}
}
