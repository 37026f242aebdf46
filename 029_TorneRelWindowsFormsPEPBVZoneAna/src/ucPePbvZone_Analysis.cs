/*
 * Shows where a symbol's P/E or P/BV stands against its own history, as a Windows Forms control
 * that a host embeds and feeds. LoadControl, or a change of symbol, type or period, sends an
 * asynchronous request; the reply handler keeps the per-share figure, last close and daily ratios
 * in fields that ShowZones reads to build a five-row grid and the info label. Growth, years and
 * spread choices only recompute from those kept fields. DataIn updates the last price from live
 * trade messages and redraws. Host events report loading, errors, setting changes, drags and
 * clicks.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using Message = TorneRel.Libraries.BroadcastMsg.Message;
using TorneRel.Libraries.WebService.wsRef;

namespace TorneRel.Windows.Forms.PE_PBVZoneAnalysis
{
    /// <summary>
    /// P/E or P/BV zones of one symbol: its daily ratio over the period (Cmd 0183) is cut into five
    /// zones, either at the average and one and two standard deviations from it (GroupSpread "0") or
    /// at even steps from the lowest to the highest ratio (GroupSpread "1"). Each zone shows its
    /// ratio, the share of days the ratio stood at or above it, and the price it gives on the
    /// per-share figure grown by Trailing_EPS percent a year for ContinueGrowth years.
    /// </summary>
    public class ucPePbvZone_Analysis : UserControl
    {
        public delegate void SymbolHandler(string Symbol);
        public delegate void SymbolTypeHandler(string Symbol, string TypeSymbol);
        public delegate void DragHandler(string Symbol, Color Color);
        public delegate void ErrorHandler(string SubName, string ErrorMsg);
        /// <summary>
        /// Carries the settings as stored in the fields; GroupSpread arrives as the combo's index
        /// text, "0" or "1", not the shown "SD" or "Min-Max".
        /// </summary>
        public delegate void ItemChangeHandler(string Symbol, string Type, string Peroid, string Trailing_EPS, string ContinueGrowth, string GroupSpread);

        /// <summary>
        /// Activated fires when the grid gets focus; the loading pair brackets each request, with
        /// Disableloading raised on every reply, including replies that are then dropped.
        /// </summary>
        public event Action Activated;
        public event Action Disableloading;
        public event Action EnableLoading;
        public event SymbolHandler DoubleclickOpenGraph;
        public event SymbolHandler OpenWith;
        public event DragHandler Drag;
        public event ItemChangeHandler ItemChange;
        public event SymbolTypeHandler LoadComplete;
        public event SymbolTypeHandler StartGetWs;
        public event ErrorHandler SendErrorMsg;

        /// <summary>
        /// Colours read at each ShowZones: FontNormalColor for all cells, ValueColor for the ratio
        /// column, Up/NoChg/Down for the price column.
        /// </summary>
        public Color FontNormalColor = Color.White, ValueColor = Color.Yellow, SubHeaderBgColor, SortHeaderBgColor;
        public Color UpColor = Color.Lime, NoChgColor = Color.Yellow, DownColor = Color.Red, CeilingColor, FloorColor;

        public readonly ToolStripComboBox ComboBoxAutoComplete = new ToolStripComboBox { AutoCompleteMode = AutoCompleteMode.SuggestAppend, AutoCompleteSource = AutoCompleteSource.CustomSource };
        public readonly ToolStripComboBox ComboBoxType = new ToolStripComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Width = 60 };
        public readonly ToolStripComboBox ComboBoxPeriod = new ToolStripComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Width = 50 };
        public readonly ToolStripComboBox ComboBoxTrailingEPS = new ToolStripComboBox { Width = 50 };
        public readonly ToolStripComboBox ComboBoxCGrowth = new ToolStripComboBox { Width = 50 };
        public readonly ToolStripComboBox ComboBoxGroupSpread = new ToolStripComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Width = 80 };

        private readonly ToolStrip toolStrip = new ToolStrip { Dock = DockStyle.Top, GripStyle = ToolStripGripStyle.Hidden };
        private readonly Label lblInfo = new Label { Dock = DockStyle.Top, Height = 20 };
        /// <summary>
        /// Four columns, in order: zone name, ratio, percent of days at or above, and price.
        /// </summary>
        private readonly DataGridView gridZone = new DataGridView { Dock = DockStyle.Fill, ReadOnly = true, RowHeadersVisible = false, AllowUserToAddRows = false,
            ColumnCount = 4, AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill, EnableHeadersVisualStyles = false, SelectionMode = DataGridViewSelectionMode.FullRowSelect };
        /// <summary>
        /// One proxy for all requests; results arrive only through its ReturnValueCompleted event,
        /// which the constructor hooks.
        /// </summary>
        private readonly Service WebServices = new Service();
        private readonly Message oMsg = new Message();
        /// <summary>
        /// Rebuilt from scratch on every ShowZones, one entry per grid row.
        /// </summary>
        private readonly List<clsAnalysis> lstAnalysis = new List<clsAnalysis>();
        /// <summary>
        /// Daily ratios in reply order, so the last entry is the one ShowInfo shows as current;
        /// empty means no data, and ShowZones then leaves the grid empty.
        /// </summary>
        private List<double> lstRatio = new List<double>();
        private double dblPerShare, dblLastClose;
        /// <summary>
        /// Defaults match the constructor's initial selections: PE, 7 years, 28% growth for 2
        /// years, SD spread.
        /// </summary>
        private string m_SymbolList = "", m_PType = "PE", m_Period = "7", m_TrailingEPS = "28", m_ContinueGrowth = "2", m_GroupSpread = "0", m_FullName = "";
        private string m_FontName = "Tahoma";
        private int m_FontSize = 9;
        private bool bLoaded, bDragging;

        public ucPePbvZone_Analysis()
        {
            ComboBoxType.Items.AddRange(new object[] { "PE", "PBV" });
            ComboBoxPeriod.Items.AddRange(new object[] { "1", "3", "5", "7", "10" });
            ComboBoxTrailingEPS.Items.AddRange(new object[] { "0", "10", "20", "28", "30", "40", "50" });
            ComboBoxCGrowth.Items.AddRange(new object[] { "0", "1", "2", "3", "4", "5" });
            ComboBoxGroupSpread.Items.AddRange(new object[] { "SD", "Min-Max" });
            // These selections run before the handlers below are attached, so they raise no
            // Changed calls.
            ComboBoxType.SelectedIndex = 0;
            ComboBoxPeriod.SelectedIndex = 3;
            ComboBoxTrailingEPS.Text = m_TrailingEPS;
            ComboBoxCGrowth.Text = m_ContinueGrowth;
            ComboBoxGroupSpread.SelectedIndex = 0;
            toolStrip.Items.AddRange(new ToolStripItem[] { ComboBoxAutoComplete, ComboBoxType, new ToolStripLabel("Period (Y)"), ComboBoxPeriod,
                new ToolStripLabel("EPS growth %"), ComboBoxTrailingEPS, new ToolStripLabel("Years"), ComboBoxCGrowth, ComboBoxGroupSpread });
            gridZone.Columns[0].HeaderText = "Zone";
            gridZone.Columns[1].HeaderText = "P/E";
            gridZone.Columns[2].HeaderText = "% days at or above";
            gridZone.Columns[3].HeaderText = "Price";
            Controls.Add(gridZone);
            Controls.Add(lblInfo);
            Controls.Add(toolStrip);

            // Enter or a pick from the list both go through ChangeSymbol, which accepts only
            // listed symbols.
            ComboBoxAutoComplete.KeyDown += (s, e) => { if (e.KeyCode == Keys.Enter) ChangeSymbol(ComboBoxAutoComplete.Text); };
            ComboBoxAutoComplete.SelectedIndexChanged += (s, e) => { if (ComboBoxAutoComplete.SelectedItem != null) ChangeSymbol(ComboBoxAutoComplete.SelectedItem.ToString()); };
            ComboBoxType.SelectedIndexChanged += (s, e) => Changed(ref m_PType, ComboBoxType.Text, true);
            ComboBoxPeriod.SelectedIndexChanged += (s, e) => Changed(ref m_Period, ComboBoxPeriod.Text, true);
            // These two boxes are editable and use TextChanged, so each keystroke recomputes the
            // zones; text that does not parse counts as 0 through Val.
            ComboBoxTrailingEPS.TextChanged += (s, e) => Changed(ref m_TrailingEPS, ComboBoxTrailingEPS.Text, false);
            ComboBoxCGrowth.TextChanged += (s, e) => Changed(ref m_ContinueGrowth, ComboBoxCGrowth.Text, false);
            // The spread is stored as the selected index, "0" for SD and "1" for Min-Max, which is
            // what ShowZones tests.
            ComboBoxGroupSpread.SelectedIndexChanged += (s, e) => Changed(ref m_GroupSpread, ComboBoxGroupSpread.SelectedIndex.ToString(), false);
            WebServices.ReturnValueCompleted += WebServices_ReturnValueCompleted;
            gridZone.Enter += (s, e) => Activated?.Invoke();
            gridZone.CellDoubleClick += (s, e) => { if (m_SymbolList != "") DoubleclickOpenGraph?.Invoke(m_SymbolList); };
            // A left press arms a drag and a right press raises OpenWith; the first move with the
            // left button held raises Drag once and disarms it, so one press gives at most one
            // Drag.
            gridZone.MouseDown += (s, e) => { bDragging = e.Button == MouseButtons.Left; if (e.Button == MouseButtons.Right && m_SymbolList != "") OpenWith?.Invoke(m_SymbolList); };
            gridZone.MouseMove += (s, e) => { if (bDragging && e.Button == MouseButtons.Left && m_SymbolList != "") { bDragging = false; Drag?.Invoke(m_SymbolList, FontNormalColor); } };
        }

        #region Connection
        /// <summary>
        /// Passed as the first argument of every request.
        /// </summary>
        public string KeyAuth { get; set; } = "";
        public string URL { get { return WebServices.Url; } set { WebServices.Url = value; } }
        public System.Net.WebProxy SetIProxy { set { WebServices.Proxy = value; } }
        public int SetMyTimeOut { set { WebServices.Timeout = value; } }
        public bool SetMyKeepAlive { set { WebServices.MyKeepAlive = value; } }
        public System.Web.Services.Protocols.SoapProtocolVersion SetMySoapVersion { set { WebServices.SoapVersion = value; } }
        public Version SetMyHttpVersion { set { WebServices.MyHttpVersion = value; } }
        #endregion

        #region Look
        public bool AutoComplete { set { ComboBoxAutoComplete.AutoCompleteMode = value ? AutoCompleteMode.SuggestAppend : AutoCompleteMode.None; } }
        public Color BgColor { get { return gridZone.BackgroundColor; } set { gridZone.BackgroundColor = value; gridZone.DefaultCellStyle.BackColor = value; lblInfo.BackColor = value; } }
        public Color GridColor { get { return gridZone.GridColor; } set { gridZone.GridColor = value; } }
        public Color HeadBgColor { set { gridZone.ColumnHeadersDefaultCellStyle.BackColor = value; } }
        public Color FontHeaderColor { set { gridZone.ColumnHeadersDefaultCellStyle.ForeColor = value; lblInfo.ForeColor = value; } }
        /// <summary>
        /// Each set builds a new Font from the stored name and size, so the two properties can be
        /// set in either order.
        /// </summary>
        public string FontName { get { return m_FontName; } set { m_FontName = value; gridZone.Font = new Font(m_FontName, m_FontSize); } }
        public int FontSize { get { return m_FontSize; } set { m_FontSize = value; gridZone.Font = new Font(m_FontName, m_FontSize); } }
        #endregion

        /// <summary>The company name the host looks up when a symbol is asked for.</summary>
        public string SymbollistFullName { get { return m_FullName; } set { m_FullName = value; ShowInfo(); } }

        /// <summary>The symbol; once loaded, a new one is asked for at once.</summary>
        public string SymbolList
        {
            get { return m_SymbolList; }
            // Before LoadControl the value is only trimmed and uppercased and stored, with no list
            // check and no request.
            set { if (bLoaded) ChangeSymbol(value); else m_SymbolList = value.Trim().ToUpper(); }
        }

        /// <summary>
        /// The field is written before the combo, so the combo's handler finds no change: setting
        /// these from code neither asks the server nor raises ItemChange.
        /// </summary>
        public string PType { get { return m_PType; } set { m_PType = value; ComboBoxType.Text = value; } }
        public string PeriodList { get { return m_Period; } set { m_Period = value; ComboBoxPeriod.Text = value; } }
        public string Trailing_EPS { get { return m_TrailingEPS; } set { m_TrailingEPS = value; ComboBoxTrailingEPS.Text = value; } }
        public string ContinueGrowth { get { return m_ContinueGrowth; } set { m_ContinueGrowth = value; ComboBoxCGrowth.Text = value; } }
        /// <summary>
        /// Any value but "0" selects Min-Max, and the handler then rewrites the field to "1"; after
        /// LoadControl this also raises ItemChange and recomputes.
        /// </summary>
        public string GroupSpread { get { return m_GroupSpread; } set { m_GroupSpread = value; ComboBoxGroupSpread.SelectedIndex = value == "0" ? 0 : 1; } }

        public void LoadControl()
        {
            // Until this flag is set, user changes are stored but nothing is fetched or redrawn.
            bLoaded = true;
            if (m_SymbolList != "") GetWebService();
        }

        /// <summary>
        /// Only a symbol of the list the host gives (ComboBoxAutoComplete items) is asked for; any
        /// other text is left and the control keeps its symbol.
        /// </summary>
        private void ChangeSymbol(string strSymbol)
        {
            strSymbol = strSymbol.Trim().ToUpper();
            // An empty or unchanged symbol is ignored, so pressing Enter again does not refetch.
            if (strSymbol == "" || strSymbol == m_SymbolList) return;
            if (!ComboBoxAutoComplete.Items.Contains(strSymbol))
            {
                // The box is reset to the symbol still in use.
                ComboBoxAutoComplete.Text = m_SymbolList;
                return;
            }
            m_SymbolList = strSymbol;
            RaiseItemChange();
            GetWebService();
        }

        /// <summary>A choice of the user: type and period ask the server again, the rest recompute the zones.</summary>
        private void Changed(ref string strField, string strValue, bool bAsk)
        {
            // The ref parameter lets every combo share this one routine while writing its own
            // field.
            if (strField == strValue) return;
            strField = strValue;
            if (!bLoaded) return;
            RaiseItemChange();
            if (bAsk) GetWebService(); else ShowZones();
        }

        private void RaiseItemChange()
        {
            ItemChange?.Invoke(m_SymbolList, m_PType, m_Period, m_TrailingEPS, m_ContinueGrowth, m_GroupSpread);
        }

        private void GetWebService()
        {
            try
            {
                ComboBoxAutoComplete.Text = m_SymbolList;
                StartGetWs?.Invoke(m_SymbolList, "S");
                EnableLoading?.Invoke();
                // Years become days at 365 a year, with no leap days: period "7" gives 2555, and
                // unreadable text gives 0.
                int intDays = (int)(Val(m_Period) * 365);
                // The request carries days but the user state carries the period in years, e.g.
                // "PTT;PE;2555" against "PTT;PE;7"; the reply handler matches the state against
                // the current settings.
                WebServices.ReturnValueAsync(KeyAuth, "0183", m_SymbolList + ";" + m_PType + ";" + intDays, m_SymbolList + ";" + m_PType + ";" + m_Period);
            }
            catch (Exception ex)
            {
                SendErrorMsg?.Invoke("GetWebService", ex.Message);
            }
        }

        /// <summary>The reply of the request still wanted: "per-share;last close|date;close;ratio#...".</summary>
        private void WebServices_ReturnValueCompleted(object sender, ReturnValueCompletedEventArgs e)
        {
            Disableloading?.Invoke();
            try
            {
                // A reply for settings that have since changed, or one that failed, is dropped
                // without clearing what is shown.
                if (e.Error != null || (string)e.UserState != m_SymbolList + ";" + m_PType + ";" + m_Period) return;
                // Cleared before parsing, so a reply without exactly one '|' or containing "ERROR"
                // leaves no ratios and shows the "no P/E" or "no P/BV" label.
                lstRatio = new List<double>();
                dblPerShare = 0;
                string[] arrParts = e.Result.Split('|');
                if (arrParts.Length == 2 && !e.Result.Contains("ERROR"))
                {
                    string[] arrHead = arrParts[0].Split(';');
                    dblPerShare = Val(arrHead[0]);
                    dblLastClose = Val(arrHead[1]);
                    // Each day needs at least three ';' fields; a shorter one throws, the error
                    // goes to SendErrorMsg, and neither ShowZones nor LoadComplete runs.
                    foreach (string strDay in arrParts[1].Split(new[] { '#' }, StringSplitOptions.RemoveEmptyEntries))
                        lstRatio.Add(Val(strDay.Split(';')[2]));
                }
                ShowZones();
                LoadComplete?.Invoke(m_SymbolList, "S");
            }
            catch (Exception ex)
            {
                SendErrorMsg?.Invoke("WebServices_ReturnValueCompleted", ex.Message);
            }
        }

        /// <summary>Computes the five zones from the ratios and shows them, highest first.</summary>
        private void ShowZones()
        {
            lstAnalysis.Clear();
            gridZone.Rows.Clear();
            gridZone.DefaultCellStyle.ForeColor = FontNormalColor;
            gridZone.Columns[1].HeaderText = m_PType == "PBV" ? "P/BV" : "P/E";
            if (lstRatio.Count > 0)
            {
                double dblAvg = lstRatio.Average();
                // Population deviation, divided by the count: ratios 10, 12, 14 give average 12
                // and SD sqrt(8/3), about 1.633.
                double dblSD = Math.Sqrt(lstRatio.Sum(r => (r - dblAvg) * (r - dblAvg)) / lstRatio.Count);
                double dblMin = lstRatio.Min(), dblMax = lstRatio.Max();
                // Per-share figure compounded yearly: 5 at 28% for 2 years gives 5 × 1.28² =
                // 8.192.
                double dblForecast = dblPerShare * Math.Pow(1 + Val(m_TrailingEPS) / 100, Val(m_ContinueGrowth));
                string[] arrNames = m_GroupSpread == "0" ? new[] { "+2 SD", "+1 SD", "Avg", "-1 SD", "-2 SD" } : new[] { "Max", "75%", "50%", "25%", "Min" };
                for (int i = 0; i < 5; i++)
                {
                    // Row i steps down from the top: with 10, 12, 14 the SD zones are 15.27,
                    // 13.63, 12, 10.37, 8.73, and the Min-Max zones step by (14 − 10) / 4 = 1 from
                    // 14 down to 10.
                    double dblZone = m_GroupSpread == "0" ? dblAvg + (2 - i) * dblSD : dblMax - i * (dblMax - dblMin) / 4;
                    var oZone = new clsAnalysis
                    {
                        PE_Zone_p = Math.Round(dblZone, 2),
                        High_Percent_PE = lstRatio.Count(r => r >= Math.Round(dblZone, 2)) * 100.0 / lstRatio.Count,
                        Price_Fore_p = Math.Round(dblZone, 2) * dblForecast
                    };
                    lstAnalysis.Add(oZone);
                    int intRow = gridZone.Rows.Add(arrNames[i], oZone.PE_Zone_p.ToString("0.00"), oZone.High_Percent_PE.ToString("0.00"), oZone.Price_Fore_p.ToString("0.00"));
                    // Compared with the last close from the reply or the latest live trade; a
                    // price equal to it gets NoChgColor.
                    gridZone.Rows[intRow].Cells[3].Style.ForeColor = oZone.Price_Fore_p > dblLastClose ? UpColor : oZone.Price_Fore_p < dblLastClose ? DownColor : NoChgColor;
                    gridZone.Rows[intRow].Cells[1].Style.ForeColor = ValueColor;
                }
            }
            ShowInfo();
        }

        /// <summary>Live trades (LE) of the symbol: its last price, against which the zones' prices are coloured.</summary>
        public void DataIn(string strText)
        {
            try
            {
                oMsg.DataInMsg(strText);
                // Only trades of the current symbol count, and only after ratios have loaded, so
                // no empty grid is redrawn.
                if (oMsg.MsgType != "LE" || oMsg.GetValue(Message.SET_LE.Share).Trim() != m_SymbolList || lstRatio.Count == 0) return;
                // The trade price replaces the reply's close; the redraw recolours every price
                // cell against it.
                dblLastClose = Val(oMsg.GetValue(Message.SET_LE.ExcPrice));
                ShowZones();
            }
            catch (Exception ex)
            {
                SendErrorMsg?.Invoke("DataIn", ex.Message);
            }
        }

        private void ShowInfo()
        {
            string strRatio = m_PType == "PBV" ? "P/BV" : "P/E";
            // Without ratios only the symbol, name and the missing ratio are shown; otherwise the
            // close, the last daily ratio, and the per-share figure labelled EPS or BVPS.
            lblInfo.Text = lstRatio.Count == 0
                ? m_SymbolList + " " + m_FullName + ": no " + strRatio
                : m_SymbolList + " " + m_FullName + "  Close " + dblLastClose.ToString("0.00") + "  " + strRatio + " " + lstRatio.Last().ToString("0.00")
                  + "  " + (m_PType == "PBV" ? "BVPS " : "EPS ") + dblPerShare.ToString("0.00");
        }

        private static double Val(string str)
        {
            double dbl;
            // Invariant culture, so a '.' decimal parses the same under any system locale;
            // anything unparseable, empty text included, yields 0.
            return double.TryParse(str, NumberStyles.Float, CultureInfo.InvariantCulture, out dbl) ? dbl : 0;
        }
    }
}
