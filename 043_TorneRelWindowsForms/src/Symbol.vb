''' <summary>
''' Holds market symbol data as text for display. Symbol keeps a name and a timestamp, and two
''' subclasses add market-specific values. SymbolSET stores raw strings and formats them with
''' thousands separators and two decimals each time a value is read. SymbolTFEX formats volume-style
''' counts once, when they are set, and stores the labelled text. A caller must therefore write raw
''' numbers into SymbolTFEX, but can still read raw IndexValue from SymbolSET.
''' </summary>
Public Class Symbol
    Private m_Timestamp As String = ""
    Private m_Name As String = ""

    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal value As String)
            m_Name = value
        End Set
    End Property

    Public Property Timestamp() As String
        Get
            Return m_Timestamp
        End Get
        Set(ByVal value As String)
            m_Timestamp = value
        End Set
    End Property
End Class


''' <summary>
''' Stores each value exactly as given and converts it only inside the getters. A non-numeric string
''' is therefore accepted when set and fails only when the matching property is read.
''' </summary>
Public Class SymbolSET
    Inherits Symbol

    Private m_IndexValue As String
    Private m_Chg As String
    Private m_PChg As String
    Private m_AccValue As String
    Private m_PO As String
    Private m_Close As Double
    Private m_POChg As String

    Public Property Close() As Double
        Get
            Return m_Close
        End Get
        Set(ByVal value As Double)
            m_Close = value
        End Set
    End Property


    Public Property POChg() As String
        Get
            ' CSng converts the stored text and Format adds the pattern, so "1234.5" reads back as
            ' "1,234.50". Single precision can round long values before they are formatted.
            Return Format(CSng(m_POChg), "#,##0.00")
        End Get
        Set(ByVal value As String)
            m_POChg = value
        End Set
    End Property

    Public Property AccValue() As String
        Get
            ' CDec is used here instead of CSng, so large accumulated values keep their decimal
            ' precision before formatting.
            Return Format(CDec(m_AccValue), "#,##0.00")
        End Get
        Set(ByVal value As String)
            m_AccValue = value
        End Set
    End Property

    Public Property PChg() As String
        Get
            Return Format(CSng(m_PChg), "#,##0.00")
        End Get
        Set(ByVal value As String)
            m_PChg = value
        End Set
    End Property

    Public Property Chg() As String
        Get
            Return Format(CSng(m_Chg), "#,##0.00")
        End Get
        Set(ByVal value As String)
            m_Chg = value
        End Set
    End Property

    Public Property IndexValue() As String
        Get
            ' IndexValue is the one string value in SymbolSET returned unformatted, exactly as it
            ' was set.
            Return m_IndexValue
        End Get
        Set(ByVal value As String)
            m_IndexValue = value
        End Set
    End Property


    Public Property PO() As String
        Get
            Return Format(CSng(m_PO), "#,##0.00")
        End Get
        Set(ByVal value As String)
            m_PO = value
        End Set
    End Property

End Class

Public Class SymbolTFEX
    Inherits Symbol

    Private m_TotalDeal As String = ""
    Private m_TotalVolume As String = ""
    Private m_OpenInt As String = ""
    Private strStatus As String = ""
    Public RefMarketStatus As String = ""
    Private strInstrumentClassId As String = ""
    Public Special As Boolean = False

    Public Level As Integer = 0


    Public Property OpenInt() As String
        Get
            Return m_OpenInt

        End Get
        Set(ByVal value As String)
            ' The input "1234567" is stored as "OInt. 1,234,567", and CLng rounds any fraction.
            ' Because the getter returns this labelled text, passing a read value back into the
            ' setter fails conversion.
            m_OpenInt = "OInt. " & CLng(value).ToString("#,##0")

        End Set
    End Property

    Public Property TotalVolume() As String
        Get
            Return m_TotalVolume
        End Get
        Set(ByVal value As String)
            m_TotalVolume = "Vol. " & CLng(value).ToString("#,##0")
        End Set
    End Property

    Public Property TotalDeal() As String
        Get
            Return m_TotalDeal
        End Get
        Set(ByVal value As String)
            m_TotalDeal = "Deal. " & CLng(value).ToString("#,##0")
        End Set
    End Property

    Public Property Status() As String
        Get
            Return strStatus
        End Get
        Set(ByVal value As String)
            strStatus = value
        End Set
    End Property
    Public Property InstrumentClassId() As String
        Get
            Return strInstrumentClassId
        End Get
        Set(ByVal value As String)
            strInstrumentClassId = value
        End Set
    End Property


End Class
