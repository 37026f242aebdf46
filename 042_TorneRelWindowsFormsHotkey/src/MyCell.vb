' Value type that bundles a cell's position, size, text and text color.
Imports System.Drawing
Public Structure MyCell
    Dim x, y As Integer
    Dim text As String
    Dim width, height As Integer
    Dim forecolor As Color
End Structure
