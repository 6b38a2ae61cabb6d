/*
 * Shows a modal dialog that edits a DrawListProperties set. On load it fills color, width, text
 * and de-interlace controls from the properties, showing "??" for any property that is not
 * defined. User changes mark the matching property defined, while _vInit stops changes made during
 * filling from doing so. OK writes all four control values back and closes; Cancel closes without
 * writing.
 */
namespace DALDATOR.Core.Classes
{
	using System;
	using System.Drawing;
	using System.ComponentModel;
	using System.Windows.Forms;

	public class PropertiesDialog : System.Windows.Forms.Form
	{
		const string _ConstUndefined = "??";
		/// <summary>
		/// Widths 1 to 5 are offered, and combo index i stands for width i + 1.
		/// </summary>
		const int _ConstMaxWidth = 5;

		private DrawListProperties _vProperties;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.TextBox textBox_Text;
		private System.Windows.Forms.Button button1;
		private System.Windows.Forms.Button button_Default;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.CheckBox checkBox1;
		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.ComboBox comboBox_DeInterlace;
		private System.Windows.Forms.Label label_DeInterlace;
		private System.Windows.Forms.Label label5;
		/// <summary>
		/// True only while InitUI fills the controls, so the change handlers it triggers leave
		/// Defined alone.
		/// </summary>
		private bool _vInit;
		/// <summary>
		/// Must be set before the form loads, because InitUI reads every property from it.
		/// </summary>
		public DrawListProperties Properties
		{
			get { return _vProperties; }
			set { _vProperties = value; }
		}

		private void InitUI()
		{
			_vInit = true;

			InitColor();
			InitWidth();
			InitText();
			InitDeInterlace();

			_vInit = false;
		}

		private void InitWidth()
		{
			ComboBox_Width.Items.Clear();
			for (int i = 1; i <= _ConstMaxWidth; i++)
			{
				ComboBox_Width.Items.Add(i.ToString(System.Globalization.CultureInfo.InvariantCulture));
			}
			Label_Width.Text = "";
			if (!_vProperties.WidthProperty.Defined)
				Label_Width.Text = _ConstUndefined;
			else
			{
				// Maps a stored width to its index, e.g. width 3 selects index 2; the selection
				// raises TextChanged, which writes 3 into Label_Width.
				ComboBox_Width.SelectedIndex = (int)(_vProperties.WidthProperty).value -1;
			}
		}

		private void InitColor()
		{
			Label_Color.Text = "";
			if (!_vProperties.ColorProperty.Defined)
				Label_Color.Text = _ConstUndefined;
			else
				Label_Color.BackColor =  (Color)_vProperties.ColorProperty.value;
		}
		private void InitText()
		{
			textBox_Text.Text = "";
			if (!_vProperties.TextProperty.Defined)
				textBox_Text.Text = _ConstUndefined;
			else
			{
				textBox_Text.Text = (string)_vProperties.TextProperty.value;
			}
		}
		private void InitDeInterlace()
		{
			label_DeInterlace.Text = "";
			if (!_vProperties.DeInterlaceProperty.Defined)
			{
				DALDATOR.Core.Classes.Basics.InitComboBox(ref comboBox_DeInterlace, System.Enum.GetNames(typeof(DALDATOR.Core.Enums.DeInterlace)), " ");
				label_DeInterlace.Text = _ConstUndefined;
			}
			else
			{
				DALDATOR.Core.Classes.Basics.InitComboBox(ref comboBox_DeInterlace, System.Enum.GetNames(typeof(DALDATOR.Core.Enums.DeInterlace)), _vProperties.DeInterlaceProperty.value.ToString());
				label_DeInterlace.Text = _vProperties.DeInterlaceProperty.value.ToString();
			}
		}
		/// <summary>
		/// Writes every control back whatever its Defined state. Width is the index plus one. The
		/// de-interlace value is parsed from the selected index as a number, so index 2 gives the
		/// enum value whose underlying number is 2.
		/// </summary>
		private void ReadValues()
		{
			this.Properties.ColorProperty.ReadValue(Label_Color.BackColor);
			this.Properties.WidthProperty.ReadValue(ComboBox_Width.SelectedIndex + 1);
			this.Properties.TextProperty.ReadValue(textBox_Text.Text);
			this.Properties.DeInterlaceProperty.ReadValue(System.Enum.Parse(typeof(DALDATOR.Core.Enums.DeInterlace), comboBox_DeInterlace.SelectedIndex.ToString()));
		}

		 

		
 
