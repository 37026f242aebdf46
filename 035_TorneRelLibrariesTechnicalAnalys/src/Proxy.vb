' Keeps a sorted key-to-text store for chart data, plus descriptive properties, and moves it
' between a working SortedList and the public Items list that the inherited serializer writes.
' Every lookup reads only the working list. Save calls Push first so Items mirrors the working
' set, and when Items is filled another way, Pop must run before any lookup can see that data.
' Entries are addressed either by key or by position in ascending key order, and range helpers
' turn a key into a start or end position. Every method rethrows failures as a new Exception whose
' message begins with the declaring type and method signature, followed by the original message.
Imports System.Text
Public Class Proxy
    Inherits SerializeProvider
    'Chart Proxy
    Private _Items As New List(Of ProxyItem)
    ''' <summary>
    ''' Live store for all lookups. SortedList keeps entries in key order, so position 0 holds the
    ''' smallest key and Count - 1 the largest. Keys passed in as Double are converted to Long when
    ''' they reach it.
    ''' </summary>
    Private WorkingItems As New SortedList(Of Long, String)
    Public Property Title As String
    Public Property Start1Date As String
    Public Property EndDate As String
    Public Property Start1DateRetrieve As String
    Public Property EndDateRetrieve As String
    Public Property SymbolBroadcastIndex As Integer
    Public Property SymbolType As Integer
    Public Property BoardLot As Int16
    Public Property Multiplier As Integer
    Public Property ConversionRatio As Double
    Public Property LimitRecord As Integer
    Public Property LastEventTimestamp As String
    Public Property Version As String
    Public Property TradingDate As String

    Public ReadOnly Property Items As List(Of ProxyItem)
        Get
            Return _Items
        End Get
    End Property
    ''' <summary>
    ''' Rebuilds Items from scratch in ascending key order, one ProxyItem per working entry.
    ''' Clearing first keeps repeated calls from duplicating entries.
    ''' </summary>
    Public Sub Push()
        Dim i As Integer
        Dim pi As ProxyItem
        Try
            Me.Items.Clear()
            For i = 0 To Me.WorkingItems.Count - 1
                pi = New ProxyItem
                pi.Value = Me.WorkingItems.Values(i)
                pi.Key = Me.WorkingItems.Keys(i)
                Me.Items.Add(pi)
            Next i
        Catch ex As Exception
            Throw New System.Exception(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message)

        End Try
    End Sub
    ''' <summary>
    ''' Refills the working store through UpdateValue rather than Add, so when Items holds the same
    ''' key twice the later entry's text wins instead of the call failing.
    ''' </summary>
    Public Sub Pop()
        Dim item As ProxyItem
        Try
            Me.WorkingItems.Clear()
            For Each item In Me.Items
                Me.UpdateValue(item.Key, item.Value)
            Next
        Catch ex As Exception
            Throw New System.Exception(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message)

        End Try
    End Sub
    ''' <summary>
    ''' Push runs before the base Save so the written file reflects the current working entries
    ''' rather than a stale Items list.
    ''' </summary>
    Public Overloads Overrides Sub Save(ByVal filename As String)
        Try
            Me.Push()
            MyBase.Save(filename)
        Catch ex As Exception
            Throw New System.Exception(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Despite the name, this checks for a key, not a text value.
    ''' </summary>
    Public Function ContainsValue(ByVal Key As Double) As Boolean
        Dim result As Boolean = False
        Try
            'Avoid error..Can't find corresponding record based on idx
            If Me.WorkingItems.ContainsKey(Key) Then
                result = True
            Else
                result = False
            End If

        Catch ex As Exception
            Throw New System.Exception(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message)

        End Try
        Return result
    End Function
    ''' <summary>
    ''' Insert or overwrite: an existing key gets its text replaced, and a new key is added in its
    ''' sorted position.
    ''' </summary>
    Public Sub UpdateValue(ByVal Key As Double, ByVal Text As String)
        Try
            If Me.ContainsValue(Key) Then
                Me.WorkingItems.Item(Key) = Text
            Else
                Me.WorkingItems.Add(Key, Text)
            End If
        Catch ex As Exception
            Throw New System.Exception(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message)
        End Try
    End Sub
    Public Function GetItemCount() As Integer
        Dim result As Integer = 0
        Try
            result = Me.WorkingItems.Count
        Catch ex As Exception
            Throw New System.Exception(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns Nothing when the key is absent rather than throwing.
    ''' </summary>
    Public Function GetItem(ByVal Key As Double) As String
        Dim result As String = Nothing
        Try
            If Me.WorkingItems.ContainsKey(Key) Then
                result = Me.WorkingItems.Item(Key)
            End If
        Catch ex As Exception
            Throw New System.Exception(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message)
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Turns a start key into a position: an exact match gives its own index, otherwise the first
    ''' key above it. Example: with keys 10, 20, 30, Key 15 gives 1, while Key 35 or an empty store
    ''' leaves the default 0.
    ''' </summary>
    Public Function GetStart1ItemIndex(ByVal Key As Double) As Integer
        Dim result As Integer = 0
        Try
            If Me.WorkingItems.ContainsKey(Key) Then
                result = Me.WorkingItems.IndexOfKey(Key)
            Else
                For Each k As Double In Me.WorkingItems.Keys
                    If k > Key Then
                        result = Me.WorkingItems.IndexOfKey(k)
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            Throw New System.Exception(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message)
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Mirrors the start lookup but scans backwards for the last key below Key. Example: with keys
    ''' 10, 20, 30, Key 25 gives 1, while Key 5 finds nothing and returns 0, the same result as an
    ''' exact match on the first key.
    ''' </summary>
    Public Function GetEndItemIndex(ByVal Key As Double) As Integer
        Dim result As Integer = 0
        Try
            If Me.WorkingItems.ContainsKey(Key) Then
                result = Me.WorkingItems.IndexOfKey(Key)
            Else
                For idx As Integer = Me.WorkingItems.Count - 1 To 0 Step -1
                    If Me.WorkingItems.Keys(idx) < Key Then
                        result = idx
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            Throw New System.Exception(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message)
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Positional access in key order. Returns Nothing on an empty store, while an index outside 0
    ''' to Count - 1 throws and is rethrown wrapped.
    ''' </summary>
    Public Function GetItem(ByVal Index As Integer) As String
        Dim result As String = Nothing
        Try
            If Me.WorkingItems.Count > 0 Then
                result = Me.WorkingItems.Values(Index)
            End If
        Catch ex As Exception
            Throw New System.Exception(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message)

        End Try
        Return result
    End Function
    ''' <summary>
    ''' Joins the values at positions Start1Index through endIndex inclusive with "|". Example:
    ''' values "a", "b", "c" at positions 0 to 2 give "a|b|c". When endIndex is below Start1Index
    ''' the loop does not run and "" is returned.
    ''' </summary>
    Public Function GetStringItem(ByVal Start1Index As Integer, ByVal endIndex As Integer) As String
        Dim result As String = ""
        Dim idx As Integer
        Dim sb As StringBuilder
        sb = New StringBuilder
        Try
            For idx = Start1Index To endIndex
                sb.Append(Me.GetItem(idx))
                sb.Append("|")
            Next
            If sb.Length > 0 Then
                result = sb.ToString
                ' Drops the trailing "|" appended after the last value.
                result = Mid(result, 1, result.Length - 1)
            End If
        Catch ex As Exception
            Throw New System.Exception(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message)
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Value of the smallest key, or Nothing when the store is empty.
    ''' </summary>
    Public Function GetFirstItem() As String
        Dim result As String = Nothing
        Try
            If Me.WorkingItems.Count > 0 Then
                Dim idx As Integer = Me.WorkingItems.Count - 1
                result = Me.WorkingItems.Values(0)
            End If
        Catch ex As Exception
            Throw New System.Exception(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message)

        End Try
        Return result
    End Function
    ''' <summary>
    ''' Value of the largest key, or Nothing when the store is empty.
    ''' </summary>
    Public Function GetLastItem() As String
        Dim result As String = Nothing
        Try
            If Me.WorkingItems.Count > 0 Then
                Dim idx As Integer = Me.WorkingItems.Count - 1
                result = Me.WorkingItems.Values(idx)
            End If
        Catch ex As Exception
            Throw New System.Exception(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message)

        End Try
        Return result
    End Function
    ''' <summary>
    ''' Splits the positional value on commas. On an empty store GetItem returns Nothing, so Split
    ''' fails and surfaces as the wrapped exception.
    ''' </summary>
    Public Function GetItemArray(ByVal Index As Integer) As String()
        Dim result As String() = Nothing
        Try
            result = Me.GetItem(Index).Split(",")

        Catch ex As Exception
            Throw New System.Exception(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message)

        End Try
        Return result
    End Function
    ''' <summary>
    ''' Same comma split, applied to the largest key's value.
    ''' </summary>
    Public Function GetLastItemArray() As String()
        Dim result As String() = Nothing
        Try
            result = Me.GetLastItem.Split(",")

        Catch ex As Exception
            Throw New System.Exception(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message)

        End Try
        Return result
    End Function
    ''' <summary>
    ''' Deletes the file named by the inherited FileName property and leaves the in-memory entries
    ''' untouched.
    ''' </summary>
    Public Sub Delete()
        Try
            Kill(Me.FileName)
        Catch ex As Exception
            Throw New System.Exception(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message)

        End Try
    End Sub

End Class
''' <summary>
''' One serialized entry; Push copies the Long key of the working store into this Double.
''' </summary>
Public Class ProxyItem
    Public Property Value As String
    Public Property Key As Double
End Class
