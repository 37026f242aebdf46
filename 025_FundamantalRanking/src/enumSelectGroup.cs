/*
 * Defines four selectable group values stored as ints.
 */
using System.Windows.Forms;
using Microsoft.VisualBasic.FileIO;

using TorneRel.Connectivity;

namespace FundamantalRanking
{
    public enum enumSelectGroup : int
    {
        /// <summary>
        /// Values are implicit, 0 through 3, so reordering changes them.
        /// </summary>
        SET50,
        SET100,
        MAI,
        SETHD
    }
}
