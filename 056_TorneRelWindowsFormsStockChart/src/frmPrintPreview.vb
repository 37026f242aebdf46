Public Class frmPrintPreview
    Private Sub frmPrintPreview_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' This is Nothing when the clipboard holds no image, and PrintPage then draws nothing.
        PictureBox1.Image = Clipboard.GetImage()
    End Sub

    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        Dim Landscape As New System.Drawing.Printing.PageSettings
        ' we need to hand pick an A4 sized paper
        Dim papersize As Printing.PaperSize = Nothing
        ' Only a PaperSize from the printer's own list can be assigned, so the A4 entry is found
        ' by RawKind.
        For Each ps As Printing.PaperSize In PrintDocument1.PrinterSettings.PaperSizes
            If ps.RawKind = Printing.PaperKind.A4 Then
                papersize = ps
                Exit For
            End If
        Next
        ' Printing stops here if the printer lists no A4 size.
        If papersize Is Nothing Then
            Throw New Exception("Oops! Can't find Legal paper for this printer.")
        End If
        ' Margins are in hundredths of an inch, so 10 leaves 0.1 inch on each side.
        With Landscape
            .PaperSize = papersize
            .Landscape = True

            ' a little room to breath
            .Margins.Left = 10
            .Margins.Top = 10
            .Margins.Right = 10
            .Margins.Bottom = 10
        End With

        ' Set before Print so that PrintPage finds the A4 size in DefaultPageSettings.
        PrintDocument1.DefaultPageSettings = Landscape
        PrintDocument1.Print()
    End Sub

    ''' <summary>
    ''' Prints a single page, because HasMorePages is never set. The whole image is stretched to
    ''' 1110 x 780 at (10,10) in hundredths of an inch, and the box from (0,0) to 1120 x 790
    ''' encloses it, since 10 + 1110 = 1120 and 10 + 780 = 790. That fits inside landscape A4, about
    ''' 1169 x 827.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' get the size of the bitmap.
        Dim imgTotalSize As System.Drawing.SizeF

        ' now, how much of the image should we print onto each page?
        Dim imgToPrintSize As System.Drawing.SizeF

        ' and when
        Dim imgXLoc As Single
        Dim imgYLoc As Single

        ' new bitmaps for each page
        Dim newImage As System.Drawing.Bitmap

        ' for each page, which part of the old bitmap are we ripping out?
        Dim ripOldImageBounds As System.Drawing.RectangleF
        ' and where do we put it?
        Dim putNewImageHere As System.Drawing.RectangleF

        ' finally a graphics variable to draw each bit as we go
        Dim tmpGraphics As System.Drawing.Graphics

        ' get the bitmap from the picture box
        Dim totalBmap As Drawing.Image = PictureBox1.Image
        ' Printed without the preview shown (StockChart.PrintChart), the form has no image yet and
        ' prints the chart the caller has just copied to the clipboard; with none, nothing is drawn.
        If totalBmap Is Nothing Then totalBmap = Clipboard.GetImage()
        If totalBmap Is Nothing Then Return
        ' and get its size
        imgTotalSize = totalBmap.Size
        Dim x As Int32
        Dim y As Int32
        x = 0
        y = 0
        'how much will fit on a page
        With PrintDocument1.DefaultPageSettings.PaperSize
            ' PaperSize is in hundredths of an inch and ignores Landscape. For A4 that gives 827
            ' wide and 1169 / 2 = 584.5 high.
            imgToPrintSize.Width = .Width
            imgToPrintSize.Height = .Height / 2
        End With
        newImage = New Drawing.Bitmap(CType(imgToPrintSize.Width, Int32), CType(imgToPrintSize.Height, Int32), Drawing.Imaging.PixelFormat.Format24bppRgb)
        ' just teling the bitmap it's resolution didn't change
        newImage.SetResolution(totalBmap.HorizontalResolution, totalBmap.VerticalResolution)
        ' get the graphics
        tmpGraphics = Drawing.Graphics.FromImage(newImage)
        tmpGraphics.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        ' just the part of the old image we want
        ' just the part of the old image we want
        ripOldImageBounds = New Drawing.Rectangle(0, 0, 0, 0)
        ' where the old bit goes on the new image
        putNewImageHere = New Drawing.Rectangle(imgXLoc, imgYLoc, CInt(imgToPrintSize.Width), CInt(imgToPrintSize.Height))

        ' put the new bit on the new image
        tmpGraphics.DrawImage(totalBmap, _
            putNewImageHere, _
            New Drawing.Rectangle(CInt(ripOldImageBounds.X), CInt(ripOldImageBounds.Y), _
                CInt(imgTotalSize.Width), CInt(imgTotalSize.Height)), _
            Drawing.GraphicsUnit.Pixel)
        tmpGraphics.Dispose()
        newImage.Dispose()
        ' set x to arbitary number
        Dim xx As Integer = 0
        Dim yy As Integer = 0
        x = 0

        ' Compute current image piece sizes, and source location
        e.Graphics.DrawImage(totalBmap, 10, 10, 1110, 780)

        ' draw a box around it (0 is deep magic needed else corner curls off paper
        e.Graphics.DrawRectangle(Drawing.Pens.Black, New Drawing.Rectangle(xx, y, 1120, 790))
    End Sub
End Class
