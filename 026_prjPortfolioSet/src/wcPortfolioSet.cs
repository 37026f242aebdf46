/*
 * Feeds live market messages into a portfolio grid control and keeps each holding's values, cell
 * colours and totals in step with them. DataIn parses each incoming text with oMsg. An "SS"
 * message then refreshes ceiling and floor limits, and an "LE" message refreshes last price and
 * change, runs the holding's CalCulate methods, repaints the row and recomputes the totals. The
 * FlagGetWs field gates this work: SetNewFormat sets it in its finally block, and RunSymbolList
 * clears it after loading the saved holdings and starting the web service request. LoadControl
 * runs the one-time grid setup, and ClearGridList blanks the grid and resets every holding.
 */
using System;
using System.Linq;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using System.Data;
using System.Drawing.Text;
using TorneRel.Libraries.StockGridView;
using TorneRel.Libraries.BroadcastMsg;

namespace prjPortfolioSet
{
	public partial class wcPortfolioSet : System.Windows.Forms.UserControl
	{

		/// <summary>
		/// Routes one broadcast text by its message type. Every grid write goes through
		/// RefreshFontColor and RefreshTextMatrix, so only the affected row's cells change. The
		/// cells written depend on eColumnType: Last shows market price figures, and Sell shows
		/// sell-price figures in the same Chg, PL and PerPL columns.
		/// </summary>
		public void DataIn(string Text)
		{
			try {
				// The non-short-circuit | evaluates both tests. Either an empty text or a false
				// FlagGetWs drops the message, so messages that arrive while SetNewFormat rebuilds
				// the list, or after RunSymbolList has cleared the flag, are ignored.
				if (Operators.CompareString(Text, "", false) == 0 | !this.FlagGetWs) {
					return;
				}

				// Parses the text into oMsg first, because MsgType and every GetValue call below
				// read that parsed state.
				this.oMsg.DataInMsg(Text);

				// Start Process 
				// SymbolSecNum::
				// SS|0|SETCode|1|Symbol|2|SecNum|3|InstrumentDescription|4|OAAccountNumber|5|SortCode|
				// 6|TopBidPrice|7|TopBidQuantity|8|TopOfferPrice|9|TopOfferQuantity|
				// 10|CeilingPrice|11|FloorPrice|12|Vat|13|NominalValue|14|NormalMarketSize|
				// <<CheckSum>>

				// LastPrice::
				// LE|0|SecNum|
				// 1|LastPrice|2|BidPrice1|3|BidSize1|4|BidNo1|5|OfferPrice1|6|OfferSize1|7|OfferNo1|
				// 8|Volume|9|YesterdayClsPrice|10|Change|11|OpenPrice|12|HighPrice|13|LowPrice|
				// 14|VWAP|15|NVDRBuyVolume|16|NVDRSellVolume|17|NVDRBuyNo|18|NVDRSellNo|19|NVDRSettlementDate|
				// 20|NVDRNetVol|21|NVDRPrice|22|NVDRChg|23|NVDRBuySellSign|24|Trend|25|ForeignBuyVolume|
				// 26|ForeignSellValue|27|LTT|28|FS|<<CheckSum>>
				// End Process

				if (Operators.CompareString(this.oMsg.MsgType, "SS", false) == 0)
				{
					string secNum = "";

					string strAlertSymbol = "";
					Color textColor = default(Color);
					int nRow = 0;

					// An SS message is keyed by symbol name, so it goes through dictSymbolSecnum
					// to get the SecNum that holdings store in their Symbol field. An unknown name
					// leaves secNum empty and the message is dropped.
					strAlertSymbol = this.oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_SS.Symbol);
					secNum = "";
					if (this.dictSymbolSecnum.ContainsKey(strAlertSymbol)) {
						secNum = this.dictSymbolSecnum[strAlertSymbol];
					}

					if (Operators.CompareString(secNum, "", false) == 0)
						return;
					// A SecNum that is mapped but not in arrListOfSymbolDRx is also skipped.
					if (!this.arrListOfSymbolDRx.Contains(secNum))
						return;

					// The same SecNum can sit on several rows, so every matching holding is
					// updated, each on its own grid Row.
					var valueSymbols = this.oListOfSymbols.Symbols.Where(s => s.Symbol == secNum)
														   .ToList();
					if (valueSymbols == null || valueSymbols.Count <= 0)
						return;

					foreach (var valSymbol in valueSymbols)
					{
						nRow = valSymbol.Row;  // First Row

						if (Operators.CompareString(valSymbol.Symbol, secNum, false) == 0)
						{
							// Copying Last into Prev and zeroing Chg makes the row read as
							// unchanged against the new limits. With Prev equal to Last, the
							// no-change colour is chosen whenever Last is 0.
							valSymbol.Prev = valSymbol.Last;
							valSymbol.Chg = 0;
							//Ceiling Price :Item 10
							valSymbol.Ceiling = Conversions.ToDouble(this.mdlFunctions.ChkVal(this.oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_SS.CeilingPrice)));
							//Floor Price :Item 11
							valSymbol.Floor = Conversions.ToDouble(this.mdlFunctions.ChkVal(this.oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_SS.FloorPrice)));

							// Colour precedence runs as follows: a missing price or reference
							// price wins, then a price exactly at the ceiling, then exactly at the
							// floor, then the sign of Chg. For example, Last 25.00 with Ceiling
							// 25.00 gets oCeilingColor even if Chg is positive.
							if (valSymbol.Last == 0 || (valSymbol.Prev == 0 && valSymbol.IPO == 0))
							{
								textColor = oNoChgColor;
							}
							else if (valSymbol.Last == valSymbol.Ceiling)
							{
								textColor = oCeilingColor;
							}
							else if (valSymbol.Last == valSymbol.Floor)
							{
								textColor = oFloorColor;
							}
							else {
								textColor = GetCompareColor(0, valSymbol.Chg);
							}
							switch (this.eColumnType) {
								case ColType.Last:
									// Symbol
									RefreshFontColor(Conversions.ToByte(nRow), (byte)PortfolioColumn.Symbol, textColor);
									// Prce
									RefreshFontColor(Conversions.ToByte(nRow), (byte)PortfolioColumn.Last, textColor);
									// textColor is reused. After the symbol and price cells take
									// the price colour, it is recomputed from PortChg, PL and
									// PerPL in turn, so each figure is coloured by its own sign.
									textColor = GetCompareColor(0, valSymbol.PortChg);
									//Chg
									RefreshFontColor(Conversions.ToByte(nRow), (byte)PortfolioColumn.PortChg, textColor);
									RefreshTextMatrix(Conversions.ToByte(nRow), (byte)PortfolioColumn.Last, Conversions.ToString(valSymbol.Last));
									RefreshTextMatrix(Conversions.ToByte(nRow), (byte)PortfolioColumn.PortChg, Conversions.ToString(valSymbol.PortChg));
									textColor = GetCompareColor(0, valSymbol.PL);
									RefreshFontColor(Conversions.ToByte(nRow), (byte)PortfolioColumn.PL, textColor);
									RefreshTextMatrix(Conversions.ToByte(nRow), (byte)PortfolioColumn.PL, Conversions.ToString(valSymbol.PL));

									textColor = GetCompareColor(0, valSymbol.PerPL);
									RefreshFontColor(Conversions.ToByte(nRow), (byte)PortfolioColumn.PerPL, textColor);
									// PerPL is formatted to two decimals here, while the other
									// values go through Conversions.ToString and rely on the
									// per-cell format strings set in SetNewFormat.
									RefreshTextMatrix(Conversions.ToByte(nRow), (byte)PortfolioColumn.PerPL, Strings.Format(valSymbol.PerPL, "#,##0.00"));

									break;

								case ColType.Sell:
									// Symbol
									RefreshFontColor(Conversions.ToByte(nRow), (byte)PortfolioColumn.Symbol, textColor);
									// Prce
									RefreshFontColor(Conversions.ToByte(nRow), (byte)PortfolioColumn.SellPrice, oNormalColor);
									// In Sell view the price cell keeps oNormalColor, and only the
									// symbol cell carries the limit colour.
									RefreshTextMatrix(Conversions.ToByte(nRow), (byte)PortfolioColumn.SellPrice, Conversions.ToString(valSymbol.SellPrice));
									// Chg
									RefreshFontColor(Conversions.ToByte(nRow), (byte)PortfolioColumn.PortChg, GetCompareColor(0, valSymbol.SellChg));
									RefreshTextMatrix(Conversions.ToByte(nRow), (byte)PortfolioColumn.PortChg, Conversions.ToString(valSymbol.SellChg));
									textColor = GetCompareColor(0, valSymbol.SellPL);
									RefreshFontColor(Conversions.ToByte(nRow), (byte)PortfolioColumn.PL, textColor);
									RefreshTextMatrix(Conversions.ToByte(nRow), (byte)PortfolioColumn.PL, Conversions.ToString(valSymbol.SellPL));

									textColor = GetCompareColor(0, valSymbol.SellPerPL);
									RefreshFontColor(Conversions.ToByte(nRow), (byte)PortfolioColumn.PerPL, textColor);
									RefreshTextMatrix(Conversions.ToByte(nRow), (byte)PortfolioColumn.PerPL, Strings.Format(valSymbol.SellPerPL, "#,##0.00"));

									break;
							}
						}
					}
				}
				else if (Operators.CompareString(this.oMsg.MsgType, "LE", false) == 0)
				{
					double LastPrice = 0;
					short nRow = -1;
					Color oPriceColor = default(Color);

					string LeSecnum = "";

					LeSecnum = "";
					// An LE message is keyed directly by SecNum, so no dictionary lookup is
					// needed. CheckSymbolInList drops updates for securities that are not held.
					LeSecnum = this.oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.Share);
					if (!this.oListOfSymbols.CheckSymbolInList(LeSecnum))
						return;
					// 036924;E;T1|1|3840.00|100|2|3850.00|200|3|39250|0|3|200
					// LE|0|SecNum|1|LastPrice|2|BidPrice1|3|BidSize1|4|BidNo1|
					// 5|OfferPrice1|6|OfferSize1|7|OfferNo1|8|Volume|

