''' <summary>
''' Holds the data exchanged for trade line orders and saves order lists to disk. Each result class
''' wraps a message, a status flag, a payload and a timestamp: either a TradeLineOrderData (user,
''' account and rows), a single TradeLineOrderItem or a string. TradeLineOrderItem describes one
''' order and gets a fresh GUID as its id when it is created. TradeLineOrders and
''' TradeLineOrdersLogs each write their whole order list as XML to a fixed file name inside a given
''' folder, creating the folder first if needed. On failure they report the error through
''' DetectErrorMsg.
''' </summary>
Public Class clsGetTradeLineOrderResult
    Public msg As String = ""
    Public data As TradeLineOrderData = Nothing
    Public status As Boolean = False
    ''' <summary>
    ''' The timestamp is taken once, when the result object is constructed, not when it is sent or
    ''' read.
    ''' </summary>
    Public timestamp As String = Now.ToString("yyyy-MM-dd HH:mm:ss")
End Class

Public Class clsSaveCancelTradeLineOrderResult
    Public msg As String = ""
    Public data As TradeLineOrderItem = Nothing
    Public status As Boolean = False
    Public timestamp As String = Now.ToString("yyyy-MM-dd HH:mm:ss")
End Class

Public Class clsSaveDeleteTradeLineOrderResult
    Public msg As String = ""
    Public data As TradeLineOrderItem = Nothing
    Public status As Boolean = False
    Public timestamp As String = Now.ToString("yyyy-MM-dd HH:mm:ss")
End Class

Public Class clsSaveNewTradeLineOrderResult
    Public msg As String = ""
    Public data As TradeLineOrderItem = Nothing
    Public status As Boolean = False
    Public timestamp As String = Now.ToString("yyyy-MM-dd HH:mm:ss")
End Class

Public Class clsSaveSendTradeLineOrderResult
    Public msg As String = ""
    Public data As TradeLineOrderItem = Nothing
    Public status As Boolean = False
    Public timestamp As String = Now.ToString("yyyy-MM-dd HH:mm:ss")
End Class

Public Class clsSaveStatusTradeLineOrderResult
    Public msg As String = ""
    Public data As TradeLineOrderItem = Nothing
    Public status As Boolean = False
    Public timestamp As String = Now.ToString("yyyy-MM-dd HH:mm:ss")
End Class

Public Class clsSaveUserAcceptTermsAndConditionsResult
    Public msg As String = ""
    Public data As String = ""
    Public status As Boolean = False
    Public timestamp As String = Now.ToString("yyyy-MM-dd HH:mm:ss")
End Class


Public Class TradeLineOrderData
    Public user_id As String = ""
    Public account_id As String = ""
    Public rows As New List(Of TradeLineOrderItem)
End Class

Public Class TradeLineOrderItem
    ''' <summary>
    ''' Field initializers run in declaration order, so newUuid exists before id reads it. Being
    ''' private, newUuid is not written by XmlSerializer, which handles only public fields; only id
    ''' is saved.
    ''' </summary>
    Private newUuid As Guid = Guid.NewGuid()
    Public id As String = newUuid.ToString()
    Public active As String = "Y"
    Public account_id As String = ""
    Public broker_id As String = ""
    Public side As String = ""
    Public trade_line_condition_id As Boolean = False
    Public symbol As String = ""
    Public price As Double = 0
    Public vol As Decimal = 0
    Public timestamp As String = Now.ToString("yyyy-MM-dd HH:mm:ss")
    Public user_id As String = ""
    Public status As String = ""
    Public old_price As Double = 0 ' only for displaying the same new price more that on row.
    ''' <summary>
    ''' XmlIgnore keeps the grid row reference out of the saved XML, so an item read back from XML
    ''' has tag as Nothing until it is set again.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> Public tag As DataGridViewRow = Nothing
    Public line_study_id As String = ""
    Public param As String = ""
    Public matched As Boolean = False
    Public title As String = ""
    Public ref As String = ""
    Public nvdr As String = "0"
    Public msg As String = ""
    Public display As Boolean = True
    Public idx_lv As Integer = -1
End Class


Public Class TradeLineOrders
    Public orders As New List(Of TradeLineOrderItem)

    ''' <summary>
    ''' strPath is a folder, not a file. The file TradeLineOrders.xml inside it is overwritten on
    ''' each call. Errors are logged and not rethrown, so the caller cannot tell whether the save
    ''' succeeded.
    ''' </summary>
    Public Sub Save(strPath As String)
        Dim oStreamWriter As IO.StreamWriter = Nothing
        Dim oXmlSerializer As Xml.Serialization.XmlSerializer
        Try
            ' When nothing by that name exists, Dir returns an empty string, and only then is the
            ' folder created.
            If Dir(strPath, FileAttribute.Directory) = "" Then
                My.Computer.FileSystem.CreateDirectory(strPath)
            End If
            strPath = IO.Path.Combine(strPath, "TradeLineOrders.xml")

            ' Create New instances of XmlSerializer and StreamWriter
            oStreamWriter = New System.IO.StreamWriter(strPath)
            ' The serializer is built for the containing type, so the XML root is TradeLineOrders
            ' and every public field of each item in orders is written.
            oXmlSerializer = New Xml.Serialization.XmlSerializer(GetType(TradeLineOrders))

            ' Serialize List
            oXmlSerializer.Serialize(oStreamWriter, Me)

            ' Close StreamWriter
            oStreamWriter.Close()
            ' Clearing the reference means the Catch block closes only a writer that was left open
            ' because a step failed.
            oStreamWriter = Nothing
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex)
            ' Closing here releases the file handle. The file has already been created by then, so
            ' it may be left partly written.
            If oStreamWriter IsNot Nothing Then oStreamWriter.Close()
        End Try
    End Sub

End Class

''' <summary>
''' This class matches TradeLineOrders but writes to Logs.xml, so logged orders are kept in a
''' separate file from the current order list.
''' </summary>
Public Class TradeLineOrdersLogs
    Public orders As New List(Of TradeLineOrderItem)

    Public Sub Save(strPath As String)
        Dim oStreamWriter As IO.StreamWriter = Nothing
        Dim oXmlSerializer As Xml.Serialization.XmlSerializer
        Try
            If Dir(strPath, FileAttribute.Directory) = "" Then
                My.Computer.FileSystem.CreateDirectory(strPath)
            End If
            strPath = IO.Path.Combine(strPath, "Logs.xml")

            ' Create New instances of XmlSerializer and StreamWriter
            oStreamWriter = New System.IO.StreamWriter(strPath)
            oXmlSerializer = New Xml.Serialization.XmlSerializer(GetType(TradeLineOrdersLogs))

            ' Serialize List
            oXmlSerializer.Serialize(oStreamWriter, Me)

            ' Close StreamWriter
            oStreamWriter.Close()
            oStreamWriter = Nothing
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex)
            If oStreamWriter IsNot Nothing Then oStreamWriter.Close()
        End Try
    End Sub

End Class
