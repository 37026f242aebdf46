''' <summary>
''' Holds in-memory market data for a ranking program: clsImpact rows, per-market lists in clsList,
''' and named time windows in clsListATOATC. clsList keeps one list for each board or product type,
''' and each list is exposed through a property that shares the same list reference. Its Get
''' functions scan one list front to back and return the first item whose key matches, or Nothing.
''' clsListATOATC scans its clsATOATC windows to name the window that contains a given server time.
''' The list lookups swallow exceptions, while the window lookup rethrows them with a prefixed
''' message.
''' </summary>
Public Class clsATOATC
    Private _strNameTime As String
    Private _strStartTime As String
    Private _strEndTime As String

    ''' <summary>
    ''' ResetPO, POPC and Active are plain storage; GetStringATOATC below does not consult any of
    ''' them, so a window with Active False is still matched.
    ''' </summary>
    Private bResetPO As Boolean
    Private strPOPC As String
    Private bActive As Boolean

    Public Property Active As Boolean
        Get
            Return bActive
        End Get
        Set(value As Boolean)
            bActive = value
        End Set
    End Property

    Public Property POPC As String
        Get
            Return strPOPC
        End Get
        Set(value As String)
            strPOPC = value
        End Set
    End Property

    Public Property ResetPO As Boolean
        Get
            Return bResetPO
        End Get
        Set(value As Boolean)
            bResetPO = value
        End Set
    End Property

    ''' <summary>
    ''' StartTime and EndTime are kept as strings and parsed with CDate only when GetStringATOATC
    ''' runs, so a value that is not a date fails there rather than when it is assigned.
    ''' </summary>
    Public Property EndTime() As String
        Get
            Return _strEndTime
        End Get
        Set(ByVal value As String)
            _strEndTime = value
        End Set
    End Property
    Public Property StartTime() As String
        Get
            Return _strStartTime
        End Get
        Set(ByVal value As String)
            _strStartTime = value
        End Set
    End Property
    Public Property NameTime() As String
        Get
            Return _strNameTime
        End Get
        Set(ByVal value As String)
            _strNameTime = value
        End Set
    End Property
End Class
Public Class clsImpact
    ''' <summary>
    ''' Numeric fields are held as Double, but most properties below expose them as String, so each
    ''' set converts text to Double and each get formats the Double back as text using the current
    ''' culture.
    ''' </summary>
    Private m_Symbol As String
    Private m_Impact As Double
    Private m_Last As Double
    Private m_Chg As String
    Private m_PChg As String
    Private m_PercentMkt As Double
    Private m_Open As Double
    Private m_High As Double
    Private m_Low As Double
    Private m_Prev As Double
    Private m_Value As Double
    Private m_Volume As Double
    Private m_Ceiling As Double
    Private m_Floor As Double
    Private m_BoardLot As Integer

    Public Property PChg() As String
        Get
            Return m_PChg
        End Get
        Set(ByVal value As String)
            ' In Visual Basic a Nothing string compares equal to "", so assigning "" while the
            ' field is Nothing leaves it Nothing.
            If m_PChg <> value Then
                m_PChg = value
            End If
        End Set
    End Property

    Public Property Symbol() As String
        Get
            Return m_Symbol
        End Get
        Set(ByVal value As String)
            m_Symbol = value
        End Set
    End Property
    Public Property Impact() As Double
        Get
            Return m_Impact
        End Get
        Set(ByVal value As Double)
            m_Impact = value
        End Set
    End Property
    ''' <summary>
    ''' Setting Last from text that is not numeric, such as "-", throws InvalidCastException from
    ''' the implicit conversion; setting "12.50" reads back as "12.5" because only the Double is
    ''' stored.
    ''' </summary>
    Public Property Last() As String
        Get
            Return (m_Last)
        End Get
        Set(ByVal value As String)
            m_Last = value
        End Set
    End Property
    Public Property Chg() As String
        Get
            Return (m_Chg)
        End Get
        Set(ByVal value As String)
            m_Chg = value
        End Set
    End Property
    Public Property PercentMkt() As String
        Get
            Return (m_PercentMkt)
        End Get
        Set(ByVal value As String)
            m_PercentMkt = value
        End Set
    End Property
    Public Property Open() As String
        Get
            Return m_Open
        End Get
        Set(ByVal value As String)
            m_Open = value
        End Set
    End Property
    Public Property High() As String
        Get
            Return (m_High)
        End Get
        Set(ByVal value As String)
            m_High = value
        End Set
    End Property
    Public Property Low() As String
        Get
            Return (m_Low)
        End Get
        Set(ByVal value As String)
            m_Low = value
        End Set
    End Property
    Public Property Prev() As String
        Get
            Return (m_Prev)
        End Get
        Set(ByVal value As String)
            m_Prev = value
        End Set
    End Property
    Public Property Value() As String
        Get
            Return (m_Value)
        End Get
        Set(ByVal val As String)
            m_Value = val
        End Set
    End Property
    Public Property Volume() As String
        Get
            Return (m_Volume)
        End Get
        Set(ByVal val As String)
            m_Volume = val
        End Set
    End Property
    Public Property Ceiling() As Double
        Get
            Return m_Ceiling
        End Get
        Set(ByVal value As Double)
            m_Ceiling = value
        End Set
    End Property
    Public Property Floor() As Double
        Get
            Return m_Floor
        End Get
        Set(ByVal value As Double)
            m_Floor = value
        End Set
    End Property
    Public Property BoardLot() As Integer
        Get
            Return m_BoardLot
        End Get
        Set(ByVal value As Integer)
            m_BoardLot = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        ' Produces "symbol;impact": Symbol "ABC" with Impact 1.5 gives "ABC;1.5", with the number
        ' formatted in the current culture, so the decimal separator can differ.
        Return (Symbol & ";" & Impact)
    End Function

End Class
Public Class clsList

    ''' <summary>
    ''' These public fields are also exposed through the properties below, and both name the same
    ''' list; a property setter replaces the reference, so code still holding the old list no longer
    ''' sees what is added afterwards.
    ''' </summary>
    Public _ListImpact As New List(Of clsImpact)
    Public _ListMainboard As New List(Of clsMainboard)
    Public _ListForeign As New List(Of clsMainboard)
    Public _ListMAI As New List(Of clsMainboard)
    Public _ListTfex As New List(Of clsTfex) 'List of TFEX Transaction
    Public _ListTfexOption As New List(Of clsTfex) 'List of TFEX Transaction
    Public _ListPO As New List(Of clsPO)
    Private _ListTfexSingleStk As New List(Of clsTfex)
    ''' <summary>
    ''' These per-source flags are only stored here; nothing in this class reads or sets them.
    ''' </summary>
    Public bIsGetWsImpact As Boolean
    Public bIsGetWsMainboard As Boolean
    Public bIsGetWsForeign As Boolean
    Public bIsGetWsMai As Boolean
    Public bIsGetWsTfex As Boolean
    Public bIsGetWsTfexOption As Boolean
    Public bIsGetWsSingleStk As Boolean
    Public bIsGetWsPo As Boolean
    Public bIsGetWsDR As Boolean
    ''' <summary>
    ''' The DR, ETF and derivative lists are private and reachable only through their properties and
    ''' GetDR, GetETF and GetDerivative.
    ''' </summary>
    Private oListDR As New List(Of clsMainboard)
    Public bIsGetWsETF As Boolean
    Private oListETF As New List(Of clsMainboard)
    Private _ListDerivative As New List(Of clsMainboard)
    Public bIsGetWsDerivative As Boolean

    Public Property ListETF() As List(Of clsMainboard)
        Get
            Return oListETF
        End Get
        Set(ByVal val As List(Of clsMainboard))
            oListETF = val
        End Set
    End Property

    Public Property ListDR() As List(Of clsMainboard)
        Get
            Return oListDR
        End Get
        Set(ByVal val As List(Of clsMainboard))
            oListDR = val
        End Set
    End Property

    Public Property ListDerivative() As List(Of clsMainboard)
        Get
            Return _ListDerivative
        End Get
        Set(ByVal val As List(Of clsMainboard))
            _ListDerivative = val
        End Set
    End Property

    Public Property ListImpact() As List(Of clsImpact)
        Get
            Return _ListImpact
        End Get
        Set(ByVal Value As List(Of clsImpact))
            _ListImpact = Value
        End Set
    End Property

    Public Property ListMainboard() As List(Of clsMainboard)
        Get
            Return _ListMainboard
        End Get
        Set(ByVal Value As List(Of clsMainboard))
            _ListMainboard = Value
        End Set
    End Property

    Public Property ListForeign() As List(Of clsMainboard)
        Get
            Return _ListForeign
        End Get
        Set(ByVal Value As List(Of clsMainboard))
            _ListForeign = Value
        End Set
    End Property

    Public Property ListMAI() As List(Of clsMainboard)
        Get
            Return _ListMAI
        End Get
        Set(ByVal Value As List(Of clsMainboard))
            _ListMAI = Value
        End Set
    End Property


    Public Property ListTfex() As List(Of clsTfex)
        Get
            Return _ListTfex
        End Get
        Set(ByVal Value As List(Of clsTfex))
            _ListTfex = Value
        End Set
    End Property

    Public Property ListTfexOption() As List(Of clsTfex)
        Get
            Return _ListTfexOption
        End Get
        Set(ByVal Value As List(Of clsTfex))
            _ListTfexOption = Value
        End Set
    End Property

    Public Property ListTfexSingleStk() As List(Of clsTfex)
        Get
            Return _ListTfexSingleStk
        End Get
        Set(ByVal val As List(Of clsTfex))
            _ListTfexSingleStk = val
        End Set
    End Property

    Public Property ListPO() As List(Of clsPO)
        Get
            Return _ListPO
        End Get
        Set(ByVal val As List(Of clsPO))
            _ListPO = val
        End Set
    End Property

    ''' <summary>
    ''' Linear scan in list order that returns the first item whose Symbol equals the argument under
    ''' the = operator, so a duplicate after the first is never returned. A Nothing argument matches
    ''' an empty Symbol because = treats Nothing as "". Any exception during the loop, such as the
    ''' list being changed while it is enumerated, is swallowed and Nothing is returned, so callers
    ''' cannot tell a failure from no match.
    ''' </summary>
    Public Function GetImpact(ByVal Symbol As String) As clsImpact
        Try
            Dim oImpact As clsImpact = Nothing
            For Each oImpact In Me.ListImpact
                If Symbol = oImpact.Symbol Then
                    Return oImpact
                End If
            Next
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same first-match scan as GetImpact, over the mainboard list; the lookups that follow repeat
    ''' the pattern for each of the other lists.
    ''' </summary>
    Public Function GetMainboard(ByVal Symbol As String) As clsMainboard
        Try
            Dim oMainboard As clsMainboard = Nothing
            For Each oMainboard In Me.ListMainboard
                If Symbol = oMainboard.Symbol Then
                    Return oMainboard
                End If
            Next
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

    Public Function GetDerivative(ByVal Symbol As String) As clsMainboard
        Try
            Dim oMainboard As clsMainboard = Nothing
            For Each oMainboard In Me.ListDerivative
                If Symbol = oMainboard.Symbol Then
                    Return oMainboard
                End If
            Next
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

    Public Function GetDR(ByVal Symbol As String) As clsMainboard
        Try
            Dim oMainboard As clsMainboard = Nothing
            For Each oMainboard In ListDR
                If Symbol = oMainboard.Symbol Then
                    Return oMainboard
                End If
            Next
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

    Public Function GetETF(ByVal Symbol As String) As clsMainboard
        Try
            Dim oMainboard As clsMainboard = Nothing
            For Each oMainboard In ListETF
                If Symbol = oMainboard.Symbol Then
                    Return oMainboard
                End If
            Next
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

    Public Function GetForeign(ByVal Symbol As String) As clsMainboard
        Try
            Dim oMainboard As clsMainboard = Nothing
            For Each oMainboard In Me.ListForeign
                If Symbol = oMainboard.Symbol Then
                    Return oMainboard
                End If
            Next
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

    Public Function GetMAI(ByVal Symbol As String) As clsMainboard
        Try
            Dim oMainboard As clsMainboard = Nothing
            For Each oMainboard In Me.ListMAI
                If Symbol = oMainboard.Symbol Then
                    Return oMainboard
                End If
            Next
        Catch ex As Exception

        End Try
        Return Nothing
    End Function


    Public Function GetTfex(ByVal Symbol As String) As clsTfex
        Try
            Dim oTfex As clsTfex = Nothing
            For Each oTfex In Me.ListTfex
                If Symbol = oTfex.Symbol Then
                    Return oTfex
                End If
            Next
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

    Public Function GetTfexOption(ByVal Symbol As String) As clsTfex
        Try
            Dim oTfexOption As clsTfex = Nothing
            For Each oTfexOption In Me.ListTfexOption
                If Symbol = oTfexOption.Symbol Then
                    Return oTfexOption
                End If
            Next
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Unlike the other lookups, this one trims and upper-cases both sides, so " abc " finds "ABC".
    ''' A Nothing argument, or any item with a Nothing Symbol reached before a match, throws inside
    ''' the loop; the exception is swallowed and Nothing returned, so later items are never checked.
    ''' </summary>
    Public Function GetTfexSingleStk(ByVal strSymbol As String) As clsTfex
        Dim oTfexSingleStk As clsTfex = Nothing
        Try
            For Each oTfexSingleStk In Me.ListTfexSingleStk
                If strSymbol.ToUpper.Trim = oTfexSingleStk.Symbol.ToUpper.Trim Then
                    Return oTfexSingleStk
                End If
            Next
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Keyed by Secnum rather than Symbol; GetPO_BySymbol searches the same list by Symbol.
    ''' </summary>
    Public Function GetPO(ByVal Secnum As String) As clsPO
        Try
            Dim oPO As clsPO = Nothing
            For Each oPO In Me.ListPO
                If Secnum = oPO.Secnum Then
                    Return oPO
                End If
            Next
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

    Public Function GetPO_BySymbol(ByVal Symbol As String) As clsPO
        Try
            Dim oPO As clsPO = Nothing
            For Each oPO In Me.ListPO
                If Symbol = oPO.Symbol Then
                    Return oPO
                End If
            Next
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

