Imports System.Drawing
Imports System.Windows.Forms

Public Class UtilsTests

    Private Enum Colour
        Red = 1
        Green = 2
    End Enum

    <Fact>
    Public Sub RemoveInvalidCharacters_StripsWhatAFileNameCantHold()
        Assert.Equal("Rechnung 2024.pdf", Utils.RemoveInvalidCharacters("Rech<nung>: 2024?*|.pdf"))
        Assert.Equal("ab.txt", Utils.RemoveInvalidCharacters("a/b\"".txt"))
    End Sub

    <Fact>
    Public Sub RemoveInvalidCharacters_StripsEmojiAndLoneSurrogates()
        Assert.Equal("Hallo Welt", Utils.RemoveInvalidCharacters("Hallo " & Char.ConvertFromUtf32(&H1F600) & " Welt"))
        Assert.Equal("ab", Utils.RemoveInvalidCharacters("a" & ChrW(&HD83D) & "b"))
        Assert.Equal("ab", Utils.RemoveInvalidCharacters("a" & ChrW(&HDE00) & "b"))
    End Sub

    <Fact>
    Public Sub RemoveInvalidCharacters_FoldsDoubledSpacesAndDotsAndTrims()
        Assert.Equal("a b.c", Utils.RemoveInvalidCharacters("  a   b...c "))
    End Sub

    <Fact>
    Public Sub ConvertTextToSlug_LowersAndJoinsWordsWithOneDash()
        Assert.Equal("hello-world", Utils.ConvertTextToSlug("  Hello   World! "))
        Assert.Equal("a1-b2", Utils.ConvertTextToSlug("A1 - B2"))
        Assert.Equal("", Utils.ConvertTextToSlug("   "))
    End Sub

    <Fact>
    Public Sub ToBoolean_OnlyTrueOrOne()
        Assert.True(Utils.ToBoolean(" TRUE "))
        Assert.True(Utils.ToBoolean("1"))
        Assert.False(Utils.ToBoolean("yes"))
        Assert.False(Utils.ToBoolean(Nothing))
    End Sub

    <Fact>
    Public Sub NotNull_GivesTheDefaultForMissingValues()
        Assert.Equal("d", Utils.NotNull(Of String)(Nothing, "d"))
        Assert.Equal("d", Utils.NotNull("", "d"))
        Assert.Equal("d", Utils.NotNull(Of Object)(DBNull.Value, "d"))
        Assert.Equal("x", Utils.NotNull("x", "d"))

        Dim table As New DataTable
        table.Columns.Add("NAME", GetType(String))
        table.Columns.Add("EMPTY", GetType(String))
        Dim row = table.Rows.Add("Anna", DBNull.Value)
        Assert.Equal("Anna", Utils.NotNull(row, "NAME", "d"))
        Assert.Equal("d", Utils.NotNull(row, "EMPTY", "d"))
        Assert.ThrowsAny(Of ArgumentException)(Function() Utils.NotNull(row, "MISSING", "d"))
    End Sub

    <Fact>
    Public Sub ToEnum_FromNameAndNumber()
        Assert.Equal(Colour.Green, Utils.ToEnum(Of Colour)("Green"))
        Assert.Equal(Colour.Red, Utils.ToEnum(Of Colour)(1))
        Assert.Equal(Colour.Green, Utils.ToEnum(Of Colour)(2L))
        Assert.Throws(Of ArgumentException)(Function() Utils.ToEnum(Of Colour)("Blue"))
    End Sub

    <Fact>
    Public Sub ScreenChecks()
        Dim area = Screen.PrimaryScreen.WorkingArea
        Assert.True(Utils.IsVisibleOnAnyScreen(area.Location))
        Assert.False(Utils.IsVisibleOnAnyScreen(New Point(area.Right + 10000, area.Bottom + 10000)))
        Assert.True(Utils.LocationIsVisible(New Point(0, 0)))
        Assert.False(Utils.LocationIsVisible(New Point(-1, 5)))
        Assert.False(Utils.SizeIsVisible(New Size(-1, 5)))
    End Sub

End Class
