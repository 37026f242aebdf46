' Names the ranking columns as indexes 0 through 6 and holds one shared, string-keyed Symbol
' dictionary.
Option Explicit On
Option Strict On

Imports TorneRel.Windows.Forms.Library.DataTable
Imports TorneRel.Windows.Forms.Library.DataGridView
Imports CST=TorneRel.Windows.Forms.Library.Constant

Imports System.IO.Compression

Public Enum RankingColumn As Integer
    Blank = 0
    Symbol = 1
    Prev = 2
    Dividend = 3
    PDividend = 4
    XDDate = 5
    AvgVal5 = 6
End Enum

Friend Module mdlMains
    ''' <summary>
    ''' Declared without New, so it stays Nothing until something assigns it.
    ''' </summary>
    Public oSymbols As Dictionary(Of String, Symbol)

End Module
