''' <summary>
''' The rules CheckColumnDim applies to a typed dimension.
''' </summary>
Public Class RuleTests
    Inherits Installation

    <Fact>
    Public Sub ZeroOrNegativeIsRejected()
        Dim shown As String = Nothing
        Dim d As New Dialog()
        d.Run(Sub(f)
                  ' A value of -5 is refused with the positive-number message, and the box returns
                  ' to 40.0.
                  Dialog.Type(f, "ODim1", "-5")
                  shown = Dialog.Text(f, "ODim1")
              End Sub,
              Sub(f) Dialog.Click(f, "Cancel"))
        Assert.Equal("40.0", shown)
        Assert.Equal("Πρέπει να δώσετε έναν θετικό αριθμό!", d.Messages.First())
    End Sub

    <Fact>
    Public Sub BelowMinWidthAsksFirst()
        Dim shown As String = Nothing
        ' The answers go to the two too-small questions in turn: No puts ODim1 back to 40.0, and
        ' Yes keeps ODim2 at 12.0; each message repeats the value with one decimal.
        Dim d As New Dialog(DialogResult.No, DialogResult.Yes)
        d.Run(Sub(f)
                  Dialog.Type(f, "ODim1", "10")
                  Dialog.Type(f, "ODim2", "12")
                  shown = Dialog.Text(f, "ODim1") & "|" & Dialog.Text(f, "ODim2")
              End Sub,
              Sub(f) Dialog.Click(f, "Cancel"))
        Assert.Equal("40.0|12.0", shown)
        Assert.Equal(12.0, Cfg.ColDims(0, 2))
        Assert.StartsWith("Η τιμή που έχετε δώσει είναι πολύ μικρή: 10.0 cm!", d.Messages(0))
        Assert.StartsWith("Η τιμή που έχετε δώσει είναι πολύ μικρή: 12.0 cm!", d.Messages(1))
    End Sub

    <Fact>
    Public Sub LengthMustExceedThicknessByMinDiff()
        ' On tab index 1, GDim1 28 is refused and returns to 60.0, with a message naming a 30.0 cm
        ' minimum; 30 itself is then accepted.
        Store("Default\ArchCol", "ColumnType", "2")
        Dim shown As String = Nothing
        Dim d As New Dialog()
        d.Run(Sub(f)
                  Dialog.Type(f, "GDim1", "28")
                  shown = Dialog.Text(f, "GDim1")
                  Dialog.Type(f, "GDim1", "30")
                  shown &= "|" & Dialog.Text(f, "GDim1")
              End Sub,
              Sub(f) Dialog.Click(f, "Cancel"))
        Assert.Equal("60.0|30.0", shown)
        Assert.Contains("minimum 30.0 cm", d.Messages.First())
    End Sub

    <Fact>
    Public Sub SymmetricPairsFollow()
        Store("Default\ArchCol", "ColumnType", "2")
        ' With the fifth field of Dimensions2 and the seventh of Dimensions4 at 1, GDim2 follows
        ' GDim1 to 70, and raising TDim1 from 60 to 70 moves TDim6 from 20 to 25.
        Store("Default\ArchCol", "Dimensions2", "60,60,25,25,1,1,0")
        Store("Default\ArchCol", "Dimensions4", "60,50,20,15,15,20,1,1,0")
        Dim shown As String = Nothing
        Call New Dialog().Run(
            Sub(f)
                Dialog.Type(f, "GDim1", "70")
                shown = Dialog.Text(f, "GDim2")
                Dialog.Find(Of TabControl)(f, "MultiPage1").SelectedIndex = 3
                Dialog.Type(f, "TDim1", "70")
                shown &= "|" & Dialog.Text(f, "TDim6")
            End Sub,
            Sub(f) Dialog.Click(f, "Cancel"))
        Assert.Equal("70.0|25.0", shown)
        Assert.Equal(70.0, Cfg.ColDims(1, 2))
        Assert.Equal(25.0, Cfg.ColDims(3, 6))
    End Sub

    <Fact>
    Public Sub ZOffsetKeepsOrMovesTheLengths()
        Store("Default\ArchCol", "ColumnType", "5")
        Dim shown As String = Nothing
        ' Yes, OK and No go to the message boxes in the order they open; the second names a 55.0
        ' cm maximum, which 58 exceeds, so ZDim4 returns to 20.0, while 30 is kept and ZDim1 and
        ' ZDim2 read 70.0.
        Dim d As New Dialog(DialogResult.Yes, DialogResult.OK, DialogResult.No)
        d.Run(Sub(f)
                  Dialog.Type(f, "ZDim4", "58")
                  shown = Dialog.Text(f, "ZDim4")
                  Dialog.Type(f, "ZDim4", "30")
                  shown &= "|" & String.Join("|", Dialog.Text(f, "ZDim4"), Dialog.Text(f, "ZDim1"), Dialog.Text(f, "ZDim2"))
              End Sub,
              Sub(f) Dialog.Click(f, "Cancel"))
        Assert.Equal("20.0|30.0|70.0|70.0", shown)
        Assert.Contains("maximum 55.0 cm", d.Messages(1))
    End Sub
End Class
