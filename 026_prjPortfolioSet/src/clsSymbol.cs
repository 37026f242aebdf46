namespace prjPortfolioSet
{
	using System;

	/// <summary>
	/// One holding of the portfolio: what the user entered (buy price and quantity, what is sold
	/// and at what price, the alert limits) and the market prices of its symbol, with the cost and
	/// the profit or loss worked out from them. Commission (CM, % of the value) and VAT (% of the
	/// commission) are paid on buying and on selling.
	/// </summary>
	public class clsSymbol
	{
		public int Row;
		public string Symbol = "";
		public double Price;
		public int Qty;
		public double SellPrice;
		public int SellQty;
		public string Lower = "";
		public string Upper = "";

		public double Last;
		public double Chg;
		public double Prev;
		public double IPO;
		public double Ceiling;
		public double Floor;

		/// <summary>Price times Qty with the buying commission and its VAT.</summary>
		public double Cost;
		/// <summary>Last against the buy price, per share.</summary>
		public double PortChg;
		public double PL;
		public double PerPL;
		/// <summary>The sold part: sell price against the buy price, per share, and its P/L.</summary>
		public double SellChg;
		public double SellPL;
		public double SellPerPL;
		/// <summary>The buy cost, with fees, of the sold quantity.</summary>
		public double SellCost;

		private static double Fee(double CM, double Vat)
		{
			return CM / 100 * (1 + Vat / 100);
		}

		/// <summary>The cost of the holding at its buy price, fees included.</summary>
		public void CalCulateNewPrice(double CM, double Vat)
		{
			this.Cost = Math.Round(this.Price * this.Qty * (1 + Fee(CM, Vat)), 2);
		}

		/// <summary>P/L if the whole holding were sold at the last price, net of fees.</summary>
		public void CalCulateLast(double CM, double Vat)
		{
			double dblCost = this.Price * this.Qty * (1 + Fee(CM, Vat));
			if (this.Last == 0 || this.Qty == 0) {
				this.PortChg = 0;
				this.PL = 0;
				this.PerPL = 0;
				return;
			}
			this.PortChg = Math.Round(this.Last - this.Price, 2);
			this.PL = Math.Round(this.Last * this.Qty * (1 - Fee(CM, Vat)) - dblCost, 2);
			this.PerPL = dblCost == 0 ? 0 : Math.Round(this.PL * 100 / dblCost, 2);
		}

		/// <summary>P/L of the sold quantity at the sell price, net of fees.</summary>
		public void CalCulateSell(double CM, double Vat)
		{
			this.SellCost = this.Price * this.SellQty * (1 + Fee(CM, Vat));
			if (this.SellPrice == 0 || this.SellQty == 0) {
				this.SellChg = 0;
				this.SellPL = 0;
				this.SellPerPL = 0;
				return;
			}
			this.SellChg = Math.Round(this.SellPrice - this.Price, 2);
			this.SellPL = Math.Round(this.SellPrice * this.SellQty * (1 - Fee(CM, Vat)) - this.SellCost, 2);
			this.SellPerPL = this.SellCost == 0 ? 0 : Math.Round(this.SellPL * 100 / this.SellCost, 2);
		}
	}
}
