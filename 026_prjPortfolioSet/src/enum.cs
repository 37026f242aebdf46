/*
 * Declares two int-backed enumerations: twelve portfolio column identifiers numbered from Blank as
 * 0 to Upper as 11, and a two-value column type.
 */
namespace prjPortfolioSet
{
    public enum PortfolioColumn : int
    {
        Blank,
        Symbol,
        Price,
        Qty,
        Cost,
        Last,
        SellPrice,
        PortChg,
        PL,
        PerPL,
        Lower,
        Upper
    }
    public enum ColType : int
    {
        Last,
        Sell
    }
}
