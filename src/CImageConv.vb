Imports System.Drawing.Imaging

''' <summary>
''' Saves a bitmap through System.Drawing's encoder for the given type.
''' </summary>
Public Class CImageConv

    Public Enum eMime
        JPEG
    End Enum

    Public Enum eディザ
        ディザなし
    End Enum

    ''' <summary>
    ''' 画像をファイルに保存する
    ''' </summary>
    ''' <param name="file">保存先</param>
    ''' <param name="bmp">画像</param>
    ''' <param name="mime">形式</param>
    ''' <param name="quality">品質(0～100)</param>
    ''' <param name="depth">色深度</param>
    ''' <param name="dither">ディザ</param>
    Public Shared Sub SaveImage(ByVal file As String, ByVal bmp As Bitmap, ByVal mime As eMime, ByVal quality As Long, ByVal depth As Long, ByVal dither As eディザ)
        Dim codec As ImageCodecInfo = Nothing
        For Each c As ImageCodecInfo In ImageCodecInfo.GetImageEncoders()
            If c.MimeType = "image/" & mime.ToString.ToLower Then codec = c
        Next
        Dim prms As New EncoderParameters(2)
        prms.Param(0) = New EncoderParameter(Encoder.Quality, quality)
        prms.Param(1) = New EncoderParameter(Encoder.ColorDepth, depth)
        Using fs As New IO.FileStream(file, IO.FileMode.Create, IO.FileAccess.Write)
            bmp.Save(fs, codec, prms)
        End Using
    End Sub

End Class
