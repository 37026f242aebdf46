namespace prjPortfolioSet
{
	using System.Drawing;
	using System.Windows.Forms;

	public partial class wcPortfolioSet
	{
		private ToolStrip ToolStripTotal;
		private ToolStripLabel tslblVat;
		private ToolStripTextBox tstxtVat;
		private ToolStripLabel tslblCM;
		private ToolStripTextBox tstxtCM;
		private ToolStripLabel tslblTotalCost;
		private ToolStripTextBox tstxtTotalCost;
		private ToolStripLabel tslblTotalPL;
		private ToolStripTextBox tstxtTotalPL;
		private ToolStripLabel tslblTotalPPL;
		private ToolStripTextBox tstxtTotalPPL;
		private PictureBox PictureBox1;
		private ComboBox ComboBox_AutoComplete;
		private TextBox tbPrice;
		private TextBox tbQty;
		private TextBox tbSellPrice;
		private TextBox tbSellQty;
		private TextBox tbLower;
		private TextBox tbUpper;
		private TextBox tbPerPL;

		private void InitializeComponent()
		{
			this.ToolStripTotal = new ToolStrip();
			this.tslblVat = new ToolStripLabel("VAT %");
			this.tstxtVat = new ToolStripTextBox();
			this.tslblCM = new ToolStripLabel("Comm. %");
			this.tstxtCM = new ToolStripTextBox();
			this.tslblTotalCost = new ToolStripLabel("Total Cost");
			this.tstxtTotalCost = new ToolStripTextBox();
			this.tslblTotalPL = new ToolStripLabel("Total P/L");
			this.tstxtTotalPL = new ToolStripTextBox();
			this.tslblTotalPPL = new ToolStripLabel("%P/L");
			this.tstxtTotalPPL = new ToolStripTextBox();
			this.PictureBox1 = new PictureBox();
			this.ComboBox_AutoComplete = new ComboBox();
			this.tbPrice = new TextBox();
			this.tbQty = new TextBox();
			this.tbSellPrice = new TextBox();
			this.tbSellQty = new TextBox();
			this.tbLower = new TextBox();
			this.tbUpper = new TextBox();
			this.tbPerPL = new TextBox();
			this.SuspendLayout();
			foreach (ToolStripTextBox oBox in new ToolStripTextBox[] { this.tstxtVat, this.tstxtCM, this.tstxtTotalCost, this.tstxtTotalPL, this.tstxtTotalPPL }) {
				oBox.ReadOnly = true;
				oBox.Size = new Size(80, 21);
				// Mono sizes a hosted text box to its text when the strip is laid out (empty: 1 pixel wide), so the width is kept as its minimum.
				oBox.TextBox.MinimumSize = oBox.Size;
				oBox.TextBoxTextAlign = HorizontalAlignment.Right;
			}
			this.ToolStripTotal.Dock = DockStyle.Bottom;
			this.ToolStripTotal.GripStyle = ToolStripGripStyle.Hidden;
			this.ToolStripTotal.Items.AddRange(new ToolStripItem[] { this.tslblVat, this.tstxtVat, this.tslblCM, this.tstxtCM, this.tslblTotalCost, this.tstxtTotalCost, this.tslblTotalPL, this.tstxtTotalPL, this.tslblTotalPPL, this.tstxtTotalPPL });
			this.ToolStripTotal.Name = "ToolStripTotal";
			this.PictureBox1.Dock = DockStyle.Fill;
			this.PictureBox1.Name = "PictureBox1";
			this.PictureBox1.MouseUp += new MouseEventHandler(this.PictureBox1_MouseUp);
			this.PictureBox1.Resize += new System.EventHandler(this.PictureBox1_Resize);
			this.PictureBox1.Controls.Add(this.ComboBox_AutoComplete);
			foreach (TextBox oBox in new TextBox[] { this.tbPrice, this.tbQty, this.tbSellPrice, this.tbSellQty, this.tbLower, this.tbUpper, this.tbPerPL }) {
				oBox.Visible = false;
				oBox.TextAlign = HorizontalAlignment.Right;
				oBox.KeyDown += new KeyEventHandler(this.Editor_KeyDown);
				this.PictureBox1.Controls.Add(oBox);
			}
			this.ComboBox_AutoComplete.Visible = false;
			this.ComboBox_AutoComplete.KeyDown += new KeyEventHandler(this.Editor_KeyDown);
			this.Controls.Add(this.PictureBox1);
			this.Controls.Add(this.ToolStripTotal);
			this.Name = "wcPortfolioSet";
			this.Size = new Size(800, 300);
			this.Load += new System.EventHandler(this.wcPortfolioSet_Load);
			this.ResumeLayout(false);
			this.PerformLayout();
		}
	}
}
