' The serial port, the search for the Arduino, tags, the relay and the re-connect, with the
' test playing the board on the far end of the cable.
Public Class SerialTests
    Inherits FormTest

    ''' <summary>
    ''' Scans, picks the program's end of the cable by its path and connects by hand, so no board
    ''' answer is needed and no search by name takes part.
    ''' </summary>
    Private Sub ScanAndConnect()
        Click("scanPortBut")
        DirectCast(Control("PortCombo"), ComboBox).SelectedItem = Cable.ProgramEnd
        Click("ConnectButton")
    End Sub

    ''' <summary>Pulls the board's lead and plugs it in again; the program re-connects.</summary>
    Private Sub CutAndMendTheCable()
        ' Cut kills socat and deletes both links, so the program's open port loses its device. The
        ' wait searches every label text ever shown, because the label may change again before the
        ' check runs.
        Cable.Cut()
        Assert.True(WaitUntil(Function() Shown.Contains("Connection Problem - Trying to Re-connect!")))
        ' Re-laying recreates /dev/ttyACM0 with a board that sends "g" until it gets "C", which is
        ' what the re-connect waits for.
        Cable.Lay(answering:=True)
        Assert.True(WaitUntil(Function() Shown.Contains("Re-Connected!")))
    End Sub

    <Fact>
    Public Sub ScanPortsListsTheCableAndChoosesTheLastPort()
        ' Laid without answering, so the board stays silent; scanning alone must still list the
        ' cable's end.
        Cable.Lay()
        StartForm()
        Click("scanPortBut")
        Dim combo = DirectCast(Control("PortCombo"), ComboBox)
        Assert.Contains(Cable.ProgramEnd, combo.Items.Cast(Of String)())
        ' The last port is chosen: with three ports listed, SelectedIndex must be 2.
        Assert.Equal(combo.Items.Count - 1, combo.SelectedIndex)
        Assert.True(Control("ConnectButton").Enabled)
    End Sub

    <Fact>
    Public Sub ConnectAndDisconnectTheChosenPort()
        Cable.Lay()
        StartForm()
        Click("scanPortBut")
        ' Clearing the selection after the scan checks the refusal message rather than a connect
        ' to nothing.
        DirectCast(Control("PortCombo"), ComboBox).SelectedIndex = -1
        Click("ConnectButton")
        Assert.Equal({"You must first scan and select a port."}, Messages)

        DirectCast(Control("PortCombo"), ComboBox).SelectedItem = Cable.ProgramEnd
        Click("ConnectButton")
        Assert.Equal("Serial Connected", Control("Label9").Text)
        Assert.Equal("DisConnect", Control("ConnectButton").Text)
        ' The program sends "C" first, then keepalive "f"s, even though this silent board never
        ' answers "w".
        Assert.True(WaitUntil(Function() Cable.Received.StartsWith("Cf")))

        Click("ConnectButton")
        Assert.Equal("Serial not connected!", Control("Label9").Text)
        Assert.Equal("Connect", Control("ConnectButton").Text)
    End Sub

    <Fact>
    Public Sub TagsAreShownAndLoggedAlsoWhenSplit()
        ' A 12-hour culture, whose date and time is not 19 characters long.
        Globalization.CultureInfo.CurrentCulture = New Globalization.CultureInfo("en-US")
        MakeLogFolder()
        Cable.Lay()
        StartForm()
        ScanAndConnect()
        Cable.Send("0415AB12CD ")
        Assert.True(WaitUntil(Function() Control("TagTextBox").Text.Contains("0415AB12CD : ")))
        ' The second tag arrives in two writes 300 ms apart, so the program must join "12345" and
        ' "67890 " up to the space into "1234567890".
        Cable.Send("12345")
        Pump(300)
        Cable.Send("67890 ")
        Assert.True(WaitUntil(Function() Control("TagTextBox").Text.Contains("1234567890 : ")))

        Dim logged = File.ReadAllText(TagLog)
        ' Two-digit day and month, a four-digit year and a two-digit hour with seconds: the log
        ' keeps this fixed form even under en-US.
        Assert.Matches("^0415AB12CD : \d\d/\d\d/\d{4} \d\d:\d\d:\d\d\r\n1234567890 : \d\d/\d\d/\d{4} \d\d:\d\d:\d\d\r\n$", logged)
        For Each line In logged.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
            Assert.Contains(line, Control("TagTextBox").Text)
        Next
    End Sub

    <Fact>
    Public Sub AValidTagOpensTheRelayAndAnUnknownOneDoesNot()
        ' The valid tag file holds each tag followed by a colon.
        MakeLogFolder(validTagText:="0415AB12CD:")
        Cable.Lay()
        StartForm()
        ScanAndConnect()
        Cable.Send("FFFFFFFFFF ")
        Assert.True(WaitUntil(Function() Control("TagTextBox").Text.Contains("FFFFFFFFFF : ")))
        Pump(300)
        ' Received holds only "C" and "f" so far, so a "1" here would mean the unknown tag pulsed
        ' the relay.
        Assert.DoesNotContain("1", Cable.Received)
        Assert.DoesNotContain("Relay" & vbCrLf & "Activated!", Shown)

        Cable.Send("0415AB12CD ")
        Assert.True(WaitUntil(Function() Cable.Received.Contains("1")))
        Assert.True(WaitUntil(Function() Control("Label5").Text = "Relay" & vbCrLf & "Activated!"))
        ' The relay label clears again within three seconds.
        Assert.True(WaitUntil(Function() Control("Label5").Text = "", 3000))
    End Sub

    <Fact>
    Public Sub AtStartTheArduinoIsFoundAndConnected()
        ' COM3 links to a by-id name containing "Arduino", which links to the cable, so the port
        ' is named "usb-Arduino_Uno-if00 (COM3)".
        Cable.Lay(answering:=True)
        LinkArduinoPort()
        StartForm()
        Assert.Equal("Connected to usb-Arduino_Uno-if00 (COM3)", Control("Label9").Text)
        Assert.StartsWith("C", Cable.Received)
        Assert.Equal("DisConnect", Control("ConnectButton").Text)
    End Sub

    <Fact>
    Public Sub AtStartNoPortNamedArduinoIsConnected()
        Cable.Lay(answering:=True)
        ' COM1 links straight to the cable, so its name "ttyACM0 (COM1)" lacks "Arduino" and
        ' nothing is sent to it.
        LinkPort("COM1", Cable.ProgramEnd)
        StartForm()
        Assert.Contains("Found ttyACM0 (COM1)", Shown)
        Assert.Equal("Cannot find 'Arduino' - Use 'Scan Ports'/ 'Connect'", Control("Label9").Text)
        Assert.Equal("", Cable.Received)
    End Sub

    <Fact>
    Public Sub AtStartASilentBoardIsAFailure()
        ' The board never sends "g", and the program sends nothing to it.
        Cable.Lay()
        LinkArduinoPort()
        StartForm()
        Assert.Equal("Arduino not Responding Failure", Control("Label9").Text)
        Assert.Equal("", Cable.Received)
    End Sub

    <Fact>
    Public Sub ALostLinkIsReConnected()
        ' The log folder lets the tag read after the re-connect be logged and shown.
        MakeLogFolder()
        Cable.Lay(answering:=True)
        LinkArduinoPort()
        StartForm()
        Assert.Equal("Connected to usb-Arduino_Uno-if00 (COM3)", Control("Label9").Text)

        CutAndMendTheCable()
        Cable.Send("0415AB12CD ")
        Assert.True(WaitUntil(Function() Control("TagTextBox").Text.Contains("0415AB12CD : ")))
    End Sub

    <Fact>
    Public Sub ALostLinkChosenByHandIsReConnected()
        ' Connected by hand to a silent board; the mended cable then brings an answering one.
        Cable.Lay()
        StartForm()
        ScanAndConnect()
        Assert.Equal("Serial Connected", Control("Label9").Text)

        CutAndMendTheCable()
    End Sub
End Class
