Imports System.Runtime.InteropServices

''' <summary>
''' P/Invoke declarations for ZIP32.DLL. Every call uses StdCall with ANSI strings.
''' </summary>
Public Class ZipE

    ''' <summary>
    ''' 圧縮を行う
    ''' </summary>
    ''' <param name="szCmdLine">指定的コマンドと書庫ファイルをセットする</param>
    ''' <param name="zNames">圧縮するファイル名</param>
    ''' <returns>正常終了:0</returns>
    <DllImport(Arc.Zip32, EntryPoint:="ZpArchive", CallingConvention:=CallingConvention.StdCall, CharSet:=CharSet.Ansi)> _
    Public Shared Function ZpArchive(hwnd As IntPtr, szCmdLine As String, zNames As Arc.ZIPnames) As Integer

    End Function

End Class
