' Keeps the shared state of a column-dimensioning dialog and moves it between three places:
' registry defaults, a temporary text file shared with an AutoLISP routine, and module-level
' arrays indexed by column type 0 to 5. VbaColumn, which LISP can call, reads a stored return code
' and loads every type's defaults from the registry. Unless that code is 10, it then overlays the
' chosen type from the temp file, and it then shows UserForm1. SaveDefaultValues writes the
' current type back to the registry and rewrites the temp file, and ReadTempFile tries to delete
' that file once it has been read. InitArrays must run before any parsing, because ColTypDimNo
' sets how many dimension fields each record holds.
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Geometry

Public Module Cfg

    'Dimensioning Module
    Public Const MaxColNo As Short = 5
    Public MinWidth, MinDiff As Double
    Public DrawConstPoint As Boolean
    Public VbaColRet As Short
    ''' <summary>
    ''' Every array here is sized by MaxColNo, so indices 0 to 5 give one slot per column type.
    ''' ColTypDimNo holds each type's dimension count, ColInsNode and ColConsNode hold its selected
    ''' nodes, and ColConsItems holds its number of connection labels.
    ''' </summary>
    Public ColTypDimNo(MaxColNo), ColInsNode(MaxColNo), ColConsNode(MaxColNo), ColConsItems(MaxColNo) As Short
    ''' <summary>
    ''' The second index runs from 1 to ColTypDimNo for that type, so slot 0 is never filled by the
    ''' loaders here.
    ''' </summary>
    Public ColDims(MaxColNo, 6) As Double
    Public JustMode As String
    Public ColumnType As Short
    Public ColAngle As Double
    Public RotationFlag, JustUpdFlag, ValuesFlag As Boolean
    Public ColDimTiles(MaxColNo, 6) As TextBox
    Public ColInsTiles(MaxColNo, 7) As RadioButton
    ''' <summary>
    ''' The second index allows up to 9 labels per type, which is the largest value ColConsItems
    ''' holds (type 0).
    ''' </summary>
    Public ColConsLabels(MaxColNo, 8) As String
    Public ColTypSymmetry(MaxColNo) As Boolean
    Public AttFlags() As Object
    Public CurrentPage As Integer
    Public HelpProcessId, VbRet As Integer
    Public FirstTime As Boolean

    ''' <summary>
    ''' Sets the fixed per-type counts that the parsers and CreateColDims use as the field offset n.
    ''' Both loaders call it first, so these values are in place before any record is split.
    ''' </summary>
    Public Sub InitArrays()
        MinWidth = 15
        MinDiff = 5
        ColTypDimNo(0) = 2
        ColTypDimNo(1) = 4
        ColTypDimNo(2) = 1
        ColTypDimNo(3) = 6
        ColTypDimNo(4) = 6
        ColTypDimNo(5) = 6
        ColConsItems(0) = 9
        ColConsItems(1) = 3
        ColConsItems(2) = 1
        ColConsItems(3) = 3
        ColConsItems(4) = 4
        ColConsItems(5) = 3
    End Sub

    Public Function ReadTempFile(ByRef Full As Boolean) As Boolean
        Dim TempPath As String
        Dim Line As String
        Dim Subs() As String
        Dim j, n As Short

        ' The temp file sits in the application data folder under a fixed name, and
        ' SaveDefaultValues writes the same file.
        TempPath = RegistryUtilities.GetKeyAppDataPath
        TempPath = TempPath & "\ArchColData.txt"
        '***Open Temporary File***
        On Error Resume Next
        FileOpen(FreeFile(), TempPath, OpenMode.Input, OpenAccess.Read)
        If Err.Number <> 0 Then
            ' Runtime error 55 means the file is already open. The code closes file number 1 and
            ' tries once more before it gives up.
            If Err.Number = 55 Then
                FileClose(1)
                Err.Clear()
                On Error Resume Next
                FileOpen(FreeFile(), TempPath, OpenMode.Input, OpenAccess.Read)
                If Err.Number <> 0 Then
                    MsgBox("File Opening error: " & Str(Err.Number), MsgBoxStyle.Critical)
                    Return False
                End If
            Else
                MsgBox("File Opening error: " & Str(Err.Number), MsgBoxStyle.Critical)
                Return False
            End If
        End If
        '***Read Data***
        If Full = True Then
            '**Initialize arrays**
            InitArrays()
            On Error GoTo BadExit
            '**Column Type
            Line = LineInput(1)
            '**gets number of data to be returned
            Line = LineInput(1)
            ' The file stores the type as 1-based, and the arrays are 0-based. For example, a line
            ' "3" selects index 2.
            ColumnType = CShort(Val(Line) - 1)
            '**Column Dimensions
            'Get number of data to be returned
            Line = LineInput(1)
            'Get data
            Line = LineInput(1)
            ' A record holds n dimensions, then a symmetry flag, an insertion node and a
            ' connection node, which is n+3 fields. For type index 2, where n=1, Subs(0) is the
            ' dimension, Subs(1) the flag, Subs(2) the insertion node and Subs(3) the connection
            ' node.
            Subs = TextUtilities.GetSubStrings(Line, ",")
            n = ColTypDimNo(ColumnType)
            ColInsNode(ColumnType) = Subs(n + 1)
            ColConsNode(ColumnType) = CShort(Val(Subs(n + 2)))
            If Subs(n) = "0" Then
                ColTypSymmetry(ColumnType) = False
            Else
                ColTypSymmetry(ColumnType) = True
            End If
            For j = 1 To n
                ColDims(ColumnType, j) = Val(Subs(j - 1))
            Next j

            '**Rotation Data
            'Read Angle Flag
            'Get number of data to be returned
            Line = LineInput(1)
            Line = LineInput(1)
            ' Only the exact text "1" sets the flag. Any other text, an empty line included,
            ' clears it.
            If Line = "1" Then
                RotationFlag = True
            Else
                RotationFlag = False
            End If
            'Read Angle
            'Get number of data to be returned
            Line = LineInput(1)
            'Get data
            Line = LineInput(1)
            ColAngle = Atof(Line)
        End If
        '***Close and kill file***
        FileClose(1)
        On Error Resume Next
        ' Deleting the file means a later call cannot read stale data. If the delete fails, the
        ' user is warned, but the function still returns True.
        Kill(TempPath)
        If Err.Number <> 0 Then
            MsgBox("Cannot delete temporary file " & TempPath, MsgBoxStyle.Exclamation)
        End If
        Return True
' This label is reached only through the On Error GoTo set in the Full branch, so any parse or
' conversion failure there ends in this message and returns False.
BadExit:
        MsgBox("File Reading error: " & Str(Err.Number), MsgBoxStyle.Critical)
        FileClose(1)
        ReadTempFile = False
    End Function

    Public Function InitColDims(ByRef Full As Boolean) As Boolean
        Dim Version As String
        Dim RegKey, Item As String
        Dim I, J, n As Short

        On Error GoTo BadExit
        Version = RegistryUtilities.GetKeyVersion
        If Full Then InitArrays()
        ' The key path includes the version string from RegistryUtilities, so each version keeps
        ' its own defaults.
        RegKey = "HKEY_CURRENT_USER\Software\BelsaFen\" & Version & "\Default\ArchCol"
        If Full Then
            '**Column Type
            Item = "ColumnType"
            Dim QueryResult As String = My.Computer.Registry.GetValue(RegKey, Item, "")
            Dim Subs() As String
            ' The registry stores the type as 1-based, like the temp file, and it is converted to
            ' 0-based here.
            ColumnType = CShort(Val(QueryResult) - 1)
            '**Column Dimensions
            For I = 0 To MaxColNo
                ' Value names are "Dimensions1" to "Dimensions6", one per type. Each uses the same
                ' record layout as the temp file, and each is parsed with that type's own count n.
                Item = "Dimensions" & UserFormat(I + 1, 0)
                QueryResult = My.Computer.Registry.GetValue(RegKey, Item, "")
                Subs = TextUtilities.GetSubStrings(QueryResult, ",")
                n = ColTypDimNo(I)
                ColInsNode(I) = Subs(n + 1)
                ColConsNode(I) = CShort(Val(Subs(n + 2)))
                If Subs(n) = "0" Then
                    ColTypSymmetry(I) = False
                Else
                    ColTypSymmetry(I) = True
                End If
                For J = 1 To n
                    ColDims(I, J) = Val(Subs(J - 1))
                Next J
            Next I
            '**Rotation Data
            'Read Angle Flag
            Item = "RotationFlag"
            QueryResult = My.Computer.Registry.GetValue(RegKey, Item, "")
            If QueryResult = "1" Then
                RotationFlag = True
            Else
                RotationFlag = False
            End If
            'Read Angle
            Item = "Rotation"
            QueryResult = My.Computer.Registry.GetValue(RegKey, Item, "")
            ' Any error in this block, such as a value that is missing or cannot be split, jumps
            ' to BadExit, which shows the error text and returns False.
            ColAngle = Atof(QueryResult)
        End If

        Return True
BadExit:
        MsgBox(Err.Description)
        Return False
    End Function

    ''' <summary>
    ''' Fills the connection-point labels for each type. The number of labels per type (9, 3, 1, 3,
    ''' 4, 3) matches ColConsItems.
    ''' </summary>
    Public Sub FillTiles()
        'Initialize Connection Point Labels
        'Column Type 1
        ColConsLabels(0, 0) = "Κέντρο Βάρους"           '1
        ColConsLabels(0, 1) = "Κάτω αριστερή γωνία"     '2
        ColConsLabels(0, 2) = "Επάνω αριστερή γωνία"    '3
        ColConsLabels(0, 3) = "Επάνω δεξιά γωνία"       '4
        ColConsLabels(0, 4) = "Κάτω δεξιά γωνία"        '5
        ColConsLabels(0, 5) = "Μέσο αριστερής παρειάς"  '6
        ColConsLabels(0, 6) = "Μέσο επάνω παρειάς"      '7
        ColConsLabels(0, 7) = "Μέσο δεξιάς παρειάς"     '8
        ColConsLabels(0, 8) = "Μέσο κάτω παρειάς"       '9
        'Column Type 2
        ColConsLabels(1, 0) = "Κάτω αριστερή γωνία"     '1
        ColConsLabels(1, 1) = "Επάνω αριστερή γωνία"    '2
        ColConsLabels(1, 2) = "Κάτω δεξιά γωνία"        '3
        'Column Type 3
        ColConsLabels(2, 0) = "Κέντρο"
        'Column Type 4
        ColConsLabels(3, 0) = "Επάνω αριστερή γνωία"
        ColConsLabels(3, 1) = "Επάνω στο μέσο"
        ColConsLabels(3, 2) = "Επάνω δεξιά γωνία"
        'Column Type 5
        ColConsLabels(4, 0) = "Επάνω αριστερή γωνία"
        ColConsLabels(4, 1) = "Επάνω δεξιά γωνία"
        ColConsLabels(4, 2) = "Κάτω αριστερή γωνία"
        ColConsLabels(4, 3) = "Κάτω δεξιά γωνία"
        'Column Type 6
        ColConsLabels(5, 0) = "Κάτω αριστερή γωνία"
        ColConsLabels(5, 1) = "Αριστερά στο μέσο"
        ColConsLabels(5, 2) = "Επάνω αριστερή γωνία"
    End Sub

    ''' <summary>
    ''' Builds the record that the loaders parse, with the dimensions first, then the symmetry flag,
    ''' insertion node and connection node. For type 0 with dimensions 30 and 40, symmetric, nodes 1
    ''' and 3, the result is "30,40,1,1,3", with each number as UserFormat renders it.
    ''' </summary>
    Public Function CreateColDims(ByRef Page As Short) As String
        CreateColDims = ""
        Dim I As Short
        Dim n As Short = ColTypDimNo(Page)
        Dim Value As Double
        For I = 1 To n
            Value = ColDims(Page, I)
            If I = 1 Then
                CreateColDims = UserFormat(Value, 1)
            Else
                CreateColDims = CreateColDims & "," & UserFormat(Value, 1)
            End If
        Next I
        If ColTypSymmetry(Page) = True Then
            CreateColDims = CreateColDims & ",1"
        Else
            CreateColDims = CreateColDims & ",0"
        End If
        ' n is reused here to hold the node numbers, which are written with zero decimals.
        n = ColInsNode(Page)
        CreateColDims = CreateColDims & "," & UserFormat(n, 0)
        n = ColConsNode(Page)
        CreateColDims = CreateColDims & "," & UserFormat(n, 0)
    End Function

    Public Function SaveDefaultValues(ByRef SaveMode As Short, ByRef Full As Boolean) As Boolean
        Dim Version As String
        Dim RegKey, TraceFile, Item, Value As String
        Dim I As Short

        ' The registry is updated only when SaveMode is 1 and Full is true. The temp file below is
        ' rewritten in every case.
        If SaveMode = 1 Then
            Version = RegistryUtilities.GetKeyVersion
            RegKey = "HKEY_CURRENT_USER\Software\BelsaFen\" & Version & "\Default\ArchCol"
            If Full Then
                ' The registry gets CurrentPage as a 1-based type, plus only that page's dimension
                ' record under the matching "Dimensions" name. The other types' stored records are
                ' left as they were.
                I = CShort(CurrentPage + 1)

                Item = "ColumnType"
                Value = UserFormat(I, 0)
                My.Computer.Registry.SetValue(RegKey, Item, Value)

                Value = CreateColDims(CurrentPage)
                Item = "Dimensions" & UserFormat(I, 0)
                My.Computer.Registry.SetValue(RegKey, Item, Value)

                Item = "RotationFlag"
                If RotationFlag Then
                    Value = "1"
                Else
                    Value = "0"
                End If
                My.Computer.Registry.SetValue(RegKey, Item, Value)

                Value = UserFormat(ColAngle, 1)
                Item = "Rotation"
                My.Computer.Registry.SetValue(RegKey, Item, Value)
            End If
        End If

        '***Write temporary file (for use by AutoLisp program)***
        TraceFile = RegistryUtilities.GetKeyAppDataPath
        TraceFile = TraceFile & "\ArchColData.txt"

        '***Open Temporary File***
        On Error Resume Next
        ' Output mode truncates the file, so when Full is false the file is left empty.
        FileOpen(FreeFile(), TraceFile, OpenMode.Output, OpenAccess.Write)
        If Err.Number <> 0 Then
            MsgBox("File Creating error: " & Str(Err.Number), MsgBoxStyle.Critical)
            Return False
        End If
        '***Save Defaults***
        If Full Then
            ' Writes four pairs of lines, a ";" header and then a value, in the order that
            ' ReadTempFile reads them: type, dimension record, rotation flag, angle. The temp file
            ' uses ColumnType, while the registry uses CurrentPage.
            PrintLine(1, ";ColumnType")
            Value = UserFormat(ColumnType + 1, 0)
            PrintLine(1, Value)
            '**************************************
            PrintLine(1, ";ColDims")
            Value = CreateColDims(ColumnType)
            PrintLine(1, Value)
            '**************************************
            PrintLine(1, ";RotFlag")
            If RotationFlag Then
                Value = "1"
            Else
                Value = "0"
            End If
            PrintLine(1, Value)
            '**************************************
            PrintLine(1, ";Rotation")
            Value = UserFormat(ColAngle, 1)
            PrintLine(1, Value)
        End If
        '**************************************
        FileClose(1)
        Return True