					// 9|YesterdayClsPrice|10|Change|11|OpenPrice|12|HighPrice|
					// 13|LowPrice|14|VWAP|15|NVDRBuyVolume|
					// 16|NVDRSellVolume|17|NVDRBuyNo|18|NVDRSellNo|19|NVDRSettlementDate|
					// 20|NVDRNetVol|21|NVDRPrice|22|NVDRChg|

					// 23|NVDRBuySellSign|24|Trend|25|ForeignBuyVolume|
					// 26|ForeignSellValue|27|LTT|28|FS|
					// <<CheckSum>>
					LastPrice = Conversions.ToDouble(this.mdlFunctions.ChkVal(this.oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.LastPrice)));
					nRow = -1;
					var valueSymbols = this.oListOfSymbols.Symbols.Where(s => s.Symbol == LeSecnum)
														   .ToList();
					if (valueSymbols == null || valueSymbols.Count <= 0)
						return;

					foreach (var valSymbol in valueSymbols)
					{
						// nRow is the holding's position in the Symbols list and is used to write
						// back and recalculate. dRow below is the grid row used for drawing. The
						// two differ because grid data rows start at 2.
						nRow = (short)this.oListOfSymbols.Symbols.IndexOf(valSymbol);
						if (Operators.CompareString(valSymbol.Symbol, LeSecnum, false) == 0)
						{
							// we have found a match!
							var currLast = valSymbol.Last;
							// Last
							valSymbol.Last = LastPrice;
							//Chg
							valSymbol.Chg = Conversions.ToDouble(this.mdlFunctions.ChkVal(this.oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.Change)));
							//Ceiling Price
							valSymbol.Ceiling = Conversions.ToDouble(this.mdlFunctions.ChkVal(this.oMsg.GetValue(this.oMsg.GetFieldCount() - 3)));

							valSymbol.IPO = Conversions.ToDouble(this.mdlFunctions.ChkVal(this.oMsg.GetValue(this.oMsg.GetFieldCount() - 7)));
							//Floor Price
							valSymbol.Floor = Conversions.ToDouble(this.mdlFunctions.ChkVal(this.oMsg.GetValue(this.oMsg.GetFieldCount() - 2)));
							//Prev
							valSymbol.Prev = Conversions.ToDouble(this.mdlFunctions.ChkVal(this.oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.YesterdayClsPrice)));

							double dRow = valSymbol.Row;
							// With no previous close but an IPO price, change is measured against
							// the IPO price instead. For example, Last 12.50 and IPO 10.00 give
							// Chg 2.50.
							if (valSymbol.Prev == 0 && valSymbol.IPO != 0)
							{
								valSymbol.Chg = valSymbol.Last - valSymbol.IPO;
							}
							this.oListOfSymbols.Symbols[nRow] = valSymbol;
							// Calculate last
							this.oListOfSymbols.Symbols[nRow].CalCulateLast(this.dblCM, this.dblVat);
							this.oListOfSymbols.Symbols[nRow].CalCulateSell(this.dblCM, this.dblVat);
							//Calculate New Price
							this.oListOfSymbols.Symbols[nRow].CalCulateNewPrice(this.dblCM, this.dblVat);
							this.oListOfSymbols.Symbols[nRow] = valSymbol;

							// currLast was saved before the update, so the cell flashes only when
							// the price actually moved, flashing is on and the Last view is shown.
							if (currLast != valSymbol.Last && this.bFlash == true && this.eColumnType == ColType.Last)
							{
								this.oGridlist.FlashActive(Convert.ToInt32(Math.Round(dRow)), (int)PortfolioColumn.Last);
							}
							// The cost cell is repainted in both views, using the holding's Cost
							// value after recalculation.
							RefreshFontColor(Conversions.ToByte(Math.Round(dRow)), (byte)PortfolioColumn.Cost, this.oValueColor);
							RefreshTextMatrix(Conversions.ToByte(Math.Round(dRow)), (byte)PortfolioColumn.Cost, Conversions.ToString(valSymbol.Cost));

							if (valSymbol.Last == 0 || (valSymbol.Prev == 0 && valSymbol.IPO == 0))
							{
								oPriceColor = this.oNoChgColor;
							}
							else if (valSymbol.Last == valSymbol.Ceiling)
							{
								oPriceColor = this.oCeilingColor;
							}
							else if (valSymbol.Last == valSymbol.Floor)
							{
								oPriceColor = this.oFloorColor;
							}
							else {
								oPriceColor = GetCompareColor(0, valSymbol.Chg);
							}
							switch (this.eColumnType)
							{
								case ColType.Last:
									// Symbol
									RefreshFontColor(Conversions.ToByte(Math.Round(dRow)), (byte)PortfolioColumn.Symbol, oPriceColor);

									// Prce
									RefreshFontColor(Conversions.ToByte(Math.Round(dRow)), (byte)PortfolioColumn.Last, oPriceColor);
									oPriceColor = GetCompareColor(0, valSymbol.PortChg);
									//Chg
									RefreshFontColor(Conversions.ToByte(Math.Round(dRow)), (byte)PortfolioColumn.PortChg, oPriceColor);
									RefreshTextMatrix(Conversions.ToByte(Math.Round(dRow)), (byte)PortfolioColumn.Last, Conversions.ToString(valSymbol.Last));
									//portchg
									RefreshTextMatrix(Conversions.ToByte(Math.Round(dRow)), (byte)PortfolioColumn.PortChg, Conversions.ToString(valSymbol.PortChg));
									oPriceColor = GetCompareColor(0, valSymbol.PL);
									//PL
									RefreshFontColor(Conversions.ToByte(Math.Round(dRow)), (byte)PortfolioColumn.PL, oPriceColor);
									RefreshTextMatrix(Conversions.ToByte(Math.Round(dRow)), (byte)PortfolioColumn.PL, Conversions.ToString(valSymbol.PL));
									oPriceColor = GetCompareColor(0, valSymbol.PerPL);
									//PerPL
									RefreshFontColor(Conversions.ToByte(Math.Round(dRow)), (byte)PortfolioColumn.PerPL, oPriceColor);
									RefreshTextMatrix(Conversions.ToByte(Math.Round(dRow)), (byte)PortfolioColumn.PerPL, Strings.Format(valSymbol.PerPL, "#,##0.00"));
									break;

								case ColType.Sell:
									// Symbol
									RefreshFontColor(Conversions.ToByte(Math.Round(dRow)), (byte)PortfolioColumn.Symbol, oPriceColor);

									// Prce
									RefreshFontColor(Conversions.ToByte(Math.Round(dRow)), (byte)PortfolioColumn.SellPrice, this.oNormalColor);
									RefreshTextMatrix(Conversions.ToByte(Math.Round(dRow)), (byte)PortfolioColumn.SellPrice, Conversions.ToString(valSymbol.SellPrice));
									// Chg
									RefreshFontColor(Conversions.ToByte(Math.Round(dRow)), (byte)PortfolioColumn.PortChg, GetCompareColor(0, valSymbol.SellChg));
									RefreshTextMatrix(Conversions.ToByte(Math.Round(dRow)), (byte)PortfolioColumn.PortChg, Conversions.ToString(valSymbol.SellChg));
									oPriceColor = GetCompareColor(0, valSymbol.SellPL);
									RefreshFontColor(Conversions.ToByte(Math.Round(dRow)), (byte)PortfolioColumn.PL, oPriceColor);
									RefreshTextMatrix(Conversions.ToByte(Math.Round(dRow)), (byte)PortfolioColumn.PL, Conversions.ToString(valSymbol.SellPL));

									oPriceColor = GetCompareColor(0, valSymbol.SellPerPL);
									RefreshFontColor(Conversions.ToByte(Math.Round(dRow)), (byte)PortfolioColumn.PerPL, oPriceColor);
									RefreshTextMatrix(Conversions.ToByte(Math.Round(dRow)), (byte)PortfolioColumn.PerPL, Strings.Format(valSymbol.SellPerPL, "#,##0.00"));
									break;
							}
						}
					}

					// Calculate Total
					// Compute TotalPL
					switch (eColumnType)
					{
						case ColType.Last:
							this.oListOfSymbols.CalToTalPLLast();
							double totalPL = this.oListOfSymbols.TotalPLLast;
							this.tstxtTotalPL.Text = Strings.Format(totalPL, "#,##0.00");

							// Compute TotalPerPL
							this.oListOfSymbols.CalToTalperPLLast();

							double totalPerPL = this.oListOfSymbols.TotaPerPLLast;

							this.tstxtTotalPPL.Text = Strings.Format(totalPerPL, "#,##0.00");
							// Compute Total Cost
							this.oListOfSymbols.CalTotalCost();
							double totalCost = this.oListOfSymbols.TotalCost;
							this.tstxtTotalCost.Text = Strings.Format(totalCost, "#,##0.00");
							break;
						case ColType.Sell:
							this.oListOfSymbols.CalToTalPLSell();
							// totalPL, totalPerPL and totalCost are declared in the Last section
							// but share the switch block's scope, so the Sell section assigns them
							// without redeclaring.
							totalPL = this.oListOfSymbols.TotalPLSell;
							this.tstxtTotalPL.Text = Strings.Format(totalPL, "#,##0.00");
							// Compute TotalPerPL
							this.oListOfSymbols.CalToTalperPLSell();

							totalPerPL = this.oListOfSymbols.TotalPerPLSell;
							this.tstxtTotalPPL.Text = Strings.Format(totalPerPL, "#,##0.00");
							// Compute Total Cost
							this.oListOfSymbols.CalTotalCost();
							totalCost = this.oListOfSymbols.TotalCost;
							this.tstxtTotalCost.Text = Strings.Format(totalCost, "#,##0.00");
							break;
					}
				}
			}
			catch (Exception ex) {
				ProjectData.SetProjectError(ex);
				// The exception is logged with the declaring type's name and not rethrown, so a
				// malformed message ends only its own processing.
				this.mdlFunctions.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Loads saved holdings from txt. The part before "#" is the symbol text sent to the web
		/// service. The part after it holds one "|"-separated record per holding, each a
		/// ";"-separated row, symbol, price, quantity, sell price, sell quantity, lower level and
		/// upper level.
		/// </summary>
		private void RunSymbolList(string txt)
				{
            try {
                // The load runs only while FlagGetWs is set. Once the request below is made the
                // flag is cleared, so a second call does nothing until SetNewFormat sets it again.
                if (this.FlagGetWs) {
					//035915|Y,OSSP1;1;0;2;2;N;N;0;0;|Y,OSSP|N,CSL|Y,CSLS|N,FW|N,RCL|Y,BLA|N,CENTEL|N,STEC-WA|Y,SCC|
					string[] parts = Strings.Split(txt, "#", -1, CompareMethod.Binary);
					string symbols = parts[0];
					string[] records = Strings.Split(parts[1], "|", -1, CompareMethod.Binary);
					clsSymbol holding = default(clsSymbol);
					string[] fields;
					byte i = default(byte);
					var loopTo = (byte)(this.oListOfSymbols.Symbols.Count - 1);
					for (i = 0; i <= loopTo; i++) {
						holding = this.oListOfSymbols.Symbols[i];
						// records must hold one record per holding in the list. A short list
						// throws, and the catch then skips the web service call and leaves
						// FlagGetWs set.
						fields = Strings.Split(records[i], ";", -1, CompareMethod.Binary);
						// Holdings are overwritten in list order: record i fills the i-th holding.
						// The row number comes from the record itself, not from i.
						holding.Row = Conversions.ToInteger(fields[0]);
						holding.Symbol = fields[1];
						holding.Price = Conversions.ToDouble(this.mdlFunctions.ChkVal(fields[2]));
						holding.Qty = Conversions.ToInteger(this.mdlFunctions.ChkVal(fields[3]));
						holding.SellPrice = Conversions.ToDouble(this.mdlFunctions.ChkVal(fields[4]));
						holding.SellQty = Conversions.ToInteger(this.mdlFunctions.ChkVal(fields[5]));
						holding.Lower = fields[6];
						// A non-empty lower level registers a "<=" alert, and a non-empty upper
						// level registers a ">=" alert. The first argument is Row minus 2 because
						// data rows start at grid row 2, so row 2 maps to slot 0.
						if (Operators.CompareString(fields[6], "", false) != 0) {
							if (this.AlertSettingEvent != null)
								this.AlertSettingEvent(Conversions.ToByte(Conversions.ToShort(holding.Row) - 2), Conversions.ToByte(holding.Row), holding.Symbol, Conversions.ToString(holding.Price), "<=", holding.Lower, "Port: ");
						}

						holding.Upper = fields[7];
						if (Operators.CompareString(fields[7], "", false) != 0) {
							if (this.AlertSettingEvent != null)
								this.AlertSettingEvent(Conversions.ToByte(Conversions.ToShort(holding.Row) - 2), Conversions.ToByte(holding.Row), holding.Symbol, Conversions.ToString(holding.Price), ">=", holding.Upper, "Port: ");

						}
						this.oListOfSymbols.Symbols[i] = holding;
					}

					// The request sends the auth key and the symbol part. StartGetWsEvent is
					// raised only after the request is made and the flag is cleared.
					this.load_ws.ReturnValueAsync(this.m_KeyAuth, "034", symbols);

					this.FlagGetWs = false;
					if (this.StartGetWsEvent != null)
						this.StartGetWsEvent("", "SET");
				}
			}
			catch (Exception ex) {
				ProjectData.SetProjectError(ex);
				this.mdlFunctions.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Hides every in-place editor over the grid. LoadControl calls this in its finally block,
		/// so the editors start hidden even when setup fails.
		/// </summary>
		private void VisibleControl()
		{
			try {
				this.ComboBox_AutoComplete.Visible = false;
				this.tbLower.Visible = false;
				this.tbUpper.Visible = false;
				this.tbPrice.Visible = false;
				this.tbSellPrice.Visible = false;
				this.tbQty.Visible = false;
				this.tbSellQty.Visible = false;
				this.tbPerPL.Visible = false;
			}
			catch (Exception ex) {
				ProjectData.SetProjectError(ex);
				this.mdlFunctions.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex);
				ProjectData.ClearProjectError();
			}
		}
		/// <summary>
		/// Returns true when strSymbolList lacks either "#" or "|". InStr gives a 1-based position
		/// and 0 when the character is absent, so either separator missing means the text is not in
		/// the format RunSymbolList parses.
		/// </summary>
		private bool IsDragSymbol()
		{
			if (Strings.InStr(this.strSymbolList, "#", CompareMethod.Binary) < 1 || Strings.InStr(this.strSymbolList, "|", CompareMethod.Binary) < 1)
				return true;
			else
				return false;
		}

		/// <summary>
		/// Rebuilds the holding list and grid rows from strSymbolList, then reapplies alignment and
		/// number formats to every data row. FlagGetWs is cleared for the duration and set again in
		/// the finally block, so DataIn ignores messages during the rebuild and resumes afterward
		/// even after a failure.
		/// </summary>
		private void SetNewFormat()
		{
			try {
				try {
					this.FlagGetWs = false;
					if (Operators.CompareString(this.strSymbolList, "", false) != 0) {
						// clear selected row before set new
						// clear text before set new format
						try {
							this.oGridlist.SetDefaultScrollBar();
							this.oGridlist.CurrentColumnSort = null;
							this.intCurRow = this.oGridlist.Rows;
						}
						catch (Exception ex) {
							ProjectData.SetProjectError(ex);
							ProjectData.ClearProjectError();
						}

						string[] parts = null;
						string[] symbolNames = null;
						parts = Strings.Split(this.strSymbolList, "#", -1, CompareMethod.Binary);
						string symbols = parts[0];
						// The row count is the number of ";"-separated names before "#". For
						// example, "A;B;C#..." gives three grid rows, and a trailing ";" adds one
						// more empty name.
						symbolNames = Strings.Split(symbols, ";", -1, CompareMethod.Binary);
						double rowCount = symbolNames.Length;
						this.oListOfSymbols.Symbols = null;
						// A fresh clsListOfSymbols replaces the old one, so earlier holdings and
						// their live values are dropped.
						this.oListOfSymbols = new clsListOfSymbols();
						this.Rows = rowCount;

						this.oGridlist.RemoveAllItem();
						this.SetFormatHeadTable();
						byte i = default(byte);
						var loopTo = (byte)Math.Round(rowCount);
						for (i = 1; i <= loopTo; i++)
							this.oGridlist.AddItem("");

						// The third "#" part holds VAT, then commission, separated by ";". A list
						// with fewer than three parts throws here, and the catch below logs it.
						string[] vatAndCM = Strings.Split(parts[2], ";", -1, CompareMethod.Binary);
						this.Vat = Conversions.ToDouble(vatAndCM[0]);
						this.CM = Conversions.ToDouble(vatAndCM[1]);
					}

					int j = default(int);
					var loopTo1 = this.oGridlist.Rows;
					// Row 1 is the header, so formatting starts at row 2 and covers every row,
					// including those just added.
					for (j = 2; j <= loopTo1; j++) {
						//Symbol
						this.oGridlist.set_TextAlignMatrix(j, (int)PortfolioColumn.Symbol, StockGridList.TextAlign.TextLeft);
						//Price
						this.oGridlist.set_TextAlignMatrix(j, (int)PortfolioColumn.Price, StockGridList.TextAlign.TextCenter);
						//Qty
						this.oGridlist.set_TextAlignMatrix(j, (int)PortfolioColumn.Qty, StockGridList.TextAlign.TextCenter);
						//Cost
						this.oGridlist.set_TextAlignMatrix(j, (int)PortfolioColumn.Cost, StockGridList.TextAlign.TextCenter);
						//Last
						this.oGridlist.set_TextAlignMatrix(j, (int)PortfolioColumn.Last, StockGridList.TextAlign.TextCenter);
						//SellPRICE

						this.oGridlist.set_TextAlignMatrix(j, (int)PortfolioColumn.SellPrice, StockGridList.TextAlign.TextCenter);
						//Chg
						this.oGridlist.set_TextAlignMatrix(j, (int)PortfolioColumn.PortChg, StockGridList.TextAlign.TextCenter);
						//PL
						this.oGridlist.set_TextAlignMatrix(j, (int)PortfolioColumn.PL, StockGridList.TextAlign.TextCenter);
						//PerPL
						this.oGridlist.set_TextAlignMatrix(j, (int)PortfolioColumn.PerPL, StockGridList.TextAlign.TextCenter);
						//Lower
						this.oGridlist.set_TextAlignMatrix(j, (int)PortfolioColumn.Lower, StockGridList.TextAlign.TextCenter);
						//Upper
						this.oGridlist.set_TextAlignMatrix(j, (int)PortfolioColumn.Upper, StockGridList.TextAlign.TextCenter);

						this.oGridlist.set_FormatStringMatrix(j, (int)PortfolioColumn.Symbol, "");
						//Price
						this.oGridlist.set_FormatStringMatrix(j, (int)PortfolioColumn.Price, "#,##0.00");
						//Qty
						this.oGridlist.set_FormatStringMatrix(j, (int)PortfolioColumn.Qty, "#,##0");
						//Cost
						this.oGridlist.set_FormatStringMatrix(j, (int)PortfolioColumn.Cost, "#,##0.00");
						//MarketPrice
						this.oGridlist.set_FormatStringMatrix(j, (int)PortfolioColumn.Last, "#,##0.00");
						//MarketChg
						this.oGridlist.set_FormatStringMatrix(j, (int)PortfolioColumn.PortChg, "#,##0.00");
						//SellPRICE

						this.oGridlist.set_FormatStringMatrix(j, (int)PortfolioColumn.SellPrice, "#,##0.00");
						//PL
						this.oGridlist.set_FormatStringMatrix(j, (int)PortfolioColumn.PL, "#,##0.00");

						this.oGridlist.set_FormatStringMatrix(j, (int)PortfolioColumn.PerPL, "#,##0.00");
						//Lower
						this.oGridlist.set_FormatStringMatrix(j, (int)PortfolioColumn.Lower, "#,##0.00");
						//Upper
						this.oGridlist.set_FormatStringMatrix(j, (int)PortfolioColumn.Upper, "#,##0.00");

					}

					// Shows the current VAT and commission and resets the three total boxes to
					// 0.00 until the next LE message recomputes them.
					tstxtVat.Text = Strings.Format(this.dblVat, "#,##0.00"); this.tstxtCM.Text = Strings.Format(this.dblCM, "#,##0.0000"); this.tstxtTotalCost.Text = Strings.Format(Conversion.Val("0.00"), "#,##0.00"); this.tstxtTotalPL.Text = Strings.Format(Conversion.Val("0.00"), "#,##0.00"); this.tstxtTotalPPL.Text = Strings.Format(Conversion.Val("0.00"), "#,##0.00");


				}
				catch (Exception ex) {
					ProjectData.SetProjectError(ex);

					this.mdlFunctions.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex);
					ProjectData.ClearProjectError();
				}
			}
			finally {
				this.FlagGetWs = true;
				PictureBox1.Refresh();
			}
		}

		/// <summary>
		/// Paints the background of each header cell in row 1, across all columns, with
		/// oHeaderBgColor.
		/// </summary>
		private void SetHeaderBgColor()
		{
			int j = default(int);
			var loopTo = this.oGridlist.Cols;
			for (j = 1; j <= loopTo; j++)
				this.RefreshBgColor(1d, j, this.oHeaderBgColor);
		}

		/// <summary>
		/// Runs the same loop for header text colour through RefreshFontColor, which skips cells
		/// already in that colour.
		/// </summary>
		private void SetFontHeaderColor()
		{
			int j = default(int);
			var loopTo = this.oGridlist.Cols;
			for (j = 1; j <= loopTo; j++)
				this.RefreshFontColor(1, Conversions.ToByte(j), this.oFontHeaderColor);
		}

		/// <summary>
		/// Has no body, but LoadControl still calls it as one step of its setup sequence.
		/// </summary>
		private void SetSubHeaderBgColor()
		{
		}

		/// <summary>
		/// Empties the portfolio. It blanks grid text on rows that held a symbol, resets scroll,
		/// sort and totals, then replaces every holding with a new clsSymbol and announces each one
		/// through ItemChangeEvent. It does nothing until LoadControl has run.
		/// </summary>
		public void ClearGridList()
		{
			try {
				if (this.bLoaded == false)
					return;
				double j = default(double);
				foreach (clsSymbol oTmpSymbol in this.oListOfSymbols.Symbols)
				{
					if (Operators.CompareString(oTmpSymbol.Symbol, "", false) != 0) {
						// Clear Symbol
						oTmpSymbol.Symbol = "";
						var loopTo = (double)this.oGridlist.Cols;
						for (j = 1d; j <= loopTo; j += 1d)
							this.oGridlist.set_TextMatrix(oTmpSymbol.Row, Conversions.ToInteger(Math.Round(j)), "");
					}
				}

				try {
					// Hide autocomplete
					this.ComboBox_AutoComplete.Visible = false;
					oGridlist.SetDefaultScrollBar();
					oGridlist.CurrentColumnSort = null;
					intCurRow = this.oGridlist.Rows;
				}
				catch (Exception ex) {
					ProjectData.SetProjectError(ex);
					ProjectData.ClearProjectError();
				}
				this.tstxtVat.Text = Strings.Format(this.dblVat, "#,##0.00"); this.tstxtCM.Text = Strings.Format(this.dblCM, "#,##0.0000"); this.tstxtTotalCost.Text = Strings.Format(Conversion.Val("0.00"), "#,##0.00"); this.tstxtTotalPL.Text = Strings.Format(Conversion.Val("0.00"), "#,##0.00"); this.tstxtTotalPPL.Text = Strings.Format(Conversion.Val("0.00"), "#,##0.00");


			PictureBox1.Refresh();

			// Rows is set back to m_Rows before the holdings are replaced.
			this.Rows = this.m_Rows;

				int i, j2 = default(int);
				clsSymbol newSymbol = default(clsSymbol);
				 j2 = this.oListOfSymbols.Symbols.Count - 1;
				 i = 2;
				 var loopTo2 = j2;
				 for (j2 = 0; j2 <= loopTo2; j2++) {
					 newSymbol = new clsSymbol();
					 // New holdings get grid rows numbered from 2 in list order, so index 0 sits
					 // on row 2 and index 1 on row 3. This matches the Row minus 2 mapping used
					 // for alerts.
					 newSymbol.Row = i;
					 this.oListOfSymbols.Symbols[j2] = newSymbol;
					 i = i + 1;
					 // The event carries the list index as text, the new holding's empty values,
					 // and the current VAT and commission.
					 if (this.ItemChangeEvent != null)
						 this.ItemChangeEvent(0, Conversions.ToString(j2), newSymbol.Symbol, Conversions.ToString(newSymbol.Price), Conversions.ToString(newSymbol.Qty), Conversions.ToString(newSymbol.SellPrice), Conversions.ToString(newSymbol.SellQty), newSymbol.Lower, newSymbol.Upper, Conversions.ToString(this.dblVat), Conversions.ToString(this.dblCM));

				 }

				 if (this.bLoaded == true)
					 PictureBox1.Refresh();

			}
			catch (Exception ex) {
				ProjectData.SetProjectError(ex);

				this.mdlFunctions.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex);
				ProjectData.ClearProjectError();
			}
		}
		/// <summary>
		/// Writes and redraws a cell only when its text colour differs, so repeated updates with
		/// the same colour cost no drawing. GetDC runs before DrawCell, which paints with gDC.
		/// </summary>
		private void RefreshFontColor(byte Row, byte Col, Color Color)
		{
			if (this.oGridlist.get_ForeColorMatrix(Row, Col) != Color) {
				GetDC();
				this.oGridlist.set_ForeColorMatrix(Row, Col, Color);
				this.oGridlist.DrawCell(Row, Col, this.gDC);
			}
		}

		public void RefreshBgtColor(byte Row, byte Col, Color Color)
		{
			if (this.oGridlist.get_ForeColorMatrix(Row, Col) != Color) {
				GetDC();
				this.oGridlist.set_BackColorMatrix(Row, Col, Color);
				this.oGridlist.DrawCell(Row, Col, this.gDC);
			}
		}

		/// <summary>
		/// Runs the one-time setup in order: device context, header, rows, column type, fonts,
		/// colours, texts, widths and picture box size, then autocomplete and the HTML body. It
		/// finally loads saved holdings when strSymbolList is not empty.
		/// </summary>
		public void LoadControl()
		{
			try {
				if (this.bLoaded == false) {
					GetDC();
					DrawHeadTable();
					AddRows();
					SetColumnType();
					SetFontName();
					SetFontSize();
					SetBgColor();
					SetGridColor();
					SetSubHeaderBgColor();
					SetArrText();
					SetMinColumnWidth();
					ResizePictureBox();
					initialAutoComplete();
					InitialHtmlBody();

					if (Operators.CompareString(this.strSymbolList, "", false) != 0)
						RunSymbolList(this.strSymbolList);
				}
			}
			catch (Exception ex) {
				ProjectData.SetProjectError(ex);

				this.mdlFunctions.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex);
				ProjectData.ClearProjectError();
			}
			finally {
				// bLoaded is set in finally, so a failed setup is not retried by a later call, and
				// ClearGridList will then run against whatever was built.
				this.bLoaded = true;
				VisibleControl();
				PictureBox1.Refresh();
			}
		}

		private void wcPortfolioSet_Load(object sender, EventArgs e)
		{
		}

		private System.ComponentModel.BackgroundWorker bgInitialHtmlBody
		{
			get { return _bgInitialHtmlBody; }
			// Synchronized makes the setter lock on the control instance, so concurrent
			// assignments of the worker run one at a time.
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				this._bgInitialHtmlBody = value;
			}
		}
	}
}
