Public Class DialogTests
    Inherits Installation

    <Fact>
    Public Sub OpensOnStoredType()
        Store("Default\ArchCol", "ColumnType", "4")
        Dim shown As String = Nothing
        Dim d As New Dialog()
        Dim result = d.Run(Sub(f)
                               shown = Dialog.Find(Of TabControl)(f, "MultiPage1").SelectedIndex & ":" & Dialog.Find(Of TextBox)(f, "TDim6").Text
                           End Sub,
                           Sub(f) Dialog.Click(f, "Cancel"))
        Assert.Equal("3:20.0", shown)
        Assert.Equal(0, result)
    End Sub
End Class
