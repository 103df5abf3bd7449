' Finds this application's data folder for one fixed key version under the current user's registry
' hive, and reads the CAD version from the active drawing. GetKeyAppDataPath calls GetKeyVersion
' to build key paths. It reads the CurrentUnits value to choose which path value to read, then
' returns that path.
Imports System.IO
Imports Microsoft.Win32

Module RegistryUtilities

    'static parameters ...
    Public ReadOnly Property ThisDrawing() As ZWCAD.ZcadDocument
        Get
            ' Read on every call, so the result follows whichever drawing is active at that
            ' moment.
            Return ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.ZcadDocument
        End Get
    End Property

    Function GetCadVersion() As String

        'used to access registry
        '*******************************************************************************************
        'set variables
        Dim CadVersion As String
        '-------------------------------------------------------------------------------------------
        'get variables
        CadVersion = ThisDrawing.Application.Version
        '-------------------------------------------------------------------------------------------

        Return CadVersion

    End Function

    Function GetKeyVersion() As String

        'get the key app version with out the .X
        '*******************************************************************************************
        'set variables
        Dim KeyVersion As String
        '-------------------------------------------------------------------------------------------
        'set variables
        KeyVersion = "Reinf2024-2Z"
        '-------------------------------------------------------------------------------------------

        Return KeyVersion

    End Function

    Function GetKeyAppDataPath() As String

        'get application data top directory from the registry
        '*******************************************************************************************
        'set variables
        Dim AppDataPath As String
        Dim RegKey As String
        Dim KeyVersion As String
        Dim KeyName As String
        Dim KeyType As String
        '-------------------------------------------------------------------------------------------
        'get variables
        KeyVersion = GetKeyVersion()
        RegKey = "HKEY_CURRENT_USER\Software\BelsaFen\" & KeyVersion & "\Configuration\General"
        KeyType = ""
        AppDataPath = ""
        KeyName = "CurrentUnits"
        ' A missing value yields the default "", which falls to Case Else below, as does Nothing
        ' from a missing key, since VB compares Nothing equal to "".
        KeyType = My.Computer.Registry.GetValue(RegKey, KeyName, "")
        '--
        Select Case KeyType
            ' With version Reinf2024-2Z, "m" gives value name Reinf2024-2ZAppDataPath, and any
            ' other units give Reinf2024-2ZmmAppDataPath.
            Case "m"
                KeyName = KeyVersion & "AppDataPath"
            Case Else
                KeyName = KeyVersion & "mmAppDataPath"
        End Select
        ' The path values live on the version key itself, two levels above Configuration\General.
        RegKey = "HKEY_CURRENT_USER\Software\BelsaFen\" & KeyVersion

        ' If the version key does not exist, GetValue returns Nothing instead of "", so callers
        ' may receive Nothing.
        AppDataPath = My.Computer.Registry.GetValue(RegKey, KeyName, "")

        Return AppDataPath

    End Function

End Module
