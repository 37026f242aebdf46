/*
 * Shows a portfolio of stock holdings on a grid drawn into PictureBox1 and keeps their profit and
 * loss current. A holding list from the host fills oListOfSymbols, and the grid gets one row per
 * holding. The asynchronous price reply fills in each holding's market prices. Each holding is
 * then recalculated with the CM and VAT rates and its row redrawn, and the toolbar totals are
 * refreshed. Clicking a cell places an editor over it. On Enter the value is written into the
 * holding and ItemChange is raised. The list is then rebuilt as text and assigned back to
 * SymbolList. FlagGetWs is shared between the reply and the editors: ShowEditor opens nothing
 * while it is false, and the reply handler sets it back to true in every case.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorneRel.Libraries.BroadcastMsg;
using TorneRel.Libraries.StockGridView;
using TorneRel.Libraries.WebService.wsRef;

namespace prjPortfolioSet
{
	/// <summary>
	/// The SET portfolio: one grid row per holding (row 1 is the header, holdings start at row 2).
	/// The host hands the holdings in as SymbolList,
	/// "Sym1;Sym2;...#Row;Symbol;Price;Qty;SellPrice;SellQty;Lower;Upper|...#Vat;CM";
	/// the prices of the symbols come from Cmd 034 (Param: the symbols before the first "#"), whose
	/// reply is one record "Symbol;Last;Chg;Prev;Ceiling;Floor;IPO" per known symbol, separated by
	/// "|", and then live from LE and SS. A cell clicked opens its editor; Enter keeps the value,
	/// raises ItemChange for the host to save and reloads the portfolio.
	/// </summary>
	public partial class wcPortfolioSet : System.Windows.Forms.UserControl
	{
		#region "Events"
		/// <summary>
		/// Each event keeps its handlers in a private delegate field through explicit add and
		/// remove accessors, and the control raises it by calling that field after a null check.
		/// </summary>
		private AlertSettingEventHandler AlertSettingEvent;
		public event AlertSettingEventHandler AlertSetting {
			add { this.AlertSettingEvent = (AlertSettingEventHandler)Delegate.Combine(this.AlertSettingEvent, value); }
			remove { this.AlertSettingEvent = (AlertSettingEventHandler)Delegate.Remove(this.AlertSettingEvent, value); }
		}
		private ItemChangeEventHandler ItemChangeEvent;
		public event ItemChangeEventHandler ItemChange {
			add { this.ItemChangeEvent = (ItemChangeEventHandler)Delegate.Combine(this.ItemChangeEvent, value); }
			remove { this.ItemChangeEvent = (ItemChangeEventHandler)Delegate.Remove(this.ItemChangeEvent, value); }
		}
		private StartGetWsEventHandler StartGetWsEvent;
		public event StartGetWsEventHandler StartGetWs {
			add { this.StartGetWsEvent = (StartGetWsEventHandler)Delegate.Combine(this.StartGetWsEvent, value); }
			remove { this.StartGetWsEvent = (StartGetWsEventHandler)Delegate.Remove(this.StartGetWsEvent, value); }
		}
		private LoadCompleteEventHandler LoadCompleteEvent;
		public event LoadCompleteEventHandler LoadComplete {
			add { this.LoadCompleteEvent = (LoadCompleteEventHandler)Delegate.Combine(this.LoadCompleteEvent, value); }
			remove { this.LoadCompleteEvent = (LoadCompleteEventHandler)Delegate.Remove(this.LoadCompleteEvent, value); }
		}
		private SendErrorMsgEventHandler SendErrorMsgEvent;
		public event SendErrorMsgEventHandler SendErrorMsg {
			add { this.SendErrorMsgEvent = (SendErrorMsgEventHandler)Delegate.Combine(this.SendErrorMsgEvent, value); }
			remove { this.SendErrorMsgEvent = (SendErrorMsgEventHandler)Delegate.Remove(this.SendErrorMsgEvent, value); }
		}
		#endregion

		private StockGridList oGridlist;
		private clsListOfSymbols oListOfSymbols = new clsListOfSymbols();
		private TorneRel.Libraries.BroadcastMsg.Message oMsg = new TorneRel.Libraries.BroadcastMsg.Message();
		private mdlFunctions mdlFunctions = new mdlFunctions();
		private Service load_ws;
		/// <summary>
		/// ShowEditor refuses to open any editor while this is false; the price reply handler sets
		/// it to true when it finishes, whatever the outcome.
		/// </summary>
		private bool FlagGetWs = true;
		private bool bLoaded;
		/// <summary>The symbol that SS names, to the symbol that the holdings and LE use.</summary>
		private Dictionary<string, string> dictSymbolSecnum = new Dictionary<string, string>();
		/// <summary>DR symbols (the host's list): an SS of one of them resets its limits.</summary>
		public List<string> arrListOfSymbolDRx = new List<string>();
		/// <summary>
		/// VAT and commission rates in percent (7% VAT, 0.25% commission); each holding calculation
		/// and each saved list uses them.
		/// </summary>
		private double dblVat = 7;
		private double dblCM = 0.25;
		private ColType eColumnType = ColType.Last;
		private Color oUpColor = Color.Lime;
		private Color oDownColor = Color.Red;
		private Color oNoChgColor = Color.Yellow;
		private Color oCeilingColor = Color.Cyan;
		private Color oFloorColor = Color.HotPink;
		private Color oNormalColor = Color.White;
		private Color oValueColor = Color.White;
		private Color oHeaderBgColor = Color.FromArgb(40, 40, 40);
		private Color oFontHeaderColor = Color.White;
		private bool bFlash = true;
		private Graphics gDC;
		private string strSymbolList = "";
		private int intCurRow;
		private int m_Rows = 10;
		private string m_KeyAuth = "";
		private string m_URL = "";
		private string m_FontName = "Tahoma";
		private float m_FontSize = 9;
		private bool m_AutoComplete = true;
		private Color m_BgColor = Color.Black;
		private Color m_GridColor = Color.Gray;
		private System.ComponentModel.BackgroundWorker _bgInitialHtmlBody;
		/// <summary>Column names, widths (% of the box) and the sample texts of their least widths; index = PortfolioColumn.</summary>
		private readonly string[] arrColName = { "", "Symbol", "Price", "Qty", "Cost", "Last", "Sell Price", "Chg", "P/L", "%P/L", "Lower", "Upper" };
		private readonly double[] arrColWidth = { 0, 10, 9, 9, 11, 9, 9, 8, 11, 8, 8, 8 };
		private readonly string[] arrTextColWidth = new string[12];
		private readonly int[] arrMinColWidth = new int[12];
		/// <summary>
		/// Grid row of the holding being edited (2 or more); holding index is this minus 2, because
		/// grid row 1 is the header.
		/// </summary>
		private int intEditRow;

		public wcPortfolioSet()
		{
			// The grid is created after InitializeComponent; the Resize handler wired there
			// returns until bLoaded is set, so it never reaches the grid before it exists.
			InitializeComponent();
			this.oGridlist = new StockGridList();
			this.load_ws = new Service();
			// Subscribed once here, so each asynchronous reply of the service lands in
			// load_ws_ReturnValueCompleted.
			this.load_ws.ReturnValueCompleted += this.load_ws_ReturnValueCompleted;
		}

		#region "Properties"
		public string KeyAuth { get { return this.m_KeyAuth; } set { this.m_KeyAuth = value; } }
		/// <summary>
		/// Setting URL also points the web service client at the new address.
		/// </summary>
		public string URL { get { return this.m_URL; } set { this.m_URL = value; this.load_ws.Url = value; } }
		public System.Net.WebProxy SetIProxy { set { this.load_ws.Proxy = value; } }
		public int SetMyTimeOut { set { this.load_ws.Timeout = value; } }
		public bool SetMyKeepAlive { set { this.load_ws.MyKeepAlive = value; } }
		public System.Web.Services.Protocols.SoapProtocolVersion SetMySoapVersion { set { this.load_ws.SoapVersion = value; } }
		public Version SetMyHttpVersion { set { this.load_ws.MyHttpVersion = value; } }
		public ComboBox ComboBox { get { return this.ComboBox_AutoComplete; } }
		public bool Flash { get { return this.bFlash; } set { this.bFlash = value; } }
		public bool AutoComplete { get { return this.m_AutoComplete; } set { this.m_AutoComplete = value; initialAutoComplete(); } }
		/// <summary>
		/// Before the control is loaded only the value is stored; FontSize below follows the same
		/// rule.
		/// </summary>
		public string FontName { get { return this.m_FontName; } set { this.m_FontName = value; if (this.bLoaded) { SetFontName(); PictureBox1.Refresh(); } } }
		public float FontSize { get { return this.m_FontSize; } set { this.m_FontSize = value; if (this.bLoaded) { SetFontSize(); PictureBox1.Refresh(); } } }
		public Color BgColor { get { return this.m_BgColor; } set { this.m_BgColor = value; SetBgColor(); } }
		public Color GridColor { get { return this.m_GridColor; } set { this.m_GridColor = value; SetGridColor(); } }
		public double Vat { get { return this.dblVat; } set { this.dblVat = value; } }
		public double CM { get { return this.dblCM; } set { this.dblCM = value; } }

		/// <summary>The holdings as the host keeps them; a new list is shown and priced at once once loaded.</summary>
		public string SymbolList {
			get { return this.strSymbolList; }
			set {
				// A null list becomes empty. Before loading, the value is only stored, and AddRows
				// uses it later.
				this.strSymbolList = value ?? "";
				if (this.bLoaded) {
					SetNewFormat();
					// An empty list still reformats the grid, but no prices are requested for it.
					if (this.strSymbolList != "")
						RunSymbolList(this.strSymbolList);
				}
			}
		}

		/// <summary>The number of holding rows; the list gets a blank holding for each new row.</summary>
		public double Rows {
			get { return this.m_Rows; }
			set {
				// Rows is rounded to a whole number. Holdings are padded or trimmed at the end of
				// the list, with row numbers following the list position: one holding and Rows = 3
				// adds holdings at grid rows 3 and 4.
				this.m_Rows = (int)Math.Round(value);
				List<clsSymbol> lst = this.oListOfSymbols.Symbols;
				while (lst.Count < this.m_Rows)
					lst.Add(new clsSymbol { Row = lst.Count + 2 });
				while (lst.Count > this.m_Rows)
					lst.RemoveAt(lst.Count - 1);
			}
		}

		/// <summary>Last: P/L at the last price; Sell: P/L of the sold quantity at the sell price.</summary>
		public ColType ColumnType {
			get { return this.eColumnType; }
			set {
				this.eColumnType = value;
				// Before loading only the view is stored; afterwards every row and the totals are
				// redrawn for the new view.
				if (!this.bLoaded) return;
				VisibleControl();
				SetColumnType();
				foreach (clsSymbol s in this.oListOfSymbols.Symbols)
					DrawSymbol(s);
				ShowTotals();
				PictureBox1.Refresh();
			}
		}

		#endregion

		#region "Reply"
		private void load_ws_ReturnValueCompleted(object sender, ReturnValueCompletedEventArgs e)
		{
			try {
				// A transport failure goes to the host through SendErrorMsg, and no holding is
				// changed.
				if (e.Error != null) {
					if (this.SendErrorMsgEvent != null)
						this.SendErrorMsgEvent("load_ws_ReturnValueCompleted", e.Error.Message);
					return;
				}
				string strReply = e.Result ?? "";
				// A reply that mentions "error" or "exception" in any letter case is passed on as
				// the error text instead of being parsed.
				if (strReply.ToLower().Contains("error") || strReply.ToLower().Contains("exception")) {
					if (this.SendErrorMsgEvent != null)
						this.SendErrorMsgEvent("load_ws_ReturnValueCompleted", strReply);
					return;
				}
				// The map is rebuilt on every reply from the symbols it names, each mapped to
				// itself.
				this.dictSymbolSecnum.Clear();
				foreach (string strRecord in strReply.Split('|')) {
					string[] f = strRecord.Split(';');
					// Records with fewer than seven fields are skipped, such as the empty one
					// after a trailing "|".
					if (f.Length < 7 || f[0] == "")
						continue;
					this.dictSymbolSecnum[f[0]] = f[0];
					// Every holding with this symbol gets the prices, so a symbol held on two rows
					// is priced on both; a non-numeric field becomes 0 through ChkVal.
					foreach (clsSymbol s in this.oListOfSymbols.Symbols.Where(x => x.Symbol == f[0])) {
						s.Last = Conversions.ToDouble(this.mdlFunctions.ChkVal(f[1]));
						s.Chg = Conversions.ToDouble(this.mdlFunctions.ChkVal(f[2]));
						s.Prev = Conversions.ToDouble(this.mdlFunctions.ChkVal(f[3]));
						s.Ceiling = Conversions.ToDouble(this.mdlFunctions.ChkVal(f[4]));
						s.Floor = Conversions.ToDouble(this.mdlFunctions.ChkVal(f[5]));
						s.IPO = Conversions.ToDouble(this.mdlFunctions.ChkVal(f[6]));
					}
				}
				// With CM 0.25 and VAT 7, the fee is 0.2675%. Price 10 × Qty 2000 costs 20,053.50;
				// at Last 11 the proceeds are 21,941.15, so P/L is 1,887.65 and %P/L is 9.41.
				foreach (clsSymbol s in this.oListOfSymbols.Symbols) {
					s.CalCulateLast(this.dblCM, this.dblVat);
					s.CalCulateSell(this.dblCM, this.dblVat);
					s.CalCulateNewPrice(this.dblCM, this.dblVat);
					DrawSymbol(s);
				}
				ShowTotals();
			}
			catch (Exception ex) {
				this.mdlFunctions.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex);
			}
			finally {
				// Runs on failure too: editors can open again, the box is repainted, and the host
				// always gets LoadComplete for "SET".
				this.FlagGetWs = true;
				PictureBox1.Refresh();
				if (this.LoadCompleteEvent != null)
					this.LoadCompleteEvent("", "SET");
			}
		}

		/// <summary>Every cell of a holding's row, in the view shown; a blank holding gives a blank row.</summary>
		private void DrawSymbol(clsSymbol s)
		{
			// The grid row is converted to a byte, so rows above 255 cannot be drawn.
			byte r = Conversions.ToByte(s.Row);
			if (s.Symbol == "") {
				// Clears every grid column, including those hidden in the current view.
				for (int c = 1; c <= this.oGridlist.Cols; c++)
					RefreshTextMatrix(r, Conversions.ToByte(c), "");
				return;
			}
			// Qty, Chg, P/L and %P/L show the sold figures in the Sell view and the whole-holding
			// figures in the Last view.
			bool bSell = this.eColumnType == ColType.Sell;
			double dblChg = bSell ? s.SellChg : s.PortChg;
			double dblPL = bSell ? s.SellPL : s.PL;
			double dblPerPL = bSell ? s.SellPerPL : s.PerPL;
			RefreshTextMatrix(r, (byte)PortfolioColumn.Symbol, s.Symbol);
			RefreshTextMatrix(r, (byte)PortfolioColumn.Price, Conversions.ToString(s.Price));
			RefreshTextMatrix(r, (byte)PortfolioColumn.Qty, Conversions.ToString(bSell ? s.SellQty : s.Qty));
			RefreshTextMatrix(r, (byte)PortfolioColumn.Cost, Conversions.ToString(s.Cost));
			RefreshTextMatrix(r, (byte)PortfolioColumn.Last, Conversions.ToString(s.Last));
			RefreshTextMatrix(r, (byte)PortfolioColumn.SellPrice, Conversions.ToString(s.SellPrice));
			RefreshTextMatrix(r, (byte)PortfolioColumn.PortChg, Conversions.ToString(dblChg));
			RefreshTextMatrix(r, (byte)PortfolioColumn.PL, Conversions.ToString(dblPL));
			RefreshTextMatrix(r, (byte)PortfolioColumn.PerPL, Strings.Format(dblPerPL, "#,##0.00"));
			RefreshTextMatrix(r, (byte)PortfolioColumn.Lower, s.Lower);
			RefreshTextMatrix(r, (byte)PortfolioColumn.Upper, s.Upper);
			Color oPriceColor;
			// No price, or neither a previous close nor an IPO price to compare with, is drawn as
			// unchanged. Ceiling is tested before floor; otherwise the sign of Chg picks the
			// color.
			if (s.Last == 0 || (s.Prev == 0 && s.IPO == 0))
				oPriceColor = this.oNoChgColor;
			else if (s.Last == s.Ceiling)
				oPriceColor = this.oCeilingColor;
			else if (s.Last == s.Floor)
				oPriceColor = this.oFloorColor;
			else
				oPriceColor = GetCompareColor(0, s.Chg);
			RefreshFontColor(r, (byte)PortfolioColumn.Symbol, oPriceColor);
			RefreshFontColor(r, (byte)PortfolioColumn.Last, oPriceColor);
			foreach (byte c in new byte[] { (byte)PortfolioColumn.Price, (byte)PortfolioColumn.Qty, (byte)PortfolioColumn.SellPrice, (byte)PortfolioColumn.Lower, (byte)PortfolioColumn.Upper })
				RefreshFontColor(r, c, this.oNormalColor);
			RefreshFontColor(r, (byte)PortfolioColumn.Cost, this.oValueColor);
			RefreshFontColor(r, (byte)PortfolioColumn.PortChg, GetCompareColor(0, dblChg));
			RefreshFontColor(r, (byte)PortfolioColumn.PL, GetCompareColor(0, dblPL));
			RefreshFontColor(r, (byte)PortfolioColumn.PerPL, GetCompareColor(0, dblPerPL));
		}

		private void ShowTotals()
		{
			double dblPL, dblPerPL;
			// Only P/L and %P/L follow the view; the total cost is always the buy cost of every
			// holding.
			if (this.eColumnType == ColType.Sell) {
				this.oListOfSymbols.CalToTalPLSell();
				this.oListOfSymbols.CalToTalperPLSell();
				dblPL = this.oListOfSymbols.TotalPLSell;
				dblPerPL = this.oListOfSymbols.TotalPerPLSell;
			}
			else {
				this.oListOfSymbols.CalToTalPLLast();
				this.oListOfSymbols.CalToTalperPLLast();
				dblPL = this.oListOfSymbols.TotalPLLast;
				dblPerPL = this.oListOfSymbols.TotaPerPLLast;
			}
			this.oListOfSymbols.CalTotalCost();
			this.tstxtTotalCost.Text = Strings.Format(this.oListOfSymbols.TotalCost, "#,##0.00");
			this.tstxtTotalPL.Text = Strings.Format(dblPL, "#,##0.00");
			this.tstxtTotalPPL.Text = Strings.Format(dblPerPL, "#,##0.00");
		}
		#endregion

		#region "Editing"
		private void PictureBox1_MouseUp(object sender, MouseEventArgs e)
		{
			if (!this.bLoaded || e.Button != MouseButtons.Left)
				return;
			// Row 1 is the header and is never edited. Only visible columns are tested, so the
			// hidden column of the pair Last / Sell Price never catches the click, and the first
			// cell that contains the point wins.
			for (int r = 2; r <= this.oGridlist.Rows; r++)
				for (int c = 1; c <= this.oGridlist.Cols; c++)
					if (this.oGridlist.Columns[c - 1].Visible && this.oGridlist.get_GetItemMatrix(r, c).RectTemp.Contains(e.Location)) {
						ShowEditor(r, c);
						return;
					}
		}

		private Control EditorOf(int Col)
		{
			// Computed columns (Cost, Last, Chg, P/L, %P/L) have no editor and return null. Qty
			// edits the sold quantity in the Sell view, matching what DrawSymbol shows there.
			switch ((PortfolioColumn)Col) {
				case PortfolioColumn.Symbol: return this.ComboBox_AutoComplete;
				case PortfolioColumn.Price: return this.tbPrice;
				case PortfolioColumn.Qty: return this.eColumnType == ColType.Sell ? this.tbSellQty : this.tbQty;
				case PortfolioColumn.SellPrice: return this.tbSellPrice;
				case PortfolioColumn.Lower: return this.tbLower;
				case PortfolioColumn.Upper: return this.tbUpper;
				default: return null;
			}
		}

		/// <summary>The editor of a cell over it; the numbers of a row open only once it holds a symbol.</summary>
		private void ShowEditor(int Row, int Col)
		{
			// Called before any check, so it runs even when the click opens no editor.
			VisibleControl();
			Control oEditor = EditorOf(Col);
			if (oEditor == null || !this.FlagGetWs)
				return;
			// A row must hold a symbol before its numbers can be edited; the holding is found at
			// Row - 2.
			if (Col != (int)PortfolioColumn.Symbol && this.oListOfSymbols.Symbols[Row - 2].Symbol == "")
				return;
			this.intEditRow = Row;
			Rectangle rc = this.oGridlist.get_GetItemMatrix(Row, Col).RectTemp;
			oEditor.SetBounds(rc.Left, rc.Top, rc.Width, rc.Height);
			// The editor starts with the cell text as displayed, not with the stored number.
			oEditor.Text = this.oGridlist.get_TextMatrix(Row, Col);
			oEditor.Visible = true;
			oEditor.Focus();
		}

		/// <summary>
		/// Enter keeps the edited value: a symbol must be one of the host's list, a number a number
		/// (a blank Lower or Upper removes that alert limit). Escape drops it.
		/// </summary>
		private void Editor_KeyDown(object sender, KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Escape) {
				VisibleControl();
				return;
			}
			if (e.KeyCode != Keys.Enter)
				return;
			// The Enter key is suppressed so it does not go on to the editor.
			e.SuppressKeyPress = true;
			// The text is read before VisibleControl runs.
			string strText = ((Control)sender).Text.Trim();
			VisibleControl();
			int index = this.intEditRow - 2;
			clsSymbol s = this.oListOfSymbols.Symbols[index];
			if (sender == this.ComboBox_AutoComplete) {
				strText = strText.ToUpper();
				// A symbol is checked only when the box has items or suggestions; with neither,
				// any text is accepted.
				bool bHasList = this.ComboBox_AutoComplete.Items.Count > 0 || this.ComboBox_AutoComplete.AutoCompleteCustomSource.Count > 0;
				if (strText != "" && bHasList && !this.ComboBox_AutoComplete.Items.Contains(strText) && !this.ComboBox_AutoComplete.AutoCompleteCustomSource.Contains(strText)) {
					if (this.SendErrorMsgEvent != null)
						this.SendErrorMsgEvent("Editor_KeyDown", "Symbol not found: " + strText);
					return;
				}
				// A blank symbol replaces the holding with a new one at the same row, clearing its
				// price, quantities and limits.
				if (strText == "")
					this.oListOfSymbols.Symbols[index] = s = new clsSymbol { Row = s.Row };
				else
					s.Symbol = strText;
			}
			else {
				// Non-numeric text is dropped and nothing is raised. Blank text passes: a blank
				// number becomes 0 through ChkVal, while a blank Lower or Upper stays empty.
				if (strText != "" && !Information.IsNumeric(strText))
					return;
				if (sender == this.tbPrice) s.Price = Conversions.ToDouble(this.mdlFunctions.ChkVal(strText));
				else if (sender == this.tbQty) s.Qty = Conversions.ToInteger(this.mdlFunctions.ChkVal(strText));
				else if (sender == this.tbSellPrice) s.SellPrice = Conversions.ToDouble(this.mdlFunctions.ChkVal(strText));
				else if (sender == this.tbSellQty) s.SellQty = Conversions.ToInteger(this.mdlFunctions.ChkVal(strText));
				else if (sender == this.tbLower) s.Lower = strText;
				else if (sender == this.tbUpper) s.Upper = strText;
			}
			if (this.ItemChangeEvent != null)
				this.ItemChangeEvent(0, Conversions.ToString(index), s.Symbol, Conversions.ToString(s.Price), Conversions.ToString(s.Qty), Conversions.ToString(s.SellPrice), Conversions.ToString(s.SellQty), s.Lower, s.Upper, Conversions.ToString(this.dblVat), Conversions.ToString(this.dblCM));
			// Assigning the rebuilt text goes through the SymbolList setter, so after loading the
			// grid is reformatted and priced again.
			this.SymbolList = BuildSymbolList();
		}

		/// <summary>Space (the host's hot key): the symbol box opens on the row after the one last edited, the first after the last.</summary>
		public void OnSpaceBar()
		{
			if (this.bLoaded)
				ShowEditor(this.intEditRow >= 2 && this.intEditRow < this.oGridlist.Rows ? this.intEditRow + 1 : 2, (int)PortfolioColumn.Symbol);
		}

		/// <summary>Esc (the host sends it also when the window is deactivated): the open editor is dropped and the cell keeps what it shows; a dropped symbol box opens again on the next Space.</summary>
		public void OnEsc()
		{
			if (this.ComboBox_AutoComplete.Visible)
				this.intEditRow--;
			VisibleControl();
		}

		private string BuildSymbolList()
		{
			List<clsSymbol> lst = this.oListOfSymbols.Symbols;
			// Rebuilds the SymbolList shape, with blank holdings included as empty fields. For
			// example, PTT at row 2 (price 35, qty 100) and a blank row 3 give
			// "PTT;#2;PTT;35;100;0;0;;|3;;0;0;0;0;;#7;0.25".
			return string.Join(";", lst.Select(s => s.Symbol)) + "#"
				+ string.Join("|", lst.Select(s => string.Join(";", new string[] { Conversions.ToString(s.Row), s.Symbol, Conversions.ToString(s.Price), Conversions.ToString(s.Qty), Conversions.ToString(s.SellPrice), Conversions.ToString(s.SellQty), s.Lower, s.Upper })))
				+ "#" + Conversions.ToString(this.dblVat) + ";" + Conversions.ToString(this.dblCM);
		}
		#endregion

		#region "Layout and drawing"
		private void GetDC()
		{
			// A new Graphics is taken from the box's window handle on each call and kept in gDC,
			// which SetMinColumnWidth measures with.
			this.gDC = Graphics.FromHwnd(PictureBox1.Handle);
		}

		public void RefreshTextMatrix(byte Row, byte Col, string Value)
		{
			// A cell is rewritten and drawn only when its text changes, so an unchanged redraw
			// costs nothing.
			if (this.oGridlist.get_TextMatrix(Row, Col) != Value) {
				GetDC();
				this.oGridlist.set_TextMatrix(Row, Col, Value);
				this.oGridlist.DrawCell(Row, Col, this.gDC);
			}
		}

		private void RefreshBgColor(double Row, int Col, Color Color)
		{
			this.oGridlist.set_BackColorMatrix(Convert.ToInt32(Row), Col, Color);
		}

		private Color GetCompareColor(double CompareValue, double InputValue)
		{
			// Positive values are up, negative down, zero unchanged: GetCompareColor(0, -1.5)
			// gives oDownColor.
			if (InputValue > CompareValue)
				return this.oUpColor;
			if (InputValue < CompareValue)
				return this.oDownColor;
			return this.oNoChgColor;
		}

		private void DrawHeadTable()
		{
			this.oGridlist.PictureBox = PictureBox1;
			// Index 0 of the column arrays is unused. Widths are percent of the box and add up to
			// 100: at 800 pixels, Symbol gets 80 and Cost 88.
			for (int i = 1; i < this.arrColName.Length; i++) {
				int intWidth = (int)Math.Round(this.arrColWidth[i] * PictureBox1.Width / 100);
				this.oGridlist.AddColumn(this.arrColName[i], intWidth);
				// Only Symbol sorts as text, although sorting is switched off just below.
				this.oGridlist.InitialEditColumn(this.arrColName[i], Conversions.ToString(intWidth), i == 1 ? StockGridList.TypeColumnSort.IsString : StockGridList.TypeColumnSort.IsNumber);
			}
			this.oGridlist.CanSortByColumn = false;
			this.oGridlist.CanSwapColumn = false;
			this.oGridlist.CanResizeColumn = false;
			this.oGridlist.CanSelectionRow = false;
			this.oGridlist.ColumnHeaderVisible = true;
			this.oGridlist.ColumnBorder3D = Border3DStyle.Adjust;
			// Matches the layout used throughout this control, where holdings start at grid row 2.
			this.oGridlist.StepFirstRow = 2;
			this.oGridlist.AutoScrollBar = true;
			SetFormatHeadTable();
		}

		private void SetFormatHeadTable()
		{
			// Row 1 is the header: bold and centered in every column.
			for (int j = 1; j <= this.oGridlist.Cols; j++) {
				this.oGridlist.set_FontBoldMatrix(1, j, true);
				this.oGridlist.set_TextAlignMatrix(1, j, StockGridList.TextAlign.TextCenter);
			}
			SetHeaderBgColor();
			SetFontHeaderColor();
		}

		/// <summary>The rows of the holdings: those of the host's list, or blank ones.</summary>
		private void AddRows()
		{
			// A list from the host sets the rows itself; otherwise the Rows setter pads the
			// holdings and the grid gets blank rows.
			if (this.strSymbolList != "") {
				SetNewFormat();
				return;
			}
			this.Rows = this.m_Rows;
			// The grid counts the header row too, so it stops at m_Rows + 1 rows.
			while (this.oGridlist.Rows - 1 < this.m_Rows)
				this.oGridlist.AddItem("");
		}

		/// <summary>Last view shows the Last column, Sell view the Sell Price column and the sold quantity.</summary>
		private void SetColumnType()
		{
			bool bSell = this.eColumnType == ColType.Sell;
			// The grid indexer takes a zero-based column, hence the - 1.
			this.oGridlist[(int)PortfolioColumn.Last - 1] = !bSell;
			this.oGridlist[(int)PortfolioColumn.SellPrice - 1] = bSell;
		}

		private void SetFontName()
		{
			this.oGridlist.FontName = this.m_FontName;
			SetEditorFont();
		}

		private void SetFontSize()
		{
			this.oGridlist.FontSize = (int)Math.Round(this.m_FontSize);
			SetEditorFont();
		}

		private void SetEditorFont()
		{
			// Editors use the grid font one point smaller, never below 1, so they fit inside a
			// cell.
			Font oFont = new Font(this.m_FontName, Math.Max(1, this.m_FontSize - 1));
			foreach (Control oEditor in PictureBox1.Controls)
				if (oEditor is TextBox || oEditor is ComboBox)
					oEditor.Font = oFont;
		}

		private void SetBgColor()
		{
			this.oGridlist.BackColor = this.m_BgColor;
			this.BackColor = this.m_BgColor;
			PictureBox1.BackColor = this.m_BgColor;
		}

		private void SetGridColor()
		{
			this.oGridlist.Border = true;
			this.oGridlist.BorderColor = this.m_GridColor;
		}

		private void SetArrText()
		{
			// Each sample is the widest text expected in its column. The index matches arrColName,
			// and index 0 is unused.
			this.arrTextColWidth[1] = "WWWWWWWW";
			this.arrTextColWidth[2] = "0,000.00";
			this.arrTextColWidth[3] = "0,000,000";
			this.arrTextColWidth[4] = "000,000,000.00";
			this.arrTextColWidth[5] = "0,000.00";
			this.arrTextColWidth[6] = "0,000.00";
			this.arrTextColWidth[7] = "-000.00";
			this.arrTextColWidth[8] = "-00,000,000.00";
			this.arrTextColWidth[9] = "-000.00";
			this.arrTextColWidth[10] = "0,000.00";
			this.arrTextColWidth[11] = "0,000.00";
		}

		private void SetMinColumnWidth()
		{
			// Measures with gDC, so GetDC must have run first.
			Font oFont = new Font(this.m_FontName, this.m_FontSize);
			for (int i = 1; i < this.arrColName.Length; i++)
				this.arrMinColWidth[i] = (int)Math.Round(this.gDC.MeasureString(this.arrTextColWidth[i], oFont).Width);
		}

		/// <summary>Each column takes its share of the box, never less than its sample text.</summary>
		private void ResizePictureBox()
		{
			for (int i = 1; i < this.arrColName.Length; i++) {
				// A share smaller than the sample wins nothing: at 400 pixels Cost's 11% is 44,
				// and a wider measured sample replaces it.
				int intWidth = (int)Math.Round(this.arrColWidth[i] * PictureBox1.Width / 100);
				this.oGridlist.set_ColumnWidth(i, Math.Max(intWidth, this.arrMinColWidth[i]));
			}
		}

		private void initialAutoComplete()
		{
			if (this.m_AutoComplete) {
				// With auto-complete, suggestions come from the box's custom source list; that
				// list is also what Editor_KeyDown accepts.
				this.ComboBox_AutoComplete.DropDownStyle = ComboBoxStyle.DropDown;
				this.ComboBox_AutoComplete.AutoCompleteMode = AutoCompleteMode.Suggest;
				this.ComboBox_AutoComplete.AutoCompleteSource = AutoCompleteSource.CustomSource;
			}
			else {
				this.ComboBox_AutoComplete.DropDownStyle = ComboBoxStyle.Simple;
				this.ComboBox_AutoComplete.AutoCompleteMode = AutoCompleteMode.None;
			}
		}

		private void InitialHtmlBody()
		{
			this.bgInitialHtmlBody = new System.ComponentModel.BackgroundWorker();
		}

		private void PictureBox1_Resize(object sender, EventArgs e)
		{
			// Before loading the grid has no columns to resize.
			if (!this.bLoaded)
				return;
			VisibleControl();
			ResizePictureBox();
			PictureBox1.Refresh();
		}
		#endregion
	}
}
