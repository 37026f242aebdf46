namespace prjPortfolioSet
{
	using System;
	using Microsoft.VisualBasic;

	/// <summary>The helpers that the control's code calls as this.mdlFunctions.</summary>
	internal class mdlFunctions
	{
		/// <summary>A number as text, or "0" for a blank or non-numeric value.</summary>
		public string ChkVal(string Value)
		{
			if (Value == null || !Information.IsNumeric(Value.Trim()))
				return "0";
			return Value.Trim();
		}

		public void AddErrorToLog(string Source, Exception ex)
		{
			System.Diagnostics.Trace.WriteLine(Source + " : " + ex.Message);
		}
	}
}
