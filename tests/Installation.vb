Imports System.IO
Imports Microsoft.Win32

''' <summary>
''' Each test starts as on a new installation: the settings of src/ArchColumns.reg imported as the
''' CAD stand-in imports them, and a fresh working folder, where "." (the app data folder and the
''' help folder of those settings) points.
''' </summary>
Public MustInherit Class Installation
    Implements IDisposable
    Public Const UserKey As String = "HKEY_CURRENT_USER\Software\BelsaFen\Reinf2024-2Z"
    Public Const HelpKey As String = "HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\BelsaFen\Reinf2024-2Z"
    Protected ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    Protected Sub New()
        ' The plug-in starts with the dialog's control arrays empty.
        Array.Clear(Cfg.ColDimTiles, 0, Cfg.ColDimTiles.Length)
        Array.Clear(Cfg.ColInsTiles, 0, Cfg.ColInsTiles.Length)
        Program.ImportRegFile(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ArchColumns.reg"))
        Directory.CreateDirectory(Folder)
        Environment.CurrentDirectory = Folder
    End Sub

    Protected ReadOnly Property ExchangeFile As String
        Get
            Return Path.Combine(Folder, "ArchColData.txt")
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Folder, True)
    End Sub

    Protected Shared Function Stored(subKey As String, name As String) As String
        Return CStr(Registry.GetValue(UserKey & "\" & subKey, name, Nothing))
    End Function

    ''' <summary>
    ''' Runs work as on a Greek system, where a comma is the decimal point.
    ''' </summary>
    Protected Shared Sub InGreek(work As Action)
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("el-GR")
        Try
            work()
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    Protected Shared Sub Store(subKey As String, name As String, value As String)
        Registry.SetValue(UserKey & "\" & subKey, name, value)
    End Sub
End Class
