' Defines small UI and data types for a stock chart window. The types are per-symbol tool lists,
' command descriptors, rectangles drawn with centered text plus a clickable button variant,
' name/value formulas, a wrapper around a technical-analysis object, and a first-in-first-out
' string queue. ButtonItem adds hit testing and a Click event to DrawingItem, and callers raise
' that event through doClick after a hit succeeds. Most methods catch their own exceptions and
' pass the declaring type, method, message and line to AddErrorToLog, then return a default value
' instead of rethrowing.
Imports System.Reflection
Imports System.Resources
Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports System.Collections.Generic
Imports TorneRel.Libraries.TechnicalAnalysis
Imports TorneRel.Libraries.Serialization
Imports TorneRel.Libraries.Serialization.Graph
Imports System.Windows.Forms.Control

''' <summary>
''' Holds the Tool list for one symbol and period-type string, so tools can be grouped per chart.
''' </summary>
Public Class clsToolGlobal

    Public Symbol As String = ""
    Public PeriodTypeString As String = ""

    Public ToolItem As New List(Of Tool)

End Class

Public Class Command
    Public Property Name As String = ""
    Public Property Mapping As String = ""
    Public Property Parameters As New List(Of String)

    Public Property IsOptional As String = ""
End Class

Public Class ButtonItem
    Inherits DrawingItem

    Public Event Click As EventHandler

    ''' <summary>
    ''' The return type is not declared, so the result is a boxed Boolean. Rectangle.Contains
    ''' includes the left and top edges but excludes the right and bottom ones: with
    ''' Rect(10,10,20,20), the point (10,10) is inside but (30,30) is not. After a logged exception
    ''' the method returns False.
    ''' </summary>
    Public Function Contains(ByVal x As Integer, ByVal y As Integer)

        Try

            If Rect.Contains(x, y) Then

                Return True

            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Raises Click with this item as sender. When nothing is subscribed, nothing happens.
    ''' </summary>
    Public Sub doClick()

        Try

            RaiseEvent Click(Me, New EventArgs)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try

    End Sub

End Class

Public Class DrawingItem

    Public Rect As Rectangle
    Public Text As String
    Public ForeColor As Color
    Public BackColor As Color
    Public BorderColor As Color
    Public FontOfText As Font
    Public Style3D As Border3DStyle

    ''' <summary>
    ''' Painting happens in order: fill, outline, 3D border, then text, so the text stays on top. An
    ''' empty Rect draws nothing.
    ''' </summary>
    Public Sub Draw(ByVal gDC As Graphics)
        Try
            If Not Rect.IsEmpty Then
                Using myPen As New Pen(BorderColor)
                    Using format As New StringFormat(), backBrush As New SolidBrush(BackColor), textBrush As New SolidBrush(ForeColor)

                        gDC.FillRectangle(backBrush, Rect)
                        gDC.DrawRectangle(myPen, Rect)

                        ControlPaint.DrawBorder3D(gDC, Rect, Style3D)

                        ' Measuring with Rect.Width as the layout width wraps long text, which
                        ' keeps the measured width within the rectangle.
                        Dim HW As SizeF = gDC.MeasureString(Text, FontOfText, Rect.Width)
                        ' Centers the measured text box. For example, with Left 10, Width 100 and
                        ' a text width of 40, x = 10 + 50 - 20 = 40.
                        gDC.DrawString(Text, FontOfText, textBrush, New RectangleF(CSng(Rect.Left + Rect.Width / 2 - HW.Width / 2), _
                                                         CSng(Rect.Top + Rect.Height / 2 - HW.Height / 2), HW.Width, HW.Height), format)
                    End Using
                End Using
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub


End Class

''' <summary>
''' Adds no behaviour to DrawingItem, so it draws the same way as any other item.
''' </summary>
Public Class MenuItem
    Inherits DrawingItem


    Public Sub New()

    End Sub
End Class

Public Class Formula
    Public Name As String = ""
    Public Value As String = ""
End Class

Public Class Indicator
    Implements IDisposable

    Private _Series As New List(Of Serie)
    Private _Name As String = ""
    Private _Symbol As String = ""
    Private _ObjProperty As Technical = Nothing
    Private _Deleted As Boolean = False
    Private _RefSource As Indicator = Nothing

    Public Property Deleted() As Boolean
        Get
            Return _Deleted
        End Get
        Set(ByVal value As Boolean)
            _Deleted = value
        End Set
    End Property

    Public Property RefSource() As Indicator
        Get
            Return _RefSource
        End Get
        Set(ByVal value As Indicator)
            _RefSource = value
        End Set
    End Property

    Public Property Series() As List(Of Serie)
        Get
            Return _Series
        End Get
        Set(ByVal value As List(Of Serie))
            _Series = value
        End Set
    End Property

    Public Property Name() As String
        Get
            ' Every read replaces _Name with ObjProperty.ToString, so a value assigned through the
            ' setter lasts only until the next read. ToString returns whichever value was stored
            ' last.
            _Name = ObjProperty.ToString
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property

    Public Property Symbol() As String
        Get
            Return _Symbol
        End Get
        Set(ByVal Value As String)
            _Symbol = Value
        End Set
    End Property

    ''' <summary>
    ''' Declared as Object, but the value is stored in a Technical field, so an assigned value must
    ''' be convertible to Technical.
    ''' </summary>
    Public Property ObjProperty() As Object
        Get
            Return _ObjProperty
        End Get
        Set(ByVal Value As Object)
            _ObjProperty = Value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return _Name
    End Function

    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        Try
            If Not Me.disposedValue Then

            End If
            ' Setting the flag makes later calls skip the guarded block. Nothing is released,
            ' because the class holds no unmanaged resources.
            Me.disposedValue = True
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
#End Region

End Class

Public Class MessageQueue

    ''' <summary>
    ''' Acts as the queue storage: index 0 is the oldest entry and new entries are appended at the
    ''' end.
    ''' </summary>
    Public Q As List(Of String) = Nothing
    Public GetDeQueue As Boolean = True

    Public Sub New()
        Try
            Q = New List(Of String)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    Public Sub EnQueue(ByVal Text As String)
        Try
            Q.Add(Text)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' No return type is declared, so the count comes back as Object.
    ''' </summary>
    Public Function Count()
        Return Q.Count
    End Function

    ''' <summary>
    ''' Removes and returns the oldest entry. After EnQueue("a") and EnQueue("b"), DeQueue returns
    ''' "a", then "b", then "". An empty queue also returns "", which looks the same as an enqueued
    ''' empty string, so check Count when that difference matters.
    ''' </summary>
    Public Function DeQueue() As String

        Try
            Dim Str As String = ""
            If Q.Count > 0 Then
                Str = Q(0)
                ' RemoveAt(0) shifts every remaining element down by one, so each dequeue costs
                ' time proportional to the queue length.
                Q.RemoveAt(0)
            End If
            Return Str
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
            Return ""
        End Try

    End Function

End Class
