''' <summary>
''' Assigns the names consecutive integer values from zero (Blank) to eleven (Value).
''' </summary>
Public Enum idx As Integer
       Blank = 0
       Symbol = 1
       Impact = 2
       Last = 3
       Chg = 4
       Prev = 5
       Open = 6
       High = 7
       Low = 8
       PerMkt = 9
       Volume = 10
       Value = 11
   End Enum
