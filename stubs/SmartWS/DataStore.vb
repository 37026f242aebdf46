Imports System.IO

' Stands in for: the vendor's market database. The data are small text files in data/ beside
' SmartWS.exe: one record a line, fields separated by ";", lines starting with "#" are comments.
' The day's trades (trades.txt, tfex_trades.txt) are, in a reply, those the server's feed has sent.
Public Module DataStore

    Public ReadOnly Property Folder As String
        Get
            Return Path.Combine(Path.GetDirectoryName(GetType(SmartServer).Assembly.Location), "data")
        End Get
    End Property

    Public Function Rows(ByVal strFileName As String) As List(Of String())
        Dim lst As New List(Of String())
        For Each strLine As String In File.ReadAllLines(Path.Combine(Folder, strFileName))
            If strLine.Trim() <> "" AndAlso Not strLine.StartsWith("#") Then lst.Add(strLine.Split(";"c))
        Next
        If RealtimeFeed.Current IsNot Nothing AndAlso (strFileName = "trades.txt" OrElse strFileName = "tfex_trades.txt") Then lst = lst.FindAll(AddressOf RealtimeFeed.Current.Sent)
        Return lst
    End Function

    ''' <summary>Minutes since midnight of "HH:mm" or "HH:mm:ss" ("24:00" = 1440).</summary>
    Public Function Minutes(ByVal strTime As String) As Double
        Dim arr As String() = strTime.Split(":"c)
        Return CInt(arr(0)) * 60 + CInt(arr(1)) + If(arr.Length > 2, CInt(arr(2)) / 60, 0)
    End Function

End Module
