Module mdlChartImage
#Region "Export Chart Images"
    ''' <summary>
    ''' Convert Bitmap image files to a specified image format.
    ''' </summary>
    ''' <param name="BMPFullPath"></param>
    ''' <param name="OutPutFullPath"></param>
    ''' <param name="imgFormat"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ConvertBMP(ByVal BMPFullPath As String, ByVal OutPutFullPath As String, ByVal imgFormat As System.Drawing.Imaging.ImageFormat) As Boolean
        ' Any failure, such as a missing source or unwritable output path, returns False rather
        ' than throwing.
        Try
            Using img As New System.Drawing.Bitmap(BMPFullPath)
                img.Save(OutPutFullPath, imgFormat)
                ' Releases the lock GDI+ holds on the source file.
            End Using
            Return True
        Catch
            Return False
        End Try

    End Function
#End Region
End Module
