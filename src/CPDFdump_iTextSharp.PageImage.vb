Option Explicit On

Imports iTextSharp.text.pdf

Partial Public Class CPDFdump_iTextSharp

    ''' <summary>
    ''' PDFページの画像を調べ、必要なら画像を取得する
    ''' </summary>
    ''' <param name="reader">開いているPdfReader</param>
    ''' <param name="page">ページ番号(1から)</param>
    ''' <param name="width">幅</param>
    ''' <param name="height">高さ</param>
    ''' <param name="depth">色深度(1, 8, 24)</param>
    ''' <param name="objNum">画像のPDFオブジェクト番号、画像が無い場合は0のまま</param>
    ''' <param name="ext">拡張子 DCTは.jpg、CCITT FAXは.tif、その他は.bmp</param>
    ''' <param name="faxLevel">FAX補正レベル</param>
    ''' <param name="backColor">BackGroundColor</param>
    ''' <param name="bGetImage">画像を取得する場合true</param>
    ''' <returns>画像、bGetImageがfalseか失敗した場合Nothing</returns>
    Public Shared Function LoadPDF(ByVal reader As PdfReader, ByVal page As Integer, ByRef width As Integer, ByRef height As Integer, ByRef depth As Integer, ByRef objNum As Integer, ByRef ext As String, ByVal faxLevel As Integer, ByVal backColor As Drawing.Color, ByVal bGetImage As Boolean) As Drawing.Image
        ' Any exception from iTextSharp or image decoding is caught below and stored in ErrMsg,
        ' and the call returns Nothing; ByRef outputs already set before the failure keep those
        ' values.
        Try
            ' GetPdfObject resolves indirect references. A page without Resources or without an
            ' XObject dictionary returns Nothing and leaves objNum unchanged, so the list-building
            ' LoadPDF skips that page.
            Dim res As PdfDictionary = CType(PdfReader.GetPdfObject(reader.GetPageN(page).Get(PdfName.Resources)), PdfDictionary)
            If res Is Nothing Then Return Nothing
            Dim xobj As PdfDictionary = CType(PdfReader.GetPdfObject(res.Get(PdfName.Xobject)), PdfDictionary)
            If xobj Is Nothing Then Return Nothing

            '/*** ページ内の最初の画像を対象とする
            For Each key As PdfName In xobj.Keys
                Dim ref As PdfObject = xobj.Get(key)
                Dim stream As PrStream = TryCast(PdfReader.GetPdfObject(ref), PrStream)
                ' TryCast yields Nothing for XObjects that are not streams, and form XObjects fail
                ' the Subtype test, so only image streams reach the code below.
                If stream Is Nothing OrElse Not PdfName.Image.Equals(stream.Get(PdfName.Subtype)) Then Continue For

                ' A missing Width or Height makes GetAsNumber return Nothing, so IntValue throws
                ' and the catch below handles it.
                width = stream.GetAsNumber(PdfName.Width).IntValue
                height = stream.GetAsNumber(PdfName.Height).IntValue
                Dim bpc As PdfNumber = stream.GetAsNumber(PdfName.Bitspercomponent)
                ' Without BitsPerComponent the depth counts as 1.
                depth = If(bpc Is Nothing, 1, bpc.IntValue)
                ' Only a colour space that resolves to the DeviceRGB name triples the depth, so 8
                ' bits gives 24; a colour-space array such as ICCBased keeps the per-component
                ' value.
                If PdfName.Devicergb.Equals(PdfReader.GetPdfObject(stream.Get(PdfName.Colorspace))) Then depth *= 3
                ' A direct stream has no object number, so objNum keeps the caller's value.
                If TypeOf ref Is PrIndirectReference Then objNum = CType(ref, PrIndirectReference).Number

                Dim filter As String = ""
                ' The extension comes from a substring test on the filter object's text, so a
                ' filter array counts as JPEG whenever the text contains DCTDecode.
                If stream.Get(PdfName.Filter) IsNot Nothing Then filter = PdfReader.GetPdfObject(stream.Get(PdfName.Filter)).ToString
                If filter.Contains("DCTDecode") Then
                    ext = ".jpg"
                ElseIf filter.Contains("CCITTFaxDecode") Then
                    ext = ".tif"
                Else
                    ext = ".bmp"
                End If
                ' In scan mode the first image's outputs are filled and nothing is decoded.
                If Not bGetImage Then Return Nothing

                Select Case ext
                    Case ".jpg"
                        '/*** JPEGはそのまま
                        Return Drawing.Image.FromStream(New IO.MemoryStream(PdfReader.GetStreamBytesRaw(stream)))
                    Case ".tif"
                        ' Raw CCITT data needs the TIFF header that Fax2Tiff builds from width and
                        ' height before GDI+ can read it.
                        Return Drawing.Image.FromStream(New IO.MemoryStream(Fax2Tiff(PdfReader.GetStreamBytesRaw(stream), width, height)))
                    Case Else
                        ' GetStreamBytes removes the stream filters, leaving packed samples that
                        ' Bytes2Image lays out by depth.
                        Return Bytes2Image(PdfReader.GetStreamBytes(stream), width, height, depth)
                End Select
            Next
        Catch ex As Exception
            ErrMsg = ex.Message
        End Try
        ' Reached when the page has no image XObject or after an exception.
        Return Nothing
    End Function

End Class
