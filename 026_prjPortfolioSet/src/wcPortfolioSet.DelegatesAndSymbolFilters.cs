/*
 * Declares the event signatures the portfolio user control can raise, plus two nested
 * symbol-matching helpers. Each helper stores a target symbol and exposes a predicate that
 * compares a clsSymbol's Symbol to it. A caller must set TargetSymbol before handing MatchesSymbol
 * on as a test.
 */
namespace prjPortfolioSet
{
	using Microsoft.VisualBasic;
	using Microsoft.VisualBasic.CompilerServices;
	using Microsoft.VisualBasic.MyServices;
	using Microsoft.VisualBasic.MyServices.Internal;
	using System;
	using System.Drawing;
	using System.Drawing.Drawing2D;
	using System.Runtime.CompilerServices;
	using System.Windows.Forms;
	
	public partial class wcPortfolioSet : System.Windows.Forms.UserControl
	{
		
		/// <summary>
		/// Index and Row are bytes, so listeners only ever receive values from 0 to 255; price and
		/// threshold arrive as strings.
		/// </summary>
		public delegate void AlertSettingEventHandler(byte Index, byte Row, string Symbol, string Price, string UserOperator, string strVal, string Memo);
		
		public delegate void CreateFolderTempFileEventHandler();
		
		public delegate void ActivatedEventHandler();
		
		/// <summary>
		/// Page is a byte, while the row index and every edited value are passed as strings.
		/// </summary>
		public delegate void ItemChangeEventHandler(byte Page, string index, string Symbol, string Price, string Qty, string SellPrice, string SellQty, string Lower, string Upper, string Vat, string CM);
		
		public delegate void SendErrorMsgEventHandler(string SubName, string ErrorMsg);

		public delegate void StartGetWsEventHandler(string Symbol, string TypeSymbol);
		
		public delegate void LoadCompleteEventHandler(string Symbol, string TypeSymbol);
		
		internal class SecnumFilter
		{
			public string TargetSymbol;
			
			[System.Runtime.CompilerServices.SpecialName]
			public bool MatchesSymbol(clsSymbol s)
			{
				// With textCompare false the comparison is binary and case-sensitive: "ABC"
				// against "abc" gives nonzero, so false; a null on either side counts as an empty
				// string.
				return (Operators.CompareString(
				s.Symbol, this.TargetSymbol, false) == 0);
			}
			
		}

		internal class LastPriceUpdate
		{
			public string TargetSymbol;
			
			public LastPriceUpdate()
			{
			}
			
			[System.Runtime.CompilerServices.SpecialName]
			public bool MatchesSymbol(clsSymbol s)
			{
				// Same case-sensitive test as SecnumFilter; an unset TargetSymbol behaves as empty
				// and so matches only null or empty symbols.
				return (Operators.CompareString(
				s.Symbol, this.TargetSymbol, false) == 0);
			}
			
		}
		
		public delegate void DragEventHandler(string Symbol, Color Color);
		
		public delegate void DoubleClickColumnEventHandler(string Symbol, int Row, int Col);
		
		public delegate void OpenWithEventHandler(string Symbol);
		
		public delegate void MouseOverColumnEventHandler(string strColumn);

		public delegate void MouseLeaveColumnEventHandler(bool bTooltimActive);
		
		public delegate void RemoveAlertEventHandler(string Symbol, string Price, string UserOperator, string strVal, string Memo);
	}
}
