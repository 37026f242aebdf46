' Holds a display mode and a set of filter thresholds, each threshold stored as the raw string it
' was given. Every threshold getter applies the same rule. A numeric value comes back as a
' two-decimal string with group separators, and anything else comes back untouched. Setters store
' the caller's text unformatted, so formatting happens only on read.
Option Explicit On

Imports System.Windows.Forms
Public Class clsPermission
#Region "Declare Variables"
    ''' <summary>
    ''' Starts as enumPermission.Visable until a caller assigns DisplayAdvanceMode.
    ''' </summary>
    Private oDisplayAdvanceMode As enumPermission = enumPermission.Visable
#End Region

#Region "Properties"
    ''' <summary>
    ''' The numeric initializers here become strings when the object is built, so MaxPChg reads back
    ''' as "200.00". Fields with no initializer stay Nothing, which IsNumeric rejects, so their
    ''' getters return Nothing until something is assigned.
    ''' </summary>
    Private strMaxPChg As String = 200
    Private strDefaultPChg As String
    Private strDefaultAvgVal5 As String = 10
    ''' <summary>
    ''' Format follows the current culture. With comma grouping and a dot decimal, MaxAvgVal5 reads
    ''' back as "1,000,000.00".
    ''' </summary>
    Private strMaxAvgVal5 As String = 1000000
    Private strMaxPCMPR As String = 5000
    Private strDefaultPCMPR As String
    Private strDefaultPBuyVol As String
    Private strDefaultPSellVol As String
#End Region

#Region "Class Method"
    Public Property DisplayAdvanceMode() As enumPermission
        Set(ByVal value As enumPermission)
            If Me.oDisplayAdvanceMode <> value Then
                Me.oDisplayAdvanceMode = value
            End If
        End Set
        Get
            Return Me.oDisplayAdvanceMode
        End Get
    End Property

    Public Property MaxPChg() As String
        Get
            ' IsNumeric guards CDbl, so text such as "abc" is returned exactly as stored instead
            ' of raising a conversion error.
            If IsNumeric(strMaxPChg) Then
                Return Format(CDbl(strMaxPChg), "#,##0.00")
            Else
                Return (strMaxPChg)
            End If
        End Get
        Set(ByVal value As String)
            ' Compare-then-assign ends in the same state as a plain assignment, and nothing else
            ' happens on change. A value read from a getter and written back keeps its group
            ' separators. Under the same culture, IsNumeric and CDbl still accept that text, so it
            ' formats to the same string again.
            If strMaxPChg <> value Then
                strMaxPChg = value

            End If
        End Set
    End Property

    Public Property DefaultPChg() As String
        Get
            If IsNumeric(strDefaultPChg) Then
                Return Format(CDbl(strDefaultPChg), "#,##0.00")
            Else
                Return (strDefaultPChg)
            End If
        End Get
        Set(ByVal value As String)
            If strDefaultPChg <> value Then
                strDefaultPChg = value

            End If
        End Set
    End Property

    Public Property DefaultAvgVal5() As String
        Get
            If IsNumeric(strDefaultAvgVal5) Then
                ' Example: the initial "10" is returned as "10.00".
                Return Format(CDbl(strDefaultAvgVal5), "#,##0.00")
            Else
                Return (strDefaultAvgVal5)
            End If
        End Get
        Set(ByVal value As String)
            If strDefaultAvgVal5 <> value Then
                strDefaultAvgVal5 = value

            End If
        End Set
    End Property

    Public Property MaxPCMPR() As String
        Get
            If IsNumeric(strMaxPCMPR) Then
                Return Format(CDbl(strMaxPCMPR), "#,##0.00")
            Else
                Return (strMaxPCMPR)
            End If
        End Get
        Set(ByVal value As String)
            If strMaxPCMPR <> value Then
                strMaxPCMPR = value

            End If
        End Set
    End Property

    Public Property MaxAvgVal5() As String
        Get
            If IsNumeric(strMaxAvgVal5) Then
                Return Format(CDbl(strMaxAvgVal5), "#,##0.00")
            Else
                Return (strMaxAvgVal5)
            End If
        End Get
        Set(ByVal value As String)
            If strMaxAvgVal5 <> value Then
                strMaxAvgVal5 = value

            End If
        End Set
    End Property

    Public Property DefaultPCMPR() As String
        Get
            If IsNumeric(strDefaultPCMPR) Then
                Return Format(CDbl(strDefaultPCMPR), "#,##0.00")
            Else
                Return (strDefaultPCMPR)
            End If
        End Get
        Set(ByVal value As String)
            If strDefaultPCMPR <> value Then
                strDefaultPCMPR = value

            End If
        End Set
    End Property

    Public Property DefaultPBuyVol() As String
        Get
            If IsNumeric(strDefaultPBuyVol) Then
                Return Format(CDbl(strDefaultPBuyVol), "#,##0.00")
            Else
                Return (strDefaultPBuyVol)
            End If
        End Get
        Set(ByVal value As String)
            If strDefaultPBuyVol <> value Then
                strDefaultPBuyVol = value

            End If
        End Set
    End Property

    Public Property DefaultPSellVol() As String
        Get
            If IsNumeric(strDefaultPSellVol) Then
                Return Format(CDbl(strDefaultPSellVol), "#,##0.00")
            Else
                Return (strDefaultPSellVol)
            End If
        End Get
        Set(ByVal value As String)
            If strDefaultPSellVol <> value Then
                strDefaultPSellVol = value

            End If
        End Set
    End Property
#End Region
End Class
