' The start, the demo terms, declining and agreeing.
Public Class StartTests
    Inherits FormTest

    <Fact>
    Public Sub WithoutLogFolderTheDemoIsOffered()
        ' A fresh working directory has no log folder, so the demo is offered and the tag list
        ' stays disabled.
        StartForm()
        Assert.StartsWith("GarreRios IDxxxx/ID20-SQ 'Demo'", Control("TagTextBox").Text)
        Assert.True(Control("DoorEntBut").Enabled)
        Assert.Equal("Run Demo tag logger and Relay Control?", Control("DoorEntBut").Text)
        Assert.False(Control("ListBox1").Enabled)
    End Sub

    <Fact>
    Public Sub WithLogFolderTheLoggerStartsWithBothFilesLoaded()
        ' One log line and one valid tag "0415AB12CD:" give a single list item and the line in the
        ' text box.
        MakeLogFolder("0415AB12CD : 12/15/2026 09:28:00" & vbCrLf, "0415AB12CD:")
        StartForm()
        Assert.False(Control("DoorEntBut").Visible)
        Assert.True(Control("ListBox1").Enabled)
        Assert.True(Control("Button1").Enabled)
        Assert.Equal({"0415AB12CD"}, ValidTagList())
        Assert.Contains("0415AB12CD : 12/15/2026 09:28:00", Control("TagTextBox").Text)
    End Sub

    <Fact>
    Public Sub TheTermsAreShownAndCanBeDeclined()
        StartForm()
        Click("DoorEntBut")
        Assert.True(WaitUntil(Function() Control("TextBox2").Visible))
        Assert.Contains("End User License Agreement", Control("TextBox2").Text)
        Assert.True(Control("AgreeButton").Visible)
        Assert.True(Control("NoBtn").Visible)
        ' The form grows to 690×600 for the terms and returns to 375×517 once they are declined.
        Assert.Equal(New Size(690, 600), Form.Size)

        Click("NoBtn")
        Assert.False(Control("TextBox2").Visible)
        Assert.False(Control("NoBtn").Visible)
        Assert.Equal(New Size(375, 517), Form.Size)
    End Sub

    <Fact>
    Public Sub AgreeingMakesTheLogFolderOnlyAfterTwoYes()
        StartForm()
        Click("DoorEntBut")
        Assert.True(WaitUntil(Function() Control("AgreeButton").Visible))

        ' Yes to the first box, then No to the second: both boxes appear, and the folder is not
        ' made.
        Answers.Enqueue("Yes")
        Answers.Enqueue("No")
        Click("AgreeButton")
        Assert.Equal(2, Messages.Count)
        Assert.False(Directory.Exists(LogFolder))

        ' No to the first box gives a third message, about the folder to create, and hides the
        ' terms.
        Answers.Enqueue("No")
        Click("AgreeButton")
        Assert.StartsWith("I will need To create a folders with files at  C:\ID-Innovations Demo\tag logs", Messages(2))
        Assert.False(Directory.Exists(LogFolder))
        Assert.False(Control("AgreeButton").Visible)

        Click("DoorEntBut")
        Assert.True(WaitUntil(Function() Control("AgreeButton").Visible))
        ' Two Yes answers make the folder with both files empty and no OldTagLog.txt.
        Answers.Enqueue("Yes")
        Answers.Enqueue("Yes")
        Click("AgreeButton")
        Assert.Equal("", File.ReadAllText(TagLog))
        Assert.Equal("", File.ReadAllText(ValidTags))
        Assert.False(File.Exists(LogFolder & "\OldTagLog.txt"))
        Assert.True(Control("ListBox1").Enabled)
        Assert.False(Control("DoorEntBut").Visible)
    End Sub
End Class
