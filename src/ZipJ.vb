Imports System.Runtime.InteropServices

''' <summary>
''' P/Invoke declarations for ZIP32J.DLL. Every call uses StdCall with ANSI strings.
''' </summary>
Public Class ZipJ

    ''' <summary>
    ''' 圧縮を行う
    ''' </summary>
    ''' <param name="szCmdLine">指定的コマンドと書庫ファイルをセットする</param>
    ''' <param name="szOutput">ログ出力ウィンドウでのファイルを受け取るバッファ</param>
    ''' <param name="dwSize">バッファサイズ(0か256)</param>
    ''' <returns>正常終了:0</returns>
    <DllImport(Arc.Zip32J, EntryPoint:="Zip", CallingConvention:=CallingConvention.StdCall, CharSet:=CharSet.Ansi)> _
    Public Shared Function Zip(hwnd As IntPtr, szCmdLine As String, szOutput As System.Text.StringBuilder, dwSize As Integer) As Integer

    End Function

End Class
