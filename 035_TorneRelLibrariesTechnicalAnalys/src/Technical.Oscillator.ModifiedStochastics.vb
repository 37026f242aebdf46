' Produces the modified stochastic oscillator by running a TechnicalSTO with this instance's
' parameters and its Modified moving-average type. It then takes over the inner result's %K and %D
' fields under names prefixed with the MSTO symbol. In partial-records mode an STO already cached
' under the key "STO" in CalculateTechnicals is reused; otherwise a new one is built and stored
' under that key for later partial runs. Parameters must be copied into the inner instance before
' its Calculate call, and the renaming must happen before the fields are looked up by their
' prefixed names.
Imports System.Math
Imports System.Drawing

Public Class TechnicalMSTO
    Inherits Technical


    Public Const STO_K_STRING As String = "%K"
    Public Const STO_D_STRING As String = "%D"


    ''' <summary>
    ''' Parameters are read by position in Calculate: index 0 is %K periods, 1 is %K slowing and 2
    ''' is %D periods. The line series likewise stay in the order %K then %D.
    ''' </summary>
    Public Sub New()
        Name = "Modified Stochastics Oscillator"
        Symbol = "MSTO"
        Group = GroupTypes.Oscillator
        MAType = MATypes.Modified
        Parameters.Add(New Parameter("%K Periods", 14, 65500, 1, 1))
        Parameters.Add(New Parameter("%K Slowing", 3, 65500, 1, 1))
        Parameters.Add(New Parameter("%D Periods", 3, 120, 1, 1))

        LineSeries.Add(New LineSerie(STO_K_STRING, Color.Cyan))
        LineSeries.Add(New LineSerie(STO_D_STRING, Color.Red))
        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        Description = "The Stochastic Oscillator is a popular indicator that shows where a security’s price has closed in proportion to its closing price range over a specified period of time."
        UsingPRSTFEX = True
        SupportRealtimePortalCalculation = True
        exceptUsing = False
    End Sub

    Public Overrides Sub Calculate()
        Dim Db As Database = Me.Db

        Dim fieldClose As Field = GetFieldSource(SourceTypes.Close)
        Dim LineSerieStoK As LineSerie = LineSeries.Item(0)
        Dim LineSerieStoD As LineSerie = LineSeries.Item(1)

        LineSerieStoK.DisplayName = String.Format(".MSTO.{0} {1}", STO_K_STRING, getOptionalString())
        LineSerieStoD.DisplayName = String.Format(".MSTO.{0} {1}", STO_D_STRING, getOptionalString())

        Dim tSTO As Technical = Nothing

        If (CalculateMode = CalculationModes.PartialRecords) AndAlso (CalculateTechnicals.ContainsKey("STO")) AndAlso (CalculateTechnicals.Item("STO") Is Nothing = False) Then
            tSTO = CalculateTechnicals.Item("STO")
            tSTO.CalculateMode = CalculationModes.PartialRecords

            ' With realtime portal calculation on, slowing and %D periods are forced to 3 in this
            ' instance's own parameters, so the user's values are overwritten before being copied
            ' to the inner STO.
            If SupportRealtimePortalCalculation AndAlso EnabledRealtimePortalCalculation Then
                Parameters.Item(1).Value = 3
                Parameters.Item(2).Value = 3
            End If


            ' Values are copied index for index, so the inner STO must declare its parameters in
            ' the same order.
            tSTO.Parameters.Item(0).Value = Parameters.Item(0).Value
            tSTO.Parameters.Item(1).Value = Parameters.Item(1).Value
            tSTO.Parameters.Item(2).Value = Parameters.Item(2).Value
            tSTO.MAType = MAType
            tSTO.EnabledRealtimePortalCalculation = EnabledRealtimePortalCalculation
            tSTO.Db = Db
            tSTO.Calculate()
        Else
            tSTO = New TechnicalSTO

            With tSTO
                .Db = Db
                .isSTO = True

                If SupportRealtimePortalCalculation AndAlso EnabledRealtimePortalCalculation Then
                    Parameters.Item(1).Value = 3
                    Parameters.Item(2).Value = 3
                End If

                .Parameters.Item(0).Value = Parameters.Item(0).Value
                .Parameters.Item(1).Value = Parameters.Item(1).Value
                .Parameters.Item(2).Value = Parameters.Item(2).Value
                .MAType = MAType
                .EnabledRealtimePortalCalculation = EnabledRealtimePortalCalculation
                .Calculate()
            End With

            ' Storing the new instance lets the next partial-records call take the reuse branch
            ' above.
            If CalculateTechnicals.ContainsKey("STO") Then
                CalculateTechnicals.Item("STO") = tSTO
            Else
                CalculateTechnicals.Add("STO", tSTO)
            End If
        End If

        With tSTO
            If .IsNotNullResult Then
                Me.IsNotNullResult = True
            End If

            ' After renaming, the fields answer to "MSTO%K" and "MSTO%D", which is how they are
            ' fetched just below.
            .Result.GetField(STO_K_STRING).SetName(Me.Symbol & STO_K_STRING)
            .Result.GetField(STO_D_STRING).SetName(Me.Symbol & STO_D_STRING)

            Dim nRecords As Integer = Db.GetRecordCount
            Dim fieldSto_K As Field = .Result.GetField(Symbol & STO_K_STRING)
            Dim fieldSto_D As Field = .Result.GetField(Symbol & STO_D_STRING)

            If Result Is Nothing = False Then
                Result.Dispose()
            End If

            ' The new recordset is built from the two renamed fields and replaces the disposed
            ' previous Result.
            Dim rs As New Recordset
            rs.AddField(fieldSto_K)
            rs.AddField(fieldSto_D)
            UpdateFiledInfo(fieldSto_K)
            UpdateFiledInfo(fieldSto_D)

            Result = rs
        End With

        tSTO.Dispose()

    End Sub

End Class