End Class

Public Class clsListATOATC
    ''' <summary>
    ''' List order matters, because the first containing window wins, so where windows overlap the
    ''' earlier one is chosen.
    ''' </summary>
    Private oListATOATC As New List(Of clsATOATC)
    Public Property ListATOATC() As List(Of clsATOATC)
        Get
            Return oListATOATC
        End Get
        Set(ByVal val As List(Of clsATOATC))
            oListATOATC = val
        End Set
    End Property
    ''' <summary>
    ''' Sets strRet to the NameTime of the first window, in list order, whose StartTime to EndTime
    ''' range contains the time of day of strTimeOfServer, with both ends inclusive. If the server
    ''' time is empty, is not a date, or falls in no window, strRet keeps whatever value the caller
    ''' passed in.
    ''' </summary>
    Public Sub GetStringATOATC(ByRef strRet As String, ByVal strTimeOfServer As String)
        Try
            If strTimeOfServer <> "" AndAlso IsDate(strTimeOfServer) Then
                For Each etm As prjRanking.clsATOATC In ListATOATC
                    ' Times are compared as zero-padded 24-hour "HH:mm:ss" strings, whose text
                    ' order matches clock order: a server time of 09:55:10 against a window from
                    ' 09:55:00 to 10:00:00 passes both tests. A window that ends past midnight,
                    ' such as 23:00:00 to 01:00:00, can never match, because no time is both at or
                    ' after its start and at or before its end. Only the time of day is compared,
                    ' and any date part is dropped.
                    If CDate(strTimeOfServer).ToString("HH:mm:ss") >= CDate(etm.StartTime).ToString("HH:mm:ss") Then
                        If CDate(strTimeOfServer).ToString("HH:mm:ss") <= CDate(etm.EndTime).ToString("HH:mm:ss") Then
                            strRet = etm.NameTime
                            Exit For
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            ' A CDate failure on a window's StartTime or EndTime lands here; only the message is
            ' carried into the new exception, not the original exception as its inner exception.
            Throw New Exception("clsATOATC Sub GetStringATOATC " + ex.Message)
        End Try

    End Sub
End Class
