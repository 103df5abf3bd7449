Imports System.IO

''' <summary>
''' The three slips of the dialog's load order, the saved symmetry flag and the T section's mirror.
''' </summary>
Public Class SlipTests
    Inherits Installation

    <Fact>
    Public Sub LoadSelectsTheTabAfterFillingTheArrays()
        ' The first run stores only the column type and cancels, so Run must return 0 and
        ' VbaColRet must still be written as "10".
        Store("Default\ArchCol", "ColumnType", "2")
        Assert.Equal(0, New Dialog().Run(Sub(f) Dialog.Click(f, "Cancel")))
        Assert.Equal("10", Stored("Configuration\ArchCol", "VbaColRet"))

        Store("Configuration\ArchCol", "VbaColRet", "1")
        ' The lines alternate a semicolon-prefixed name with its value, here RotFlag 1 and
        ' Rotation 0.
        File.WriteAllLines(ExchangeFile, {";ColumnType", "2", ";ColDims", "60,60,25,25,0,1,0", ";RotFlag", "1", ";Rotation", "0"})
        Dim rotation As String = Nothing
        ' Run's actions go in order, so the state is read before Cancel closes the form.
        Call New Dialog().Run(
            Sub(f) rotation = Dialog.Find(Of CheckBox)(f, "RotationCheck").Checked & "|" & Dialog.Find(Of TextBox)(f, "Angle").Enabled,
            Sub(f) Dialog.Click(f, "Cancel"))
        Assert.Equal("True|False", rotation)
    End Sub

    <Fact>
    Public Sub OkKeepsTheSymmetryFlag()
        Store("Default\ArchCol", "ColumnType", "2")
        ' StartsWith pins only the first six fields, and the first four come back with one
        ' decimal.
        Store("Default\ArchCol", "Dimensions2", "60,60,30,30,0,2,1")
        Call New Dialog().Run(Sub(f) Dialog.Click(f, "OK"))
        Assert.StartsWith("60.0,60.0,30.0,30.0,0,2,", Stored("Default\ArchCol", "Dimensions2"))
    End Sub

    <Fact>
    Public Sub TMirrorTakesTheLeftFlangeAndCentresTheWeb()
        Store("Default\ArchCol", "ColumnType", "4")
        Store("Default\ArchCol", "Dimensions4", "60,50,20,15,10,10,0,1,0")
        Dim shown As String = Nothing
        Call New Dialog().Run(
            Sub(f)
                ' Ticking Mirror turns the stored 15 and 10 in fields four and six into 10.0 and
                ' 20.0, and saving then writes 1 for the seventh field, which was stored as 0.
                Dialog.Find(Of CheckBox)(f, "Mirror").Checked = True
                shown = Dialog.Text(f, "TDim4") & "|" & Dialog.Text(f, "TDim6")
            End Sub,
            Sub(f) Dialog.Click(f, "OK"))
        Assert.Equal("10.0|20.0", shown)
        Assert.StartsWith("60.0,50.0,20.0,10.0,10.0,20.0,1,", Stored("Default\ArchCol", "Dimensions4"))
    End Sub
End Class
