Imports System.Runtime.InteropServices

''' <summary>
''' P/Invoke declarations for UNLHA32.DLL. Every call uses StdCall with ANSI strings, so characters
''' outside the ANSI code page do not pass through unchanged; Arc shortens archive paths before
''' calling.
''' </summary>
Public Class Unlha

    ''' <returns>
    ''' 場合：32bit int = MAKELONG(HIWORD(DLLバージョン), LOWORD(DLLバージョン))
    ''' </returns>
    <DllImport(Arc.UnLha32, CallingConvention:=CallingConvention.StdCall, CharSet:=CharSet.Ansi)> _
    Public Shared Function UnlhaGetVersion() As Short

    End Function

    ''' <summary>
    ''' アーカイブ書庫を開く。
    ''' </summary>
    ''' <param name="hwnd">呼ぶ方のウィンドウハンドル</param>
    ''' <param name="szFileName">書庫ファイル名のフルパス(\0で終わる)</param>
    ''' <remarks>明示的OpenArchive:戻り値が0以外ならばOK</remarks>
    <DllImport(Arc.UnLha32, CallingConvention:=CallingConvention.StdCall, CharSet:=CharSet.Ansi)> _
    Public Shared Function UnlhaOpenArchive(hwnd As IntPtr, szFileName As String, dwMode As UInteger) As IntPtr

    End Function
    ''' <summary>
    ''' アーカイブ書庫をクローズ。
    ''' </summary>
    ''' <param name="harc">オープンしているハンドル</param>
    ''' <returns>正常終了:0</returns>
    ''' <remarks>明示的OpenArchive:戻り値が0ならOK</remarks>
    <DllImport(Arc.UnLha32, CallingConvention:=CallingConvention.StdCall, CharSet:=CharSet.Ansi)> _
    Public Shared Function UnlhaCloseArchive(harc As Integer) As Integer

    End Function
    ''' <summary>
    ''' 検味中の解凍可能なファイルを1つ取り出す
    ''' </summary>
    ''' <param name="harc">オープンしているハンドル</param>
    ''' <param name="szWildName">検索するワイルドカード</param>
    ''' <param name="lpSubInfo">得られた書庫内情報</param>
    ''' <returns>正常終了:0</returns>
    <DllImport(Arc.UnLha32, CallingConvention:=CallingConvention.StdCall, CharSet:=CharSet.Ansi)> _
    Public Shared Function UnlhaFindFirst(harc As Integer, szWildName As String, ByRef lpSubInfo As Arc.INDIVIDUALINFO) As UShort

    End Function
    ''' <summary>
    ''' 検味中の解凍可能なファイルの次のファイルを取り出す
    ''' </summary>
    ''' <param name="harc">オープンしているハンドル</param>
    ''' <param name="lpSubInfo">得られた書庫内情報</param>
    ''' <returns>正常終了:0</returns>
    <DllImport(Arc.UnLha32, CallingConvention:=CallingConvention.StdCall, CharSet:=CharSet.Ansi)> _
    Public Shared Function UnlhaFindNext(harc As Integer, ByRef lpSubInfo As Arc.INDIVIDUALINFO) As UShort

    End Function
    ''' <summary>
    ''' コマンドを実行する
    ''' </summary>
    ''' <param name="szCmdLine">指定的コマンドと書庫ファイルをセットする</param>
    ''' <param name="szOutput">ログ出力ウィンドウでのファイルを受け取るバッファ</param>
    ''' <param name="dwSize">バッファサイズ(0か256)</param>
    ''' <returns>正常終了:0</returns>
    <DllImport(Arc.UnLha32, EntryPoint:="Unlha", CallingConvention:=CallingConvention.StdCall, CharSet:=CharSet.Ansi)> _
    Public Shared Function RunCommand(hwnd As IntPtr, szCmdLine As String, szOutput As System.Text.StringBuilder, dwSize As Integer) As Integer

    End Function
    ''' <summary>
    ''' メモリ上に解凍したファイルを返します
    ''' </summary>
    ''' <param name="szCmdLine">指定コマンドと解凍したいファイル名をセットできる</param>
    ''' <param name="lpBuffer">ファイルデータ</param>
    ''' <param name="dwSize">サイズ</param>
    ''' <param name="lpTime">時刻</param>
    ''' <param name="lpwAttr">属性</param>
    ''' <param name="lpdwWriteSize">解凍結果の総ファイルサイズバイト数</param>
    <DllImport(Arc.UnLha32, CallingConvention:=CallingConvention.StdCall, CharSet:=CharSet.Ansi)> _
    Public Shared Function UnlhaExtractMem(hWnd As IntPtr, szCmdLine As String, ByRef lpBuffer As Byte, dwSize As UInteger, ByRef lpTime As UInteger, ByRef lpwAttr As UInt16, ByRef lpdwWriteSize As UInteger) As Integer

    End Function
    ''' <summary>
    ''' メモリ上のファイルデータを圧縮
    ''' </summary>
    ''' <param name="szCmdLine">指定的コマンドと書庫ファイルをセットする</param>
    ''' <param name="lpBuffer">ファイルデータ</param>
    ''' <param name="dwSize">サイズ</param>
    ''' <param name="lpTime">時刻</param>
    ''' <param name="lpwAttr">属性</param>
    ''' <param name="lpdwWriteSize">圧縮時のサイズ</param>
    <DllImport(Arc.UnLha32, CallingConvention:=CallingConvention.StdCall, CharSet:=CharSet.Ansi)> _
    Public Shared Function UnlhaCompressMem(hWnd As IntPtr, szCmdLine As String, ByRef lpBuffer As Byte, dwSize As UInteger, lpTime As UInteger, lpwAttr As UInt16, ByRef lpdwWriteSize As UInteger) As Integer

    End Function

End Class
