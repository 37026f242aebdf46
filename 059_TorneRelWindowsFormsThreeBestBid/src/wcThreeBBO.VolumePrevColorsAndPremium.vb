' Recolors fonts in the three-best-bid/offer grid for volume and previous-price cells, and
' computes the premium shown for the current instrument. Both color routines first call
' VisibleComboBox and then pass fixed position pairs to RefreshFontColor. Which pairs are used
' depends on m_BidOfferType. The premium routine writes o3BBO.Premium from that object's own price
' fields.
Imports System.Runtime.CompilerServices
Imports System.Security.Permissions
Imports Newtonsoft
Imports TorneRel.Assets
Imports TorneRel.Assets.Broadcast_message
Imports TorneRel.Libraries
Imports TorneRel.Libraries.EncryptCharacter
Imports TorneRel.Libraries.StockGridView

Imports System.Reflection

Partial Public Class wcThreeBBO
    Inherits System.Windows.Forms.UserControl

#Region "Properties"

#Region "Properties"




#End Region

#End Region

#Region "Controls Events"

#Region "General methods"

    Private Sub SetVolumeColor()

        VisibleComboBox()

        ' Only the first Parameter levels get m_VolumeColor: with Parameter 3, the first arguments
        ' are 18, 19 and 20, and any value above 10 still stops at 27.
        For i As Byte = 1 To 10

            If Parameter >= i Then
                RefreshFontColor(CByte(i + 17), 1, m_VolumeColor)
                RefreshFontColor(CByte(i + 17), 4, m_VolumeColor)
            End If

        Next

        Select Case m_BidOfferType
            Case enumBidOfferType.BBOSet

                For i As Byte = 1 To 2
                    RefreshFontColor(7, i, m_VolumeColor)
                    RefreshFontColor(8, i, m_VolumeColor)
                Next

                RefreshFontColor(11, 3, m_VolumeColor)
                RefreshFontColor(12, 3, m_VolumeColor)

                RefreshFontColor(13, 4, m_VolumeColor)
                RefreshFontColor(14, 4, m_VolumeColor)


            ' TFEX layouts get no volume coloring beyond the loop above.
            Case enumBidOfferType.BBOTfex


        End Select

    End Sub

    Private Sub SetPrevColor()

        VisibleComboBox()
        RefreshFontColor(11, 1, m_PrevColor)
        RefreshFontColor(12, 1, m_PrevColor)

        If m_BidOfferType = enumBidOfferType.BBOTfex Then
            RefreshFontColor(3, 3, m_PrevColor)
            RefreshFontColor(4, 3, m_PrevColor)
        End If

    End Sub

    Private Sub CalculatePremuim()

        Try
            With o3BBO
                ' Premium stays N/A for instruments that are neither shares nor warrants, for zero
                ' inputs on shares, and when a conversion throws.
                .Premium = "N/A"
                If .IsShare Then
                    If CDbl(.Last) <> 0.0 AndAlso .ExcForeign <> 0.0 Then
                        ' This is a percentage of Last: with Last 10 and ExcForeign 12, the
                        ' premium is 20.
                        .Premium = CStr(((.ExcForeign - CDbl(.Last)) * 100) / CDbl(.Last))
                    End If
                ElseIf .IsWarrant Then
                    If CDbl(.ConversionExchangeRatio) <> 0.0 Then
                        .Premium = CStr((.LastStkPrice - (CDbl(.Last) / CDbl(.ConversionExchangeRatio) + .ExcercisePrice)))
                    Else
                        ' A zero ratio drops the Last term: with LastStkPrice 5 and ExcercisePrice
                        ' 3, the premium is 2.
                        .Premium = CStr((.LastStkPrice - (0.0 + .ExcercisePrice)))
                    End If
                End If
            End With
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try

    End Sub


#End Region

#End Region

End Class