		private System.Windows.Forms.Button Button_OK;
		private System.Windows.Forms.Button Button_Cancel;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Label Label_Color;
		private System.Windows.Forms.Button Button_SelectColor;
		private System.Windows.Forms.Label Label_Width;
		private System.Windows.Forms.ComboBox ComboBox_Width;

		
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		
		public PropertiesDialog()
		{
			//
			// Required for Win Form Designer support
			//
			InitializeComponent();
			StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
		}
		
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		
		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.Button_OK = new System.Windows.Forms.Button();
			this.Button_Cancel = new System.Windows.Forms.Button();
			this.label1 = new System.Windows.Forms.Label();
			this.label2 = new System.Windows.Forms.Label();
			this.Label_Color = new System.Windows.Forms.Label();
			this.Button_SelectColor = new System.Windows.Forms.Button();
			this.Label_Width = new System.Windows.Forms.Label();
			this.ComboBox_Width = new System.Windows.Forms.ComboBox();
			this.label3 = new System.Windows.Forms.Label();
			this.textBox_Text = new System.Windows.Forms.TextBox();
			this.button1 = new System.Windows.Forms.Button();
			this.button_Default = new System.Windows.Forms.Button();
			this.label4 = new System.Windows.Forms.Label();
			this.checkBox1 = new System.Windows.Forms.CheckBox();
			this.panel1 = new System.Windows.Forms.Panel();
			this.comboBox_DeInterlace = new System.Windows.Forms.ComboBox();
			this.label_DeInterlace = new System.Windows.Forms.Label();
			this.label5 = new System.Windows.Forms.Label();
			this.panel1.SuspendLayout();
			this.SuspendLayout();
			// 
			// Button_OK
			// 
			this.Button_OK.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.Button_OK.Location = new System.Drawing.Point(89, 171);
			this.Button_OK.Name = "Button_OK";
			this.Button_OK.Size = new System.Drawing.Size(80, 28);
			this.Button_OK.TabIndex = 0;
			this.Button_OK.Text = "OK";
			this.Button_OK.Click += new System.EventHandler(this.Button_OK_Click);
			// 
			// Button_Cancel
			// 
			this.Button_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.Button_Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.Button_Cancel.Location = new System.Drawing.Point(169, 171);
			this.Button_Cancel.Name = "Button_Cancel";
			this.Button_Cancel.Size = new System.Drawing.Size(80, 28);
			this.Button_Cancel.TabIndex = 1;
			this.Button_Cancel.Text = "Cancel";
			this.Button_Cancel.Click += new System.EventHandler(this.Button_Cancel_Click);
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(10, 5);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(67, 21);
			this.label1.TabIndex = 2;
			this.label1.Text = "Color";
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(10, 40);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(67, 21);
			this.label2.TabIndex = 3;
			this.label2.Text = "Width";
			// 
			// Label_Color
			// 
			this.Label_Color.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.Label_Color.Location = new System.Drawing.Point(84, 5);
			this.Label_Color.Name = "Label_Color";
			this.Label_Color.Size = new System.Drawing.Size(80, 21);
			this.Label_Color.TabIndex = 4;
			this.Label_Color.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// Button_SelectColor
			// 
			this.Button_SelectColor.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.Button_SelectColor.Location = new System.Drawing.Point(184, 5);
			this.Button_SelectColor.Name = "Button_SelectColor";
			this.Button_SelectColor.Size = new System.Drawing.Size(60, 28);
			this.Button_SelectColor.TabIndex = 5;
			this.Button_SelectColor.Text = "...";
			this.Button_SelectColor.Click += new System.EventHandler(this.Button_SelectColor_Click);
			// 
			// Label_Width
			// 
			this.Label_Width.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.Label_Width.Location = new System.Drawing.Point(84, 40);
			this.Label_Width.Name = "Label_Width";
			this.Label_Width.Size = new System.Drawing.Size(80, 21);
			this.Label_Width.TabIndex = 6;
			this.Label_Width.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// ComboBox_Width
			// 
			this.ComboBox_Width.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ComboBox_Width.Location = new System.Drawing.Point(184, 40);
			this.ComboBox_Width.Name = "ComboBox_Width";
			this.ComboBox_Width.Size = new System.Drawing.Size(60, 21);
			this.ComboBox_Width.TabIndex = 7;
			this.ComboBox_Width.TextChanged += new System.EventHandler(this.ComboBox_PenWidth_SelectedIndexChanged);
			// 
			// label3
			// 
			this.label3.Location = new System.Drawing.Point(10, 75);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(67, 21);
			this.label3.TabIndex = 3;
			this.label3.Text = "Text";
			// 
			// textBox_Text
			// 
			this.textBox_Text.Location = new System.Drawing.Point(83, 72);
			this.textBox_Text.Name = "textBox_Text";
			this.textBox_Text.Size = new System.Drawing.Size(81, 20);
			this.textBox_Text.TabIndex = 8;
			this.textBox_Text.TextChanged += new System.EventHandler(this.TextBox_Text_TextChanged);
			// 
			// button1
			// 
			this.button1.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.button1.Location = new System.Drawing.Point(184, 72);
			this.button1.Name = "button1";
			this.button1.Size = new System.Drawing.Size(60, 28);
			this.button1.TabIndex = 0;
			this.button1.Text = "Font";
			this.button1.Click += new System.EventHandler(this.Button_Font_Click);
			// 
			// button_Default
			// 
			this.button_Default.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.button_Default.Location = new System.Drawing.Point(11, 171);
			this.button_Default.Name = "button_Default";
			this.button_Default.Size = new System.Drawing.Size(60, 28);
			this.button_Default.TabIndex = 0;
			this.button_Default.Text = "Default";
			this.button_Default.Click += new System.EventHandler(this.Button_Default_Click);
			// 
			// label4
			// 
			this.label4.Location = new System.Drawing.Point(16, 145);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(67, 21);
			this.label4.TabIndex = 3;
			this.label4.Text = "Enabled";
			// 
			// checkBox1
			// 
			this.checkBox1.AutoSize = true;
			this.checkBox1.Enabled = false;
			this.checkBox1.Location = new System.Drawing.Point(89, 144);
			this.checkBox1.Name = "checkBox1";
			this.checkBox1.Size = new System.Drawing.Size(15, 14);
			this.checkBox1.TabIndex = 9;
			this.checkBox1.UseVisualStyleBackColor = true;
			// 
			// panel1
			// 
			this.panel1.Controls.Add(this.textBox_Text);
			this.panel1.Controls.Add(this.comboBox_DeInterlace);
			this.panel1.Controls.Add(this.ComboBox_Width);
			this.panel1.Controls.Add(this.label_DeInterlace);
			this.panel1.Controls.Add(this.Label_Width);
			this.panel1.Controls.Add(this.Button_SelectColor);
			this.panel1.Controls.Add(this.label5);
			this.panel1.Controls.Add(this.label3);
			this.panel1.Controls.Add(this.Label_Color);
			this.panel1.Controls.Add(this.label2);
			this.panel1.Controls.Add(this.label1);
			this.panel1.Controls.Add(this.button1);
			this.panel1.Location = new System.Drawing.Point(6, 4);
			this.panel1.Name = "panel1";
			this.panel1.Size = new System.Drawing.Size(254, 134);
			this.panel1.TabIndex = 10;
			// 
			// comboBox_DeInterlace
			// 
			this.comboBox_DeInterlace.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBox_DeInterlace.Location = new System.Drawing.Point(184, 110);
			this.comboBox_DeInterlace.Name = "comboBox_DeInterlace";
			this.comboBox_DeInterlace.Size = new System.Drawing.Size(60, 21);
			this.comboBox_DeInterlace.TabIndex = 7;
			this.comboBox_DeInterlace.SelectedIndexChanged += new System.EventHandler(this.comboBox_DeInterlace_SelectedIndexChanged);
			// 
			// label_DeInterlace
			// 
			this.label_DeInterlace.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.label_DeInterlace.Location = new System.Drawing.Point(84, 109);
			this.label_DeInterlace.Name = "label_DeInterlace";
			this.label_DeInterlace.Size = new System.Drawing.Size(80, 21);
			this.label_DeInterlace.TabIndex = 6;
			this.label_DeInterlace.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// label5
			// 
			this.label5.Location = new System.Drawing.Point(10, 113);
			this.label5.Name = "label5";
			this.label5.Size = new System.Drawing.Size(67, 17);
			this.label5.TabIndex = 3;
			this.label5.Text = "DeInterlace";
			// 
			// PropertiesDialog
			// 
			this.AcceptButton = this.Button_OK;
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.CancelButton = this.Button_Cancel;
			this.ClientSize = new System.Drawing.Size(280, 211);
			this.Controls.Add(this.panel1);
			this.Controls.Add(this.checkBox1);
			this.Controls.Add(this.label4);
			this.Controls.Add(this.Button_Cancel);
			this.Controls.Add(this.button_Default);
			this.Controls.Add(this.Button_OK);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "PropertiesDialog";
			this.ShowInTaskbar = false;
			this.Text = "Properties";
			this.Load += new System.EventHandler(this.PropertiesDialog_Load);
			this.panel1.ResumeLayout(false);
			this.panel1.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();

		}

