namespace prjPortfolioSet
{
	using System;
	using System.Collections.Generic;
	using System.Linq;

	/// <summary>The holdings of the portfolio, one per grid row, and their totals.</summary>
	public class clsListOfSymbols
	{
		public List<clsSymbol> Symbols = new List<clsSymbol>();

		public double TotalCost;
		public double TotalPLLast;
		public double TotaPerPLLast;
		public double TotalPLSell;
		public double TotalPerPLSell;

		public bool CheckSymbolInList(string Symbol)
		{
			return Symbol != "" && this.Symbols.Any(s => s.Symbol == Symbol);
		}

		public void CalTotalCost()
		{
			this.TotalCost = Math.Round(this.Symbols.Sum(s => s.Cost), 2);
		}

		public void CalToTalPLLast()
		{
			this.TotalPLLast = Math.Round(this.Symbols.Sum(s => s.PL), 2);
		}

		/// <summary>Total P/L at the last prices against the cost of the holdings that have a price.</summary>
		public void CalToTalperPLLast()
		{
			double dblCost = this.Symbols.Where(s => s.Last != 0).Sum(s => s.Cost);
			this.TotaPerPLLast = dblCost == 0 ? 0 : Math.Round(this.Symbols.Sum(s => s.PL) * 100 / dblCost, 2);
		}

		public void CalToTalPLSell()
		{
			this.TotalPLSell = Math.Round(this.Symbols.Sum(s => s.SellPL), 2);
		}

		public void CalToTalperPLSell()
		{
			double dblCost = this.Symbols.Where(s => s.SellPrice != 0).Sum(s => s.SellCost);
			this.TotalPerPLSell = dblCost == 0 ? 0 : Math.Round(this.Symbols.Sum(s => s.SellPL) * 100 / dblCost, 2);
		}
	}
}
