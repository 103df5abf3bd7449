Imports System.IO

Public Class ExchangeFileTests
    Inherits Installation

    <Fact>
    Public Sub SavedFileIsReadBackAndDeleted()
        Dim appData = Path.Combine(Folder, "AppData")
        Directory.CreateDirectory(appData)
        ' This app data path sends SaveDefaultValues and ReadTempFile to ArchColData.txt in the
        ' new folder.
        Microsoft.Win32.Registry.SetValue(UserKey, "Reinf2024-2ZmmAppDataPath", appData)
        Cfg.InitArrays()
        Cfg.ColumnType = 3
        For j = 1 To 6
            Cfg.ColDims(3, j) = 10 * j
        Next
        Cfg.ColInsNode(3) = 4
        Cfg.ColConsNode(3) = 2
        Cfg.RotationFlag = True
        Cfg.ColAngle = 30
        ' Type 3 is written as ColumnType 4, and the dimension line holds six dimensions, a flag
        ' this test leaves unset (so the pattern allows 0 or 1), insertion node 4 and connection
        ' node 2.
        Assert.True(Cfg.SaveDefaultValues(3, True))
        Dim lines = File.ReadAllLines(Path.Combine(appData, "ArchColData.txt"))
        Assert.Equal({";ColumnType", "4", ";ColDims", ";RotFlag", "1", ";Rotation", "30.0"}, lines.Where(Function(l, i) i <> 3))
        Assert.Matches("^10.0,20.0,30.0,40.0,50.0,60.0,[01],4,2$", lines(3))

        ' Every field is cleared so that ReadTempFile has to restore each one from the file, which
        ' it then deletes.
        Cfg.ColumnType = 0
        Cfg.ColDims(3, 6) = 0
        Cfg.ColInsNode(3) = 0
        Cfg.ColConsNode(3) = 0
        Cfg.RotationFlag = False
        Cfg.ColAngle = 0
        Assert.True(Cfg.ReadTempFile(True))
        Assert.Equal(3, Cfg.ColumnType)
        Assert.Equal(60.0, Cfg.ColDims(3, 6))
        Assert.Equal(4S, Cfg.ColInsNode(3))
        Assert.Equal(2S, Cfg.ColConsNode(3))
        Assert.True(Cfg.RotationFlag)
        Assert.Equal(30.0, Cfg.ColAngle)
        Assert.False(File.Exists(Path.Combine(appData, "ArchColData.txt")))
    End Sub

    <Fact>
    Public Sub MissingFileGivesError53()
        Dim d As New Dialog()
        ' Answering runs the read while its timers answer the modal error box, which would
        ' otherwise block the test.
        Assert.False(d.Answering(Function() Cfg.ReadTempFile(True)))
        Assert.Equal({"File Opening error:  53"}, d.Messages)
    End Sub
End Class
