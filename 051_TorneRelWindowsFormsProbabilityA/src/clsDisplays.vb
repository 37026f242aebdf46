''' <summary>
''' Wraps a list of clsDisplay entries and looks up an entry, or its position, by exact match on its
''' Display text, taking the first match.
''' </summary>
Public Class clsDisplays
    Public Sub New()
    End Sub
    Private oDisplays As New List(Of clsDisplay)
    Public Property Displays As List(Of clsDisplay)
        Get
            Return Me.oDisplays
        End Get
        Set(ByVal value As List(Of clsDisplay))
            Me.oDisplays = value
        End Set
    End Property

    ''' <summary>
    ''' Counts the entries passed before the first match. For texts "A","B", a search for "B" gives
    ''' 1 and a search for "C" gives 2, the list length. A Nothing list gives 0, and past 255
    ''' entries the Byte overflows and the caught error leaves 255.
    ''' </summary>
    Public Function GetIdxByName(ByVal strDisplay As String) As Byte
        Dim intIdx As Byte = 0
        Try
            For Each oDisplay As clsDisplay In Me.Displays
                If oDisplay.Display = strDisplay Then
                    Exit For
                End If
                intIdx += 1
            Next
        Catch ex As Exception

        End Try
        Return intIdx
    End Function

    ''' <summary>
    ''' Returns the first entry whose Display equals the text, or Nothing when none matches or the
    ''' list is Nothing.
    ''' </summary>
    Public Function GetDisplayByName(ByVal strDisplay As String) As clsDisplay
        Dim oRet As clsDisplay = Nothing
        Try
            For Each oDisplay As clsDisplay In Me.Displays
                If oDisplay.Display = strDisplay Then
                    oRet = oDisplay
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
        Return oRet
    End Function
End Class