BadExit:
        Return False
    End Function
    ''' <summary>
    ''' Reads the return code from the Configuration subkey. If the value is missing, Val of ""
    ''' gives 0.
    ''' </summary>
    Public Function ReadColRet() As Integer
        Dim Version As String
        Version = RegistryUtilities.GetKeyVersion
        Dim RegKey As String
        Dim Item As String
        Dim QueryResult As String
        RegKey = "HKEY_CURRENT_USER\Software\BelsaFen\" & Version & "\Configuration\ArchCol"
        Item = "VbaColRet"
        QueryResult = My.Computer.Registry.GetValue(RegKey, Item, "")
        Return CInt(Val(QueryResult))
    End Function
    Public Sub SaveColRet()
        Dim Version As String
        Version = RegistryUtilities.GetKeyVersion
        Dim RegKey As String
        Dim Item As String
        Dim Value As String
        RegKey = "HKEY_CURRENT_USER\Software\BelsaFen\" & Version & "\Configuration\ArchCol"
        ' Stores the code as text, which ReadColRet converts back to a number.
        Value = Format(VbaColRet)
        Item = "VbaColRet"
        My.Computer.Registry.SetValue(RegKey, Item, Value)
    End Sub

    ''' <summary>
    ''' Entry point for the LISP side. It resets the per-run state, picks the load path from the
    ''' stored return code, and returns VbRet.
    ''' </summary>
    <LispFunction("VbaArchColumn")>
    Public Function VbaColumn(ByVal theArgs As ResultBuffer) As Integer
        HelpProcessId = 0
        VbRet = 0
        FirstTime = True
        VbaColRet = CShort(ReadColRet())
        Dim InitOK As Boolean

        If VbaColRet = 10 Then  'means rerun panel to last panel
            InitOK = InitColDims(True)
        Else
            ' Both branches load every type from the registry. When the code is not 10, the temp
            ' file then overrides the chosen type, its dimensions and the rotation data.
            InitOK = InitColDims(True)
            If InitOK Then InitOK = ReadTempFile(True)
        End If

        If InitOK Then
            Dim Tcol As New UserForm1
            ' The dialog opens on the type that was loaded last, and FirstTime is cleared just
            ' before it is shown.
            CurrentPage = ColumnType
            FirstTime = False
            Tcol.ShowDialog()
        Else
            ' When loading fails, the return code is reset to 0 and stored, so the next call does
            ' not take the rerun path.
            VbaColRet = 0
            SaveColRet()
        End If

        ' VbRet is reset to 0 at entry and is returned as it stands when the dialog closes, or as
        ' 0 when loading failed.
        Return VbRet
    End Function

End Module
