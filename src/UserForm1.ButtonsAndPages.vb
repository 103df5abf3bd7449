' Lets the user edit the dimensions and insertion point of a column cross-section, with one
' MultiPage1 tab per column type. The selected tab index picks the row used in ColDims,
' ColDimTiles, ColInsTiles, ColTypSymmetry, ColTypDimNo and ColInsNode. On load, FillColumnArrays
' maps the controls into these arrays, and then UpdatePage copies the stored values into the
' page's boxes. UpdatePage therefore depends on FillColumnArrays having run first. The mirror
' option copies one side's dimensions onto the other and locks the copied boxes. OK and Config
' save the values and return 1 or 3 in VbRet, while Cancel returns 0 without saving.
Partial Public Class UserForm1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Passes 3 to SaveDefaultValues and reports the same 3 in VbRet; OK does the same with 1.
    ''' </summary>
    Private Sub Config_Click(sender As Object, e As EventArgs) Handles Config.Click
        Call SaveDefaultValues(3, True)
        VbRet = 3
        Me.Close()
    End Sub
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        'this must be a right value, not null value
        VbRet = 0
        Me.Close()
    End Sub
    Private Sub OK_Click(sender As Object, e As EventArgs) Handles OK.Click
        Call SaveDefaultValues(1, True)
        VbRet = 1
        Me.Close()
    End Sub
    ''' <summary>
    ''' Reads the help folder from the registry under the version from GetKeyVersion, opens a topic
    ''' of the compiled help in Hh.exe, and keeps its process id so later clicks reuse that viewer.
    ''' </summary>
    Private Sub Help_Click(sender As Object, e As EventArgs) Handles Help.Click
        Dim cmd As String
        Dim taskid As Integer
        Dim registryKey As String
        Dim registryValue As String
        Dim helpPath As String
        Dim registryFound As Boolean
        ' A nonzero HelpProcessId means help was started earlier, so that window is brought to the
        ' front instead of starting a second viewer.
        If HelpProcessId = 0 Then
            registryFound = False
            Dim keyversion As String = GetKeyVersion()

            registryKey = "HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\BelsaFen\" & keyversion
            ' The value name is the key version with "Path" appended, so a version text V reads
            ' the value VPath.
            registryValue = keyversion + "Path"
            ' A missing key or value leaves helpPath empty and leads to the error message below.
            helpPath = CStr(My.Computer.Registry.GetValue(registryKey, registryValue, ""))
            If helpPath <> "" Then
                registryFound = True
            End If
            If registryFound Then
                ' The part after "::" names the topic page opened inside the compiled help file.
                cmd = helpPath + "\ArchHelp.chm::ar_ch2_2.htm"
                'Die Ausführung übernehmen wir an Windows:
                On Error Resume Next
                Err.Clear()
                ' The path is quoted, as a folder such as Program Files holds spaces.
                taskid = Shell("Hh.exe """ + cmd + """", AppWinStyle.NormalFocus, False)
                ' Under On Error Resume Next a failing Shell sets Err instead of raising, so the
                ' error is caught here.
                If Err.Number <> 0 Then
                    MsgBox("Error: cannot open Help File (ArchHelp.chm)!",
                           MsgBoxStyle.Critical)
                    Exit Sub
                End If
                ' The id is stored only after a successful start, so a failed start leaves
                ' HelpProcessId at 0 and the next click tries again.
                HelpProcessId = taskid
            Else
                MsgBox("Error: cannot open Help File (ArchHelp.chm)!",
                       MsgBoxStyle.Critical)
            End If
        Else
            ' A viewer the user has closed can't be brought forward, so it is started anew.
            On Error Resume Next
            AppActivate(HelpProcessId)
            If Err.Number <> 0 Then
                HelpProcessId = 0
                ' HelpProcessId is now 0, so the nested call takes the start branch and the
                ' recursion goes at most one level deep.
                Call Help_Click(sender, e)
            End If
        End If
    End Sub

    Private Sub RotationCheck_CheckedChanged(sender As Object, e As EventArgs) Handles RotationCheck.CheckedChanged
        Call RotationFlagAction()
    End Sub

    Private Sub Mirror_CheckedChanged(sender As Object, e As EventArgs) Handles Mirror.CheckedChanged
        'saves the current mirror setting
        Dim i As Integer = MultiPage1.SelectedIndex
        ColTypSymmetry(i) = Mirror.Checked
        Call UpdateSymmetry()
    End Sub
    ''' <summary>
    ''' On tabs 1, 3, 4 and 5 a checked mirror copies paired dimensions into both ColDims and the
    ''' boxes, then disables the copied boxes. Unchecking only re-enables them and keeps the copied
    ''' values. Tabs 0 and 2 match no case and are left unchanged.
    ''' </summary>
    Private Sub UpdateSymmetry()
        Dim i As Integer = MultiPage1.SelectedIndex
        Dim SideOffset As Double
        Dim CHK As Boolean = Mirror.Checked
        'updates the enabled flag
        Select Case i 'index of Multipage1
            Case 1
                If CHK Then
                    ' On tab 1, dimension 1 is copied to 2 and dimension 3 is copied to 4.
                    ColDims(i, 2) = ColDims(i, 1)
                    ColDims(i, 4) = ColDims(i, 3)
                    GDim2.Text = GDim1.Text
                    GDim4.Text = GDim3.Text
                    GDim2.Enabled = False
                    GDim4.Enabled = False
                Else
                    GDim2.Enabled = True
                    GDim4.Enabled = True
                End If

            Case 3
                If CHK Then
                    ' On tab 3, dimension 5 is copied to 4, and dimension 6 is derived rather than
                    ' copied.
                    ColDims(i, 4) = ColDims(i, 5)
                    ' The web is centred on the flange: with dimension 1 = 60 and dimension 3 =
                    ' 20, dimension 6 becomes (60 - 20) / 2 = 20.
                    SideOffset = (ColDims(i, 1) - ColDims(i, 3)) / 2
                    ColDims(i, 6) = SideOffset
                    TDim4.Text = TDim5.Text
                    TDim6.Text = UserFormat(SideOffset, 1)
                    TDim4.Enabled = False
                    TDim6.Enabled = False
                Else
                    TDim4.Enabled = True
                    TDim6.Enabled = True
                End If
                'disable Z2
            Case 4
                If CHK Then
                    ' On tab 4, dimension 1 is copied to 2 and dimension 5 is copied to 6.
                    ColDims(i, 2) = ColDims(i, 1)
                    ColDims(i, 6) = ColDims(i, 5)
                    ZDim2.Text = ZDim1.Text
                    ZDim6.Text = ZDim5.Text
                    ZDim2.Enabled = False
                    ZDim6.Enabled = False
                Else
                    ZDim2.Enabled = True
                    ZDim6.Enabled = True
                End If

            Case 5
                If CHK Then
                    ' On tab 5, dimension 1 is copied to 3 and dimension 2 is copied to 4.
                    ColDims(i, 3) = ColDims(i, 1)
                    ColDims(i, 4) = ColDims(i, 2)
                    PDim3.Text = PDim1.Text
                    PDim4.Text = PDim2.Text
                    PDim3.Enabled = False
                    PDim4.Enabled = False
                Else
                    PDim3.Enabled = True
                    PDim4.Enabled = True
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Keeps RotationFlag equal to the check box and leaves Angle editable only while rotation is
    ''' unchecked.
    ''' </summary>
    Private Sub RotationFlagAction()
        If Not RotationCheck.Checked Then
            RotationFlag = False
            Angle.Enabled = True
        Else
            RotationFlag = True
            Angle.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Any error jumps to error_, which returns 0 through VbaColRet and hides the form.
    ''' </summary>
    Private Sub UpdatePage()
        On Error GoTo error_
        'updates the complete column page
        Dim i As Integer = MultiPage1.SelectedIndex
        ColumnType = i
        ' Tabs 0 and 2 have no mirror option, and tab 2 also has no rotation.
        If i = 0 Or i = 2 Then
            Mirror.Visible = False
        Else
            Mirror.Visible = True
            If ColTypSymmetry(i) Then
                Mirror.Checked = True
            Else
                Mirror.Checked = False
            End If
            ' Setting Checked to the value it already has raises no CheckedChanged, so the
            ' symmetry is applied here directly.
            Call UpdateSymmetry()
        End If
        If i = 2 Then
            Frame1.Enabled = False
            RotationCheck.Enabled = False
            ' On tab 2 the angle stays locked whatever RotationFlag holds; on the other tabs
            ' RotationFlagAction decides.
            Angle.Enabled = False
        Else
            Frame1.Enabled = True
            RotationCheck.Enabled = True
            Call RotationFlagAction()
        End If

        ' Boxes are numbered from 1, so for example tab 3 with six dimensions fills TDim1 through
        ' TDim6.
        Dim z As Integer = ColTypDimNo(i)
        For j As Integer = 1 To z
            ColDimTiles(i, j).Text = UserFormat(ColDims(i, j), 1)
        Next j
        If Not i = 2 Then
            ' Tab 2 has no insertion-point buttons in ColInsTiles, so CircleCenter is checked
            ' instead.
            ColInsTiles(i, ColInsNode(i)).Checked = True
        Else
            CircleCenter.Checked = True
        End If
        ' Selecting the whole text of the first box lets the user type over it at once.
        With ColDimTiles(i, 1)
            .Focus()
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
        Exit Sub
error_:
        VbaColRet = 0
        SaveColRet()
        ' The form is hidden rather than closed.
        Me.Hide()
    End Sub
    ''' <summary>
    ''' The first index is the tab and the second is the dimension number, starting at 1; insertion
    ''' points start at 0. Tab 2 gets only CDim1 and no insertion buttons.
    ''' </summary>
    Private Sub FillColumnArrays()
        'initializes the arrays which save the user values
        ColDimTiles(0, 1) = ODim1
        ColDimTiles(0, 2) = ODim2
        ColInsTiles(0, 0) = InsPoint0
        ColInsTiles(0, 1) = InsPoint1
        ColInsTiles(0, 2) = InsPoint2
        ColInsTiles(0, 3) = InsPoint3
        ColInsTiles(0, 4) = InsPoint4

        ColDimTiles(1, 1) = GDim1
        ColDimTiles(1, 2) = GDim2
        ColDimTiles(1, 3) = GDim3
        ColDimTiles(1, 4) = GDim4
        ColInsTiles(1, 0) = GInsPoint0
        ColInsTiles(1, 1) = GInsPoint1
        ColInsTiles(1, 2) = GInsPoint2
        ColInsTiles(1, 3) = GInsPoint3
        ColInsTiles(1, 4) = GInsPoint4
        ColInsTiles(1, 5) = GInsPoint5

        ColDimTiles(2, 1) = CDim1

        ColDimTiles(3, 1) = TDim1
        ColDimTiles(3, 2) = TDim2
        ColDimTiles(3, 3) = TDim3
        ColDimTiles(3, 4) = TDim4
        ColDimTiles(3, 5) = TDim5
        ColDimTiles(3, 6) = TDim6
        ColInsTiles(3, 0) = TInsPoint0
        ColInsTiles(3, 1) = TInsPoint1
        ColInsTiles(3, 2) = TInsPoint2
        ColInsTiles(3, 3) = TInsPoint3
        ColInsTiles(3, 4) = TInsPoint4
        ColInsTiles(3, 5) = TInsPoint5
        ColInsTiles(3, 6) = TInsPoint6
        ColInsTiles(3, 7) = TInsPoint7

        ColDimTiles(4, 1) = ZDim1
        ColDimTiles(4, 2) = ZDim2
        ColDimTiles(4, 3) = ZDim3
        ColDimTiles(4, 4) = ZDim4
        ColDimTiles(4, 5) = ZDim5
        ColDimTiles(4, 6) = ZDim6
        ColInsTiles(4, 0) = zInsPoint0
        ColInsTiles(4, 1) = zInsPoint1
        ColInsTiles(4, 2) = zInsPoint2
        ColInsTiles(4, 3) = zInsPoint3
        ColInsTiles(4, 4) = zInsPoint4
        ColInsTiles(4, 5) = zInsPoint5
        ColInsTiles(4, 6) = zInsPoint6

        ColDimTiles(5, 1) = PDim1
        ColDimTiles(5, 2) = PDim2
        ColDimTiles(5, 3) = PDim3
        ColDimTiles(5, 4) = PDim4
        ColDimTiles(5, 5) = PDim5
        ColDimTiles(5, 6) = PDim6
        ColInsTiles(5, 0) = pInsPoint0
        ColInsTiles(5, 1) = pInsPoint1
        ColInsTiles(5, 2) = pInsPoint2
        ColInsTiles(5, 3) = pInsPoint3
        ColInsTiles(5, 4) = pInsPoint4
        ColInsTiles(5, 5) = pInsPoint5
        ColInsTiles(5, 6) = pInsPoint6
        ColInsTiles(5, 7) = pInsPoint7
    End Sub

    Private Sub UserForm1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Initializes the columns
        Call FillTiles()
        FillColumnArrays()
        Angle.Text = TrailZero(ColAngle)
        ' Changing Checked raises CheckedChanged, which runs RotationFlagAction and writes back
        ' the same RotationFlag.
        If RotationFlag Then
            RotationCheck.Checked = True
        Else
            RotationCheck.Checked = False
        End If
        ' Selecting a tab other than the first runs UpdatePage, so the tab is selected only now,
        ' after the arrays and the rotation box are set.
        MultiPage1.SelectedIndex = CurrentPage
        ' Called directly so the page is filled even when CurrentPage is the tab already selected.
        Call UpdatePage()
    End Sub
End Class
