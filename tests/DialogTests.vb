Imports System.IO
Imports Microsoft.Win32

''' <summary>
''' One test a job of ../shared/JOBS.md, through VbaArchColumn as the CAD program runs it.
''' </summary>
Public Class DialogTests
    Inherits Installation

    ''' <summary>
    ''' Text of the message box the dialog shows when a typed value is not a number; two tests below
    ''' compare the first message against it.
    ''' </summary>
    Private Const NotANumber As String = "Πρέπει να δώσετε έναν αριθμό!"

    <Fact>
    Public Sub OpensOnStoredType()
        ' The stored ColumnType is one more than the tab index, so 4 opens the fourth tab, index
        ' 3, whose TDim6 shows a value this test does not store, with one decimal.
        Store("Default\ArchCol", "ColumnType", "4")
        Dim shown As String = Nothing
        ' The first step only reads the open dialog and the second closes it; Cancel makes Run
        ' return 0.
        Dim result = New Dialog().Run(
            Sub(f) shown = Dialog.Find(Of TabControl)(f, "MultiPage1").SelectedIndex & ":" & Dialog.Text(f, "TDim6"),
            Sub(f) Dialog.Click(f, "Cancel"))
        Assert.Equal("3:20.0", shown)
        Assert.Equal(0, result)
    End Sub

    <Fact>
    Public Sub OpensOnExchangeFileAndDeletesIt()
        ' With VbaColRet at 1 the dialog takes its values from the exchange file rather than the
        ' Default settings, and removes the file once read.
        Store("Configuration\ArchCol", "VbaColRet", "1")
        ' Each value line follows its ";name" line; ColumnType 2 selects tab index 1, and the
        ' seven ColDims fields are the four dimensions, a flag, insertion node 3 and connection
        ' node 1.
        File.WriteAllLines(ExchangeFile, {";ColumnType", "2", ";ColDims", "50,70,20,25,0,3,1", ";RotFlag", "0", ";Rotation", "15"})
        Dim shown As String = Nothing
        Call New Dialog().Run(
            Sub(f) shown = String.Join("|", Dialog.Find(Of TabControl)(f, "MultiPage1").SelectedIndex, Dialog.Text(f, "GDim1"),
                                       Dialog.Text(f, "GDim4"), Dialog.Find(Of RadioButton)(f, "GInsPoint3").Checked,
                                       Dialog.Text(f, "Angle")),
            Sub(f) Dialog.Click(f, "Cancel"))
        ' GDim1 and GDim4 take the first and fourth dimensions, GInsPoint3 marks insertion node 3,
        ' and the angle shows 15 as written, with no decimal added.
        Assert.Equal("1|50.0|25.0|True|15", shown)
        Assert.False(File.Exists(ExchangeFile))
    End Sub

    <Fact>
    Public Sub MissingExchangeFileOpensNothing()
        Store("Configuration\ArchCol", "VbaColRet", "1")
        Dim d As New Dialog()
        ' No step is given because no dialog appears; the only box is the file error, answered
        ' with OK.
        Assert.Equal(0, d.Run())
        Assert.Equal({"File Opening error:  53"}, d.Messages)
        ' The failed read still leaves VbaColRet at 0.
        Assert.Equal("0", Stored("Configuration\ArchCol", "VbaColRet"))
        ' With no VbaColRet value at all the exchange file is read too.
        Using key = Registry.CurrentUser.OpenSubKey("Software\BelsaFen\Reinf2024-2Z\Configuration\ArchCol", True)
            key.DeleteValue("VbaColRet")
        End Using
        Dim again As New Dialog()
        Assert.Equal(0, again.Run())
        ' Comparing whole message lists checks that the missing value also ends in exactly the one
        ' file error.
        Assert.Equal(d.Messages, again.Messages)
    End Sub

    <Fact>
    Public Sub TabShowsItsTypeMirrorAndRotation()
        Dim circle As String = Nothing, zed As String = Nothing
        Call New Dialog().Run(
            Sub(f)
                ' Changing SelectedIndex from code switches the column type as a click on the tab
                ' would: Cfg.ColumnType follows the tab index, 2 here, and Mirror and Frame1 are
                ' set for that type.
                Dialog.Find(Of TabControl)(f, "MultiPage1").SelectedIndex = 2
                circle = String.Join("|", Cfg.ColumnType, Dialog.Text(f, "CDim1"), Dialog.Find(Of CheckBox)(f, "Mirror").Visible,
                                     Dialog.Find(Of GroupBox)(f, "Frame1").Enabled)
                Dialog.Find(Of TabControl)(f, "MultiPage1").SelectedIndex = 4
                zed = String.Join("|", Cfg.ColumnType, Dialog.Text(f, "ZDim3"), Dialog.Find(Of CheckBox)(f, "Mirror").Visible,
                                  Dialog.Find(Of GroupBox)(f, "Frame1").Enabled, Dialog.Find(Of RadioButton)(f, "zInsPoint1").Checked)
            End Sub,
            Sub(f) Dialog.Click(f, "Cancel"))
        ' Tab 2 hides Mirror and disables Frame1; tab 4 shows and enables them again and checks
        ' zInsPoint1.
        Assert.Equal("2|40.0|False|False", circle)
        Assert.Equal("4|50.0|True|True|True", zed)
    End Sub

    <Fact>
    Public Sub DimensionIsAcceptedOrRejected()
        Dim shown As String = Nothing
        Dim d As New Dialog()
        d.Run(
            Sub(f)
                ' Dialog.Type moves focus to Help, which validates the box, so each call sees the
                ' previous result: 45 shows as 45.0, and abc brings back 60.0 with the
                ' not-a-number message.
                Dialog.Type(f, "ODim1", "45")
                Dialog.Type(f, "ODim2", "abc")
                shown = Dialog.Text(f, "ODim1") & "|" & Dialog.Text(f, "ODim2")
                ' Under el-GR the comma is the decimal separator, so "45,5" is read as 45.5.
                InGreek(Sub() Dialog.Type(f, "ODim1", "45,5"))
                shown &= "|" & Dialog.Text(f, "ODim1")
            End Sub,
            Sub(f) Dialog.Click(f, "Cancel"))
        Assert.Equal("45.0|60.0|45.5", shown)
        ' ColDims is indexed by tab index, then dimension number, so ODim1 on tab 0 is ColDims(0,
        ' 1); the refused ODim2 keeps 60.
        Assert.Equal(45.5, Cfg.ColDims(0, 1))
        Assert.Equal(60.0, Cfg.ColDims(0, 2))
        Assert.Equal(NotANumber, d.Messages.First())
    End Sub

    <Fact>
    Public Sub InsertionPointIsSaved()
        ' The five fields are two dimensions, a flag, the insertion node and the connection node;
        ' checking InsPoint3 sets the fourth to 3, and OK rewrites the dimensions with one
        ' decimal.
        Store("Default\ArchCol", "Dimensions1", "40,60,0,0,2")
        Call New Dialog().Run(
            Sub(f) Dialog.Find(Of RadioButton)(f, "InsPoint3").Checked = True,
            Sub(f) Dialog.Click(f, "OK"))
        ' The connection node read from the registry is saved with it.
        Assert.Equal("40.0,60.0,0,3,2", Stored("Default\ArchCol", "Dimensions1"))
    End Sub

    <Fact>
    Public Sub MirrorCopiesAndLocksPairedBoxes()
        Store("Default\ArchCol", "ColumnType", "2")
        ' After the four dimensions, the fifth field is 0.
        Store("Default\ArchCol", "Dimensions2", "60,70,25,30,0,1,0")
        Dim mirrored As String = Nothing, released As String = Nothing
        Call New Dialog().Run(
            Sub(f)
                Dim mirror = Dialog.Find(Of CheckBox)(f, "Mirror")
                Dim gDim2 = Dialog.Find(Of TextBox)(f, "GDim2"), gDim4 = Dialog.Find(Of TextBox)(f, "GDim4")
                ' Checking Mirror copies GDim1 into GDim2 and GDim3 into GDim4, both in the boxes
                ' and in ColDims (60 and 25), and disables the copies; unchecking only enables
                ' them again.
                mirror.Checked = True
                mirrored = String.Join("|", gDim2.Text, gDim4.Text, gDim2.Enabled, gDim4.Enabled, Cfg.ColDims(1, 2), Cfg.ColDims(1, 4))
                mirror.Checked = False
                released = gDim2.Enabled & "|" & gDim4.Enabled
            End Sub,
            Sub(f) Dialog.Click(f, "Cancel"))
        Assert.Equal("60.0|25.0|False|False|60|25", mirrored)
        Assert.Equal("True|True", released)
    End Sub

    <Fact>
    Public Sub RotationLocksTheAngleWhichMustBeANumber()
        Dim locked As String = Nothing, angle As String = Nothing
        Dim d As New Dialog()
        d.Run(
            Sub(f)
                Dim box = Dialog.Find(Of TextBox)(f, "Angle")
                ' Checking RotationCheck sets RotationFlag and disables Angle, so the angle is
                ' typed only after it is unchecked.
                Dialog.Find(Of CheckBox)(f, "RotationCheck").Checked = True
                locked = box.Enabled & "|" & Cfg.RotationFlag
                Dialog.Find(Of CheckBox)(f, "RotationCheck").Checked = False
                ' "x" is refused and the box returns to its previous 0; 30.5 then stays exactly as
                ' typed.
                Dialog.Type(f, "Angle", "x")
                angle = box.Text
                Dialog.Type(f, "Angle", "30.5")
                angle &= "|" & box.Text
                InGreek(Sub() Dialog.Type(f, "Angle", "12,5"))
                angle &= "|" & box.Text
            End Sub,
            Sub(f) Dialog.Click(f, "Cancel"))
        Assert.Equal("False|True", locked)
        Assert.Equal("0|30.5|12.5", angle)
        Assert.Equal(12.5, Cfg.ColAngle)
        Assert.Equal(NotANumber, d.Messages.First())
    End Sub

    <Fact>
    Public Sub OkSavesRegistryAndExchangeFile()
        Dim result = New Dialog().Run(
            Sub(f)
                ' Angle is typed before RotationCheck is checked, since checking it disables the
                ' box.
                Dialog.Type(f, "ODim1", "45")
                Dialog.Type(f, "Angle", "30")
                Dialog.Find(Of CheckBox)(f, "RotationCheck").Checked = True
            End Sub,
            Sub(f) Dialog.Click(f, "OK"))
        ' OK returns 1 and writes both the Default registry values and the exchange file, whose
        ' value lines sit at every odd index after their ";name" lines.
        Assert.Equal(1, result)
        Assert.Equal("1", Stored("Default\ArchCol", "ColumnType"))
        Assert.StartsWith("45.0,60.0,", Stored("Default\ArchCol", "Dimensions1"))
        Assert.Equal("1", Stored("Default\ArchCol", "RotationFlag"))
        Assert.Equal("30.0", Stored("Default\ArchCol", "Rotation"))
        Dim lines = File.ReadAllLines(ExchangeFile)
        ' Entries 1, 5 and 7 hold the column type, rotation flag and angle; entry 3 holds the
        ' dimension list.
        Assert.Equal({"1", "1", "30.0"}, {lines(1), lines(5), lines(7)})
        Assert.StartsWith("45.0,60.0,", lines(3))
    End Sub

    <Fact>
    Public Sub OptionsWritesTheExchangeFileOnly()
        Dim result = New Dialog().Run(
            Sub(f) Dialog.Type(f, "ODim1", "45"),
            Sub(f) Dialog.Click(f, "Config"))
        ' Config returns 3 and writes only the exchange file; Dimensions1 keeps its imported
        ' value.
        Assert.Equal(3, result)
        Assert.StartsWith("45.0,60.0,", File.ReadAllLines(ExchangeFile)(3))
        Assert.Equal("40,60,0,0,0", Stored("Default\ArchCol", "Dimensions1"))
    End Sub

    <Fact>
    Public Sub CancelSavesNothing()
        Dim result = New Dialog().Run(
            Sub(f) Dialog.Type(f, "ODim1", "45"),
            Sub(f) Dialog.Click(f, "Cancel"))
        ' Cancel returns 0, creates no exchange file and leaves Dimensions1 as imported.
        Assert.Equal(0, result)
        Assert.False(File.Exists(ExchangeFile))
        Assert.Equal("40,60,0,0,0", Stored("Default\ArchCol", "Dimensions1"))
    End Sub

    <Fact>
    Public Sub HelpStartsTheViewerOnceOnItsTopic()
        ' Points the help folder away from the imported "." so the topic path can be checked in
        ' full.
        Registry.SetValue(HelpKey, "Reinf2024-2ZPath", "C:\Program Files\BelsaFen")
        ' A help viewer that notes what it was asked to show.
        Dim viewer = Path.Combine(Folder, "Hh.exe"), log = Path.Combine(Folder, "help.log")
        ' A shell script named Hh.exe appends its first argument to help.log; with Folder first on
        ' PATH, the plug-in's Hh.exe call starts this script.
        File.WriteAllText(viewer, "#!/bin/sh" & vbLf & "echo ""$1"" >> """ & log & """" & vbLf)
        Process.Start("chmod", "+x " & viewer).WaitForExit()
        Environment.SetEnvironmentVariable("PATH", Folder & Path.PathSeparator & Environment.GetEnvironmentVariable("PATH"))
        Dim d As New Dialog()
        ' Help is clicked twice, yet the log must end up with a single line.
        d.Run(
            Sub(f) Dialog.Click(f, "Help"),
            Sub(f) Dialog.Click(f, "Help"),
            Sub(f) Dialog.Click(f, "Cancel"))
        ' The viewer runs apart from the test, so the test waits up to 5 seconds for the log, then
        ' 200 ms more to give any second start time to write.
        Dim deadline = Date.Now.AddSeconds(5)
        While Not File.Exists(log) AndAlso Date.Now < deadline
            Threading.Thread.Sleep(50)
        End While
        Threading.Thread.Sleep(200)
        ' The argument is the help file in the registry folder, then "::" and the topic page.
        Assert.Equal({"C:\Program Files\BelsaFen\ArchHelp.chm::ar_ch2_2.htm"}, File.ReadAllLines(log))
        Assert.DoesNotContain(d.Messages, Function(m) m.StartsWith("Error"))
    End Sub

    <Fact>
    Public Sub HelpWithoutFolderShowsError()
        ' Removing the folder value makes Help show an error box instead of starting a viewer; the
        ' next test's import sets the value again.
        Using key = Registry.LocalMachine.OpenSubKey("SOFTWARE\Wow6432Node\BelsaFen\Reinf2024-2Z", True)
            key.DeleteValue("Reinf2024-2ZPath")
        End Using
        Dim d As New Dialog()
        d.Run(
            Sub(f) Dialog.Click(f, "Help"),
            Sub(f) Dialog.Click(f, "Cancel"))
        Assert.Equal("Error: cannot open Help File (ArchHelp.chm)!", d.Messages.First())
    End Sub
End Class
