' The valid tag list and the saved log, as loaded, added to and removed from.
Public Class ValidTagTests
    Inherits FormTest

    ''' <summary>
    ''' Fills the new-tag box and presses the add button, which clears the box whatever it holds.
    ''' </summary>
    Private Sub AddTag(tag As String)
        Control("NewTagTextBox").Text = tag
        Click("Button1")
    End Sub

    <Fact>
    Public Sub AddingAcceptsOnlyNewTagsOfTenHexDigits()
        MakeLogFolder()
        StartForm()
        ' Lower case is accepted and stored upper case, with the file holding the tag and a colon.
        AddTag("0415ab12cd")
        Assert.Equal({"0415AB12CD"}, ValidTagList())
        Assert.Equal("0415AB12CD:", File.ReadAllText(ValidTags))
        Assert.Equal("", Control("NewTagTextBox").Text)

        ' Nine digits, a non-hex "G" and a dash are all refused silently, with no message box.
        For Each refused In {"0415AB12C", "0415AB12CG", "0415AB12C-"}
            AddTag(refused)
            Assert.Equal("", Control("NewTagTextBox").Text)
        Next
        Assert.Empty(Messages)

        ' A duplicate gives "Repeated item!" and leaves both the list and the file unchanged.
        AddTag("0415AB12CD")
        Assert.Equal({"Repeated item!"}, Messages)
        Assert.Equal({"0415AB12CD"}, ValidTagList())
        Assert.Equal("0415AB12CD:", File.ReadAllText(ValidTags))
    End Sub

    <Fact>
    Public Sub RemovingTakesTheChosenTagOutOfListAndFile()
        MakeLogFolder(validTagText:="0415AB12CD:1111111111:")
        StartForm()
        ' Removing with nothing selected changes nothing.
        Click("Button2")
        Assert.Equal({"0415AB12CD", "1111111111"}, ValidTagList())

        DirectCast(Control("ListBox1"), ListBox).SelectedItem = "0415AB12CD"
        Click("Button2")
        Assert.Equal({"1111111111"}, ValidTagList())
        Assert.Equal("1111111111:", File.ReadAllText(ValidTags))
    End Sub

    <Fact>
    Public Sub LoadingShowsTheNewestTenLogEntriesOldestFirst()
        ' Twelve entries, such as n=1 giving "0000000001 : 12/15/2026 09:01:00"; only entries 3 to
        ' 12 must show, oldest first.
        Dim entries = Enumerable.Range(1, 12).Select(Function(n) $"{n:X10} : 12/15/2026 09:{n:00}:00").ToArray()
        MakeLogFolder(String.Concat(entries.Select(Function(entry) entry & vbCrLf)))
        StartForm()
        Dim lines = Control("TagTextBox").Text.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal(entries.Skip(2), lines)
    End Sub

    <Fact>
    Public Sub ACorruptLogIsCopiedToOldTagLog()
        ' A date with no time makes the log corrupt; OldTagLog.txt ends with two line breaks and
        ' the original text.
        Dim log = "0415AB12CD : 12/15/2026" & vbCrLf
        MakeLogFolder(log)
        StartForm()
        Assert.StartsWith("Warning - Log file corrupt.", Control("TagTextBox").Text)
        Assert.EndsWith(vbCrLf & vbCrLf & log, File.ReadAllText(LogFolder & "\OldTagLog.txt"))
    End Sub

    <Fact>
    Public Sub ACorruptValidListIsCopiedToOldValidTagAndStillUsed()
        ' "12345" is not ten digits, so one warning is shown and the file is copied unchanged, yet
        ' both tags stay listed.
        MakeLogFolder(validTagText:="0415AB12CD:12345:")
        StartForm()
        Assert.Single(Messages)
        Assert.StartsWith("Warning! Your validTag file appears to have been corrupted.", Messages(0))
        Assert.Equal("0415AB12CD:12345:", File.ReadAllText(LogFolder & "\OldValidTag.txt"))
        Assert.Equal({"0415AB12CD", "12345"}, ValidTagList())
    End Sub
End Class
