''' <summary>
''' Pins the split, parse and format behaviour of the text helpers, with one test per helper.
''' </summary>
Public Class TextUtilitiesTests

    <Fact>
    Public Sub GetSubStringsDropsEmptyFields()
        ' Empty fields vanish whether they lead, repeat or trail, and text with no separator
        ' yields one field.
        Assert.Equal({"40", "60", "0"}, TextUtilities.GetSubStrings("40,,60,0,", ","))
        Assert.Equal({"40"}, TextUtilities.GetSubStrings("40", ","))
        Assert.Equal({"40", "60"}, TextUtilities.GetSubStrings(",40,60", ","))
        Assert.Equal({"40"}, TextUtilities.GetSubStrings(",40", ","))
    End Sub

    <Fact>
    Public Sub AtofReadsCommaAsPoint()
        Assert.Equal(1.5, TextUtilities.Atof("1,5"))
    End Sub

    <Fact>
    Public Sub TrailZeroDropsOnlyAZeroDecimal()
        ' 2.04 loses all its decimals because its shown decimal is zero, while 2.5 keeps its
        ' decimal.
        Assert.Equal("2", TextUtilities.TrailZero(2.04))
        Assert.Equal("2.5", TextUtilities.TrailZero(2.5))
    End Sub

    <Fact>
    Public Sub UserFormatGivesExactlyTheDecimals()
        ' Pads 40 to 40.0 and rounds 2.04 to 2.0, while zero decimals leave no point at all.
        Assert.Equal("40.0", TextUtilities.UserFormat(40, 1))
        Assert.Equal("2.0", TextUtilities.UserFormat(2.04, 1))
        Assert.Equal("2", TextUtilities.UserFormat(2.04, 0))
    End Sub
End Class