		#endregion

		private void Button_Font_Click(object sender, System.EventArgs e)
		{
			System.Windows.Forms.FontDialog dlgfnt = new System.Windows.Forms.FontDialog();
			using (dlgfnt)
			{
				if (dlgfnt.ShowDialog() == System.Windows.Forms.DialogResult.OK)
				{
					System.Windows.Forms.MessageBox.Show(dlgfnt.Font.ToString());

				}
			}
			
		}

		private void PropertiesDialog_Load(object sender, System.EventArgs e)
		{
			InitUI();
		}

		/// <summary>
		/// Swaps in a DrawListPropertiesDefault built from the current properties so InitUI shows
		/// defaults, then restores the original object. Only the controls change, and the defaults
		/// reach the caller's properties only when OK reads them back.
		/// </summary>
		private void Button_Default_Click(object sender, System.EventArgs e)
		{
			DrawListProperties vProperties = Properties;
			Properties = new DrawListPropertiesDefault(Properties);
			InitUI();
			Properties = vProperties;
		}

		private void TextBox_Text_TextChanged(object sender, System.EventArgs e)
		{
			if (!_vInit)
				Properties.TextProperty.Defined = true;
		}
		/// <summary>
		/// Also runs during InitUI, keeping the label in step with the selection; only user changes
		/// mark the property defined.
		/// </summary>
		private void comboBox_DeInterlace_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			label_DeInterlace.Text = this.comboBox_DeInterlace.SelectedItem.ToString();
			if (!_vInit)
				Properties.DeInterlaceProperty.Defined = true;
		}
		/// <summary>
		/// Wired to TextChanged, so it follows every selection; index 0 shows width 1.
		/// </summary>
		private void ComboBox_PenWidth_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			int _vWidth = ComboBox_Width.SelectedIndex+1;
			Label_Width.Text = _vWidth.ToString(System.Globalization.CultureInfo.InvariantCulture);
			if (!_vInit)
				Properties.WidthProperty.Defined = true;
		}

		/// <summary>
		/// The dialog opens on the current swatch color. Cancelling leaves both the swatch and
		/// Defined unchanged, while OK also clears a "??" marker.
		/// </summary>
		private void Button_SelectColor_Click(object sender, System.EventArgs e)
		{
			System.Windows.Forms.ColorDialog ColorDialog;
			ColorDialog = new System.Windows.Forms.ColorDialog();        
			ColorDialog.Color = Label_Color.BackColor;
			if (ColorDialog.ShowDialog(this) == System.Windows.Forms.DialogResult.OK)
			{
				Label_Color.BackColor = ColorDialog.Color;
				Label_Color.Text = "";
				if (!_vInit)
					Properties.ColorProperty.Defined = true;
			}
		}

		private void Button_Cancel_Click(object sender, System.EventArgs e)
		{
			DialogResult = System.Windows.Forms.DialogResult.Cancel ;
		}

		/// <summary>
		/// Properties are written before DialogResult is set, because setting it closes the modal
		/// dialog.
		/// </summary>
		private void Button_OK_Click(object sender, System.EventArgs e)
		{
			ReadValues();
			DialogResult = System.Windows.Forms.DialogResult.OK ;
		}
	}
}
