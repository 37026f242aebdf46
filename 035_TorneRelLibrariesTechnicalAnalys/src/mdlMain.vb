' Holds one shared color, parsed once from an HTML hex string.
Option Explicit On
Option Strict On



Module mdlMain


    Public oFundIndicatorColor As System.Drawing.Color = System.Drawing.ColorTranslator.FromHtml("#00CCFF")
End Module
