Imports System.Runtime.InteropServices

''' <summary>
''' P/Invoke declarations for kernel32.dll: the console calls that batch mode makes.
''' </summary>
Public Class Win32

    ''' <summary>
    ''' コンソールにアタッチする。UInteger.MaxValue(ATTACH_PARENT_PROCESS)で親プロセスのコンソール
    ''' </summary>
    ''' <returns>成功:True</returns>
    <DllImport("kernel32.dll", SetLastError:=True)> _
    Public Shared Function AttachConsole(dwProcessId As UInteger) As Boolean

    End Function
    ''' <summary>
    ''' コンソールから切り離す
    ''' </summary>
    ''' <returns>成功:True</returns>
    <DllImport("kernel32.dll", SetLastError:=True)> _
    Public Shared Function FreeConsole() As Boolean

    End Function

End Class
