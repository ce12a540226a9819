' Runs a Windows Forms front end for a serial tag reader: it finds or opens a serial port, keeps
' the link alive, logs each tag the device reports and writes "1" back when that tag is on an
' allowed list. A connection is made either by connectToArduino, which Timer5 calls shortly after
' load, or by Scan Ports and Connect; after that Timer4 writes "f" as a keepalive and reopens the
' port when a write fails, while Timer1 drains incoming text into GlobalRx and turns each
' space-terminated token into a log entry. Form1_Load reads tagLog.txt and validTag.txt under
' logPath into globalEntryLog and globalValidTagList, which fillTagLog and doListBox parse for
' display, and Timer1_Tick, Button1_Click and Button2_Click rewrite those files in full from the
' same strings. Recent entries sit in the ring myDatbase at index Dptr, which fillTagLog and
' Timer1_Tick share. Until the log folder exists the form offers an agreement text whose
' acceptance creates it, and setUp switches between the form's layouts.
Imports System.IO
Public Class MainForm

    Dim addFileSys As Boolean
    Dim yesAddFile As Boolean

    Dim software As Boolean
    Dim contractbool As Boolean
    ''' <summary>
    ''' Ring length for myDatbase: Dptr and the display pointer in Timer1_Tick wrap to 0 on reaching
    ''' 20, so the ring uses slots 0 to 19.
    ''' </summary>
    Const datRange = 20
    ''' <summary>
    ''' Folder for tagLog.txt, validTag.txt and the OldTagLog.txt and OldValidTag.txt backups;
    ''' whether it exists decides if Form1_Load offers the agreement or loads the logs.
    ''' </summary>
    Dim logPath As String = "C:\ID-Innovations Demo\tag logs"

    ''' <summary>
    ''' Recent entries as "TAG : date time" strings, written at Dptr by Timer1_Tick and at slots 18
    ''' down to 9 by fillTagLog.
    ''' </summary>
    Dim myDatbase(datRange) As String
    ''' <summary>
    ''' Whole text of tagLog.txt; every new entry is appended here with CRLF and then the entire
    ''' string is written over the file.
    ''' </summary>
    Dim globalEntryLog As String
    ''' <summary>
    ''' Allowed tags, each followed by a colon, e.g. "0123456789:ABCDEF0123:"; doListBox splits it
    ''' and Button1_Click and Button2_Click rebuild it.
    ''' </summary>
    Dim globalValidTagList As String
    ''' <summary>
    ''' Text after the last space stays here between Timer1 ticks, so a token split across two reads
    ''' is joined before it is parsed.
    ''' </summary>
    Dim GlobalRx As String 'global serial monitor incomming string.
    Dim nline As String
    Dim infoMessage As String
    ''' <summary>
    ''' Port name last opened; Timer4_Tick reopens this name after a failed keepalive.
    ''' </summary>
    Dim myCOMM As String
    ''' <summary>
    ''' Timer2 ticks left for the relay label; Timer1_Tick sets it to 10 when an allowed tag
    ''' arrives.
    ''' </summary>
    Dim StrikerOnPeriod As Integer
    ''' <summary>
    ''' Timer3 ticks before Label7's message is cleared; the error paths set it to 10.
    ''' </summary>
    Dim tim3Cnt As Integer
    Dim eulaText As String
    ''' <summary>
    ''' Tim5cntr counts Timer5 ticks before the automatic connect; Form1_Load sets it to 2.
    ''' </summary>
    Dim formHt, formW, textbox2H, textbox2W, textbox2LocH, textbox2LocV, Tim5cntr As Integer
    Dim textbox2Vis, textbox2En, dorEntButEn, lbl1Vis As Boolean
    ''' <summary>
    ''' Next myDatbase slot Timer1_Tick fills; fillTagLog leaves it at 19 so new entries follow the
    ''' ten it loaded.
    ''' </summary>
    Dim Dptr As Integer = 0
    Dim thread As Threading.Thread

    ''' <summary>
    ''' Lists the system's serial port names in PortCombo and opens the list for the user; with no
    ''' port found it warns and returns the form to its start-up state.
    ''' </summary>
    Private Sub scanPortBut_Click(sender As Object, e As EventArgs) Handles scanPortBut.Click
        PortCombo.Items.Clear()
        Dim sPortNames As Array = System.IO.Ports.SerialPort.GetPortNames()
        PortCombo.Items.AddRange(sPortNames)
        Dim ip As Integer
        ip = PortCombo.Items.Count()
        ip = ip - 1
        Try
            ' Preselects the last listed port. With none listed, Items(-1) throws.
            PortCombo.SelectedItem = PortCombo.Items(ip)
        Catch ex As Exception
            MessageBox.Show("com port not detected", "warning!!!", MessageBoxButtons.OK)
            PortCombo.Text = ""
            PortCombo.Items.Clear()
            ' Form1_Load restores the start-up buttons and timers, which also restarts Timer5's
            ' countdown to the automatic connect unless Form1_Load hits a file error.
            Form1_Load(Me, e)
        End Try

        ' Opening the list lets the user confirm or change the preselected port before pressing
        ' Connect.
        PortCombo.DroppedDown = True

        ConnectButton.Enabled = True


    End Sub
    ''' <summary>
    ''' The button's text doubles as its state: "Connect" runs the open sequence and returns through
    ''' Exit Sub, while "DisConnect", or a failed open that falls out of the Catch, runs the reset
    ''' block after the If.
    ''' </summary>
    Private Sub conBut_Click(sender As Object, e As EventArgs) Handles ConnectButton.Click
        If (ConnectButton.Text = "Connect") Then
            ' An unselected combo gives Nothing, which VB compares equal to "", so this test also
            ' stops a press with no port chosen.
            If (PortCombo.SelectedItem = "") Then
                MsgBox("You must first scan and select a port.")
                Exit Sub
            End If
            Try
                ' SerialPort refuses a new PortName while open, so the port is closed before the
                ' name is set.
                SerialPort1.Close()
                SerialPort1.BaudRate = 9600
                SerialPort1.PortName = CStr(PortCombo.SelectedItem)
                myCOMM = SerialPort1.PortName
                SerialPort1.Open()
                ' Discards whatever the device sent before this point so it never reaches
                ' GlobalRx.
                SerialPort1.ReadExisting()
                Timer1.Start()
                ConnectButton.Text = "DisConnect"
                scanPortBut.Enabled = False
                PortCombo.Enabled = False
                PortCombo.Visible = False
                ' Sends "C", then "f" a second later, the same commands connectToArduino uses;
                ' unlike that method this path doesn't wait for "g" or "w", and the reply is
                ' discarded.
                SerialPort1.Write("C")
                Threading.Thread.Sleep(1000)
                SerialPort1.Write("f")
                SerialPort1.ReadExisting()

                Label9.Text = "Serial Connected"
                ' Timer4 now sends the "f" keepalive on each tick and handles a lost link.
                Timer4.Enabled = True
                Exit Sub
            Catch ex As Exception
                MsgBox("Timeout! Port not valid port")
            End Try
        End If

        ' Disconnected state, shared by the DisConnect press and a failed open: timers stopped,
        ' port closed, port list usable again.
        scanPortBut.Enabled = True
        DoorEntBut.Enabled = False
        Timer1.Stop()
        Timer4.Stop()
        ConnectButton.Text = "Connect"
        SerialPort1.Close()
        nline = vbCrLf
        PortCombo.Enabled = True
        PortCombo.Visible = True
        Label9.Text = "Serial not connected!"
    End Sub

    ''' <summary>
    ''' Declining the agreement: setUp hides TextBox2, the No button, ListBox1 and Label9, and
    ''' leaves Agree shown and enabled so the user can still accept.
    ''' </summary>
    Private Sub NoBtn_Click(sender As Object, e As EventArgs) Handles NoBtn.Click
        setUp(375, 517, 100, 100, 5, 12, 0, 0, 0, 0, 0, 0, 1, 1, 0, 0)
        Label8.Visible = True
        Label3.Visible = True
    End Sub


    ''' <summary>
    ''' Accepting the agreement: after two confirmations it creates the log folder with empty
    ''' tagLog.txt and validTag.txt, closes the link and reruns Form1_Load, which then finds the
    ''' folder and loads those files.
    ''' </summary>
    Private Sub YesBtn_Click(sender As Object, e As EventArgs) Handles AgreeButton.Click
        If (MsgBox("I will need To create a folders with files at  " + logPath + " -  Is that OK?", MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "  ") = MsgBoxResult.Yes) Then

            If (MsgBox("Are you sure", MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "WARNING") = MsgBoxResult.Yes) Then
                ' Files are created only with the folder; if the folder already exists nothing is
                ' written here and Form1_Load creates any file that is missing.
                If (Not Directory.Exists(logPath)) Then
                    Directory.CreateDirectory(logPath)
                    ' Dispose closes the stream File.Create returns, so the later ReadAllText and
                    ' WriteAllText calls can open the file.
                    File.Create(logPath + "\tagLog.txt").Dispose()
                    File.Create(logPath + "\validTag.txt").Dispose()
                    DoorEntBut.Text = "Tag Entry logger working!"
                    globalEntryLog = ""
                    globalValidTagList = ""
                    DoorEntBut.Enabled = False
                End If
            Else
                ' A No to the second question gives the compact 480-high layout with Agree still
                ' shown; a No to the first question, below, hides Agree as well.
                setUp(375, 480, 100, 100, 5, 12, 0, 0, 0, 0, 0, 0, 1, 1, 0, 0)
                Exit Sub
            End If
        Else
            setUp(375, 480, 100, 100, 5, 12, 0, 0, 0, 0, 0, 0, 1, 0, 0, 0)
            Exit Sub
        End If

        ListBox1.Enabled = True
        DoorEntBut.Enabled = False
        Timer1.Stop()

        ' The link is closed before Form1_Load, whose Timer5 countdown then reconnects through
        ' connectToArduino.
        If SerialPort1.IsOpen Then
            SerialPort1.Close()

        End If

        nline = vbCrLf


        Form1_Load(sender, e)

        Show()

    End Sub


    Private Sub NewTagTextBox_TextChanged(sender As Object, e As EventArgs) Handles NewTagTextBox.TextChanged

    End Sub

    ''' <summary>
    ''' Sets the start-up state; scanPortBut_Click and YesBtn_Click also call it to return to that
    ''' state.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        TextBox2.Enabled = False
        TextBox2.Visible = False
        TagTextBox.Text = "GarreRios IDxxxx/ID20-SQ 'Demo' " + vbCrLf + vbCrLf + "Arduino pin7 to IDxxxx pin9." + vbCrLf + "Relay driver to Arduino pin13" + vbCrLf + vbCrLf + "Have Fun!"
        TagTextBox.Font = New Font("Consolas", 14.25, FontStyle.Bold)

        Label5.ForeColor = Color.Red
        ConnectButton.Text = "Connect"
        ConnectButton.Enabled = False
        DoorEntBut.Enabled = False
        scanPortBut.Enabled = True
        ' Timer2 drives the relay label from StrikerOnPeriod.
        Timer2.Enabled = True
        Timer4.Enabled = False
        Tim5cntr = 2


        ' Start-up layout: TextBox2, No, Agree and ListBox1 hidden, Label9 shown.
        setUp(375, 517, 100, 100, 10, 10, False, False, False, False, 0, 0, 0, 0, 0, 1)

        ' No folder yet: the agreement button is enabled so the user can read and accept it.
        ' Timer1_Tick writes to disk only once the folder exists, but Timer5 still starts the
        ' automatic connect.
        If (Not Directory.Exists(logPath)) Then

            DoorEntBut.Enabled = True
            Timer5.Enabled = True
        Else


            DoorEntBut.Visible = False
            Try
                If (Not File.Exists(logPath + "\tagLog.txt")) Then
                    File.Create(logPath + "\tagLog.txt").Dispose()
                End If
                ' fillTagLog parses globalEntryLog rather than the file, so the read has to come
                ' first.
                globalEntryLog = System.IO.File.ReadAllText(logPath + "\tagLog.txt")
                fillTagLog()


                If (Not File.Exists(logPath + "\validTag.txt")) Then
                    File.Create(logPath + "\validTag.txt").Dispose()
                End If
                globalValidTagList = System.IO.File.ReadAllText(logPath + "\validTag.txt")
                doListBox()

                DoorEntBut.Text = "Tag Entry logger working!"
                DoorEntBut.Enabled = False
                ' Larger layout with ListBox1 and Label9 shown, used once both files are loaded.
                setUp(510, 520, 100, 100, 10, 10, False, False, False, False, 0, 0, 0, 0, 1, 1)

            Catch ex As Exception
                MsgBox("I cannot start the auto log because there has been a file error")
                ' Exit Sub skips the Timer5 start below, so after a file error only Scan Ports and
                ' Connect can open the link.
                setUp(375, 480, 100, 100, 5, 12, 0, 0, 0, 0, 0, 0, 0, 0, 0, 1)
                Exit Sub
            End Try

            Timer5.Enabled = True
            ListBox1.Enabled = True
            Button2.Enabled = True
            Button1.Enabled = True
            NewTagTextBox.Enabled = True


        End If

    End Sub 'Form1_load

    ''' <summary>
    ''' Adds each colon-terminated piece of globalValidTagList to ListBox1, e.g.
    ''' "0123456789:ABCDEF0123:" gives two items; text after the last colon is dropped, and an empty
    ''' list adds nothing.
    ''' </summary>
    Sub doListBox()
        Dim lclvalidTagListStr As String = globalValidTagList
        Dim ps As Integer
        Dim thisEntry As String
        While (InStr(lclvalidTagListStr, ":") > 0)
            ps = InStr(lclvalidTagListStr, ":")
            thisEntry = Mid(lclvalidTagListStr, 1, ps - 1)
            ' Mid from ps + 1 with the remaining length keeps everything after the colon; the loop
            ' ends once no colon is left.
            lclvalidTagListStr = Mid(lclvalidTagListStr, ps + 1, Len(lclvalidTagListStr) - ps)

            'Validating the validTagList file integrity
            If (Len(thisEntry) <> 10) Then
                ' A piece of any other length is still listed. Each such piece repeats the message
                ' and rewrites OldValidTag.txt with the whole current list, and a failed backup is
                ' ignored.
                MsgBox("Warning! Your validTag file appears to have been corrupted. I am backing it up as OldValidTag.txt - BUT I will CONTINUE to use your current 'validTag.txt' file as-is. Please check your vailid tag display and add or subtract valid tags as necessary. I will continue to raise this message until the issue is resolved.")
                Try
                    If (Not File.Exists(logPath + "\OldValidTag.txt")) Then
                        File.Create(logPath + "\OldValidTag.txt").Dispose()
                    End If
                    File.WriteAllText(logPath + "\OldValidTag.txt", globalValidTagList)
                Catch ex As Exception
                End Try
            End If

            ListBox1.Items.Add(thisEntry)

        End While

    End Sub

    ''' <summary>
    ''' Parses globalEntryLog into myDatbase slots 18 down to 9 as fillTagLog does, but looks for a
    ''' further separator after storing an entry and trims with an explicit length. Len - 34 goes
    ''' negative whenever fewer than 34 characters remain, including an empty log, and Mid then
    ''' throws, so such input ends in the outer Catch, which shows a warning and empties
    ''' globalEntryLog.
    ''' </summary>
    Function fillTagLog2()
        Dim lgStr, thisEntry As String
        Dim phead As Integer
        Dim r As String
        Dim entryLength As Integer
        Dim reverseLog As String = StrReverse(globalEntryLog) 'To make serch easier. must re-reverse each entry

        Try

            lgStr = vbCrLf
            For x = 18 To 9 Step -1
                Dptr = x

                'always serach from the end of ascending sort list
                If (Mid(reverseLog, 1, 2) <> vbLf & vbCr) Then
                    thisEntry = thisEntry

                End If

                r = Mid(reverseLog, 3, 32)

                reverseLog = Mid(reverseLog, 35, Len(reverseLog) - 34)
                r = StrReverse(r)
                entryLength = Len(r)
                If (entryLength <> 32) Then
                    TagTextBox.Text = "Warning - Log file corrupt. I will try to save the old log as 'OldTagLog.txt' and save new entries in 'tagLog.txt'"
                    Try
                        If (Not File.Exists(logPath + "\OldTagLog.txt")) Then
                            File.Create(logPath + "\OldTagLog.txt").Dispose()
                        End If
                        globalEntryLog = "The original 'taglog' file appears to be corrupted. I am backing" & vbCrLf & "it up HERE for you in case you need it and starting afresh." & vbCrLf & vbCrLf & globalEntryLog
                        File.WriteAllText(logPath + "\OldTagLog.txt", globalEntryLog)
                        globalEntryLog = ""
                    Catch ex As Exception
                        entryLength = entryLength
                    End Try

                    Exit Function

                End If
                myDatbase(x) = r
                lgStr = r & lgStr
                lgStr = vbCrLf & lgStr
                phead = InStr(reverseLog, vbLf & vbCr)
                ' No LF CR left after the cut means the oldest entry has just been stored.
                If (phead < 1) Then Exit For


            Next
            ' On a normal finish Dptr is set to 19, so the next live entry follows the loaded
            ' ones.
            TagTextBox.Text = vbCrLf & lgStr
            Dptr = 19
        Catch ex As Exception
            TagTextBox.Text = "Warning - You have an unknown issue)"
            globalEntryLog = ""
        End Try

    End Function


    ''' <summary>
    ''' Shows up to the ten newest entries of globalEntryLog, oldest first, and copies them into
    ''' myDatbase. Each stored entry is 32 characters plus CRLF, so the reversed text starts with LF
    ''' CR and the newest entry's 32 reversed characters, and each step takes characters 3 to 34 and
    ''' drops the first 34. Example: a three-entry log fills slots 18, 17 and 16, newest in 18, and
    ''' the fourth pass finds no LF CR and leaves the loop.
    ''' </summary>
    Function fillTagLog()
        Dim lgStr, thisEntry As String
        Dim phead As Integer
        Dim r As String
        Dim entryLength As Integer
        Dim reverseLog As String = StrReverse(globalEntryLog) 'To make serch easier. must re-reverse each entry

        Try

            lgStr = vbCrLf
            ' At most ten slots, newest in 18; with Dptr then at 19, Timer1_Tick's window of slots
            ' 9 to 19 shows them in order followed by the new entry.
            For x = 18 To 9 Step -1
                Dptr = x

                ' No further LF CR means the oldest entry has been read, or the log is empty.
                phead = InStr(reverseLog, vbLf & vbCr)
                If (phead < 1) Then Exit For

                'always serach from the end of ascending sort list
                If (Mid(reverseLog, 1, 2) <> vbLf & vbCr) Then
                    thisEntry = thisEntry

                End If

                ' For a well-formed log the previous 34-character cut leaves reverseLog starting
                ' at a separator, so characters 3 to 34 are exactly one entry.
                r = Mid(reverseLog, 3, 32)

                reverseLog = Mid(reverseLog, 35)
                r = StrReverse(r)
                entryLength = Len(r)
                ' Timer1_Tick writes the date and time in the invariant culture, always 19
                ' characters. Any slice of another length counts as corruption: the whole log is
                ' copied to OldTagLog.txt under a header, and globalEntryLog is emptied so the
                ' next write to tagLog.txt starts fresh. Dptr stays at the slot reached so far.
                If (entryLength <> 32) Then
                    TagTextBox.Text = "Warning - Log file corrupt. I will try to save the old log as 'OldTagLog.txt' and save new entries in 'tagLog.txt'"
                    Try
                        If (Not File.Exists(logPath + "\OldTagLog.txt")) Then
                            File.Create(logPath + "\OldTagLog.txt").Dispose()
                        End If
                        globalEntryLog = "The original 'taglog' file appears to be corrupted. I am backing" & vbCrLf & "it up HERE for you in case you need it and starting afresh." & vbCrLf & vbCrLf & globalEntryLog
                        File.WriteAllText(logPath + "\OldTagLog.txt", globalEntryLog)
                        globalEntryLog = ""
                    Catch ex As Exception
                        entryLength = entryLength
                    End Try

                    Exit Function

                End If
                myDatbase(x) = r
                ' Each entry read is older than the last, so prepending keeps the text in file
                ' order with the oldest at the top.
                lgStr = r & lgStr
                lgStr = vbCrLf & lgStr


            Next
            TagTextBox.Text = lgStr & vbCrLf

            Dptr = 19
        Catch ex As Exception

            ' Any other exception empties globalEntryLog, so the next write from Timer1_Tick
            ' replaces tagLog.txt with new entries only.
            globalEntryLog = ""
        End Try

    End Function

    ''' <summary>
    ''' Keepalive: writes "f" on each tick. A failed write means the port is gone, and the handler
    ''' then tries once per tick to reopen myCOMM and repeat the "g", "C", "w" handshake.
    ''' </summary>
    Private Sub Timer4_Tick(sender As Object, e As EventArgs) Handles Timer4.Tick
        ' Static, so it keeps its value between ticks; toggling it shows the warning text only on
        ' alternate failed ticks.
        Static flsh As Boolean
        Dim i As Integer
        Dim readRx As String

        Try

            i = 200
            SerialPort1.Write("f")


        Catch ex As Exception
            GoTo connectError
        End Try
        Exit Sub
connectError:
        flsh = Not flsh
        If (flsh = True) Then
            Label7.Text = "Connection Problem - Trying to Re-connect!"
        End If
        ' Refresh paints now, because the Sleep calls below block the UI thread and no normal
        ' repaint happens until the handler returns.
        Label7.Refresh()

        Label9.Visible = False
        Label9.Refresh()

        Threading.Thread.Sleep(1000)
        ' Any failure while reopening is swallowed; the next tick's write fails again and repeats
        ' this path.
        Try

            Label7.Text = ""
            Label7.Refresh()
            ' Closing first drops the faulted handle and allows PortName to be set before the port
            ' is opened again.
            SerialPort1.Close()
            SerialPort1.PortName = myCOMM
            Threading.Thread.Sleep(100)
            SerialPort1.Open()

            Threading.Thread.Sleep(1000)
            readRx = SerialPort1.ReadExisting()

            ' A "g" shows the device is alive; "C" then asks for "w", polled up to 101 times 55 ms
            ' apart, about 5.5 s, before Label9 is shown again.
            If InStr(readRx, "g", CompareMethod.Binary) > 0 Then
                SerialPort1.Write("C")
                Threading.Thread.Sleep(100)
                readRx = SerialPort1.ReadExisting()
                For i = 0 To 100
                    If InStr(readRx, "w", CompareMethod.Binary) > 0 Then
                        Label7.Text = "Re-Connected!"
                        Label7.Refresh()
                        Threading.Thread.Sleep(1000)
                        Label9.Visible = True
                        readRx = SerialPort1.ReadExisting()
                        Exit For
                    End If
                    Threading.Thread.Sleep(55)
                    readRx = SerialPort1.ReadExisting()
                Next
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub ToolTip1_Popup(sender As Object, e As PopupEventArgs) Handles ToolTip1.Popup

    End Sub


    ''' <summary>
    ''' Re-arms Timer5 with an interval of n milliseconds; Tim5cntr isn't reset, so once it is at 0
    ''' the next tick takes it to -1 and connects at once.
    ''' </summary>
    Sub delay(n)
        Timer5.Enabled = True
        Timer5.Interval = n
    End Sub

    Private Sub Label5_Click(sender As Object, e As EventArgs) Handles Label5.Click

    End Sub

    ''' <summary>
    ''' Counts Tim5cntr down and, when it reaches zero, runs connectToArduino once and switches
    ''' itself off; with Form1_Load's value of 2 that happens on the second tick.
    ''' </summary>
    Private Sub Timer5_Tick(sender As Object, e As EventArgs) Handles Timer5.Tick
        Tim5cntr -= 1

        If (Tim5cntr <= 0) Then
            Tim5cntr = 0
            connectToArduino()
            Timer5.Enabled = False
        End If

    End Sub


    Private Sub TagTextBox_TextChanged(sender As Object, e As EventArgs) Handles TagTextBox.TextChanged

    End Sub

    ''' <summary>
    ''' Reads serial text into GlobalRx and turns each space-terminated token into one entry: its
    ''' first 10 characters, " : " and the current time. An allowed tag writes "1" to the device and
    ''' starts the relay label; each entry is appended to the log file and the last 11 ring slots
    ''' are redrawn.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick

        Dim relPtr As Integer
        Dim theDate As DateTime
        Dim thisEntry As String
        Dim ps As Integer
        Dim i As Integer

        If (SerialPort1.IsOpen = True) Then

            Try
                GlobalRx &= SerialPort1.ReadExisting()
            Catch ex As Exception
                ' A lost link: Timer4's next keepalive fails and re-connects.
                Exit Sub
            End Try

            ' Taken once per tick, so every token parsed in the same tick gets the same time.
            theDate = DateTime.Now

            ps = 0

            If (GlobalRx <> "") Then
                ' Strips every "g", the character the handshakes wait for, so it never becomes
                ' part of a tag.
                GlobalRx = Replace(GlobalRx, "g", "")
                ' Only text up to a space is parsed; anything after the last space waits in
                ' GlobalRx for the next tick.
                While InStr(GlobalRx, " ") > 0

                    ps = InStr(GlobalRx, vbNewLine)

                    ps = InStr(GlobalRx, " ")
                    thisEntry = Mid(GlobalRx, 1, 10)   '10 hex characters to ensure leading zeros shown
                    GlobalRx = Mid(GlobalRx, ps + 1, Len(GlobalRx) - ps)

                    ' A 10-character tag, " : " and the 19-character time make the 32 characters
                    ' that fillTagLog slices when the log is next loaded.
                    myDatbase(Dptr) = thisEntry & " : " & theDate.ToString(Globalization.CultureInfo.InvariantCulture)

                    ' Each listed copy of a matching tag writes "1" and keeps the relay label on
                    ' for 10 Timer2 ticks.
                    For Each item As Object In ListBox1.Items
                        If item = thisEntry Then
                            SerialPort1.Write("1")
                            StrikerOnPeriod = 10
                        End If
                    Next


                    If (Directory.Exists(logPath)) Then
                        DoorEntBut.Enabled = True

                        Try    'To catch a busy file and lock file
                            ' The whole log is rewritten from globalEntryLog. If the write fails
                            ' the entry stays in globalEntryLog and reaches the file with the next
                            ' successful write.
                            globalEntryLog &= myDatbase(Dptr) & vbCrLf
                            File.WriteAllText(logPath + "\tagLog.txt", globalEntryLog)

                        Catch ex As Exception
                            Label7.Text = "Problem logging Tag - File maybe busy."
                            System.Media.SystemSounds.Hand.Play()
                            tim3Cnt = 10
                        End Try

                    End If


                    TagTextBox.Text = ""
                    ' Shows 11 slots ending at the one just filled: Dptr = 3 gives relPtr -7 + 20
                    ' = 13, so slots 13 to 19 and then 0 to 3.
                    relPtr = Dptr - 10
                    If (relPtr < 0) Then relPtr = relPtr + datRange

                    For i = 0 To 10
                        TagTextBox.Text &= myDatbase(relPtr) & vbCrLf
                        relPtr += 1
                        If (relPtr = datRange) Then
                            relPtr = 0
                        End If
                    Next

                    Dptr += 1
                    If (Dptr = datRange) Then Dptr = 0

                End While

            End If
        End If
    End Sub

    Private Sub PortCombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PortCombo.SelectedIndexChanged

    End Sub

    Private Sub Label4_Click(sender As Object, e As EventArgs) Handles Label4.Click

    End Sub


    ''' <summary>
    ''' Adds the tag typed in NewTagTextBox to the allowed list after checking that it is 10 hex
    ''' characters and not already listed; each rejection beeps and clears the box, and success
    ''' plays the Hand sound.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        If (NewTagTextBox.Text = "") Then
            System.Media.SystemSounds.Beep.Play()

            Exit Sub
        End If

        Dim myStr As String
        ' Uppercasing first means lowercase input passes the Hex round trip below and matches the
        ' uppercase items already listed.
        myStr = NewTagTextBox.Text.ToUpper

        If (Len(myStr) <> 10) Then
            NewTagTextBox.Text = ""
            System.Media.SystemSounds.Beep.Play()

            Exit Sub
        End If


        Dim i As Integer
        Dim compStr As String
        Dim compHex As Integer

        'Validating that the input string is a valid hex tag
        Try
            ' Each character must parse in base 16 and print back unchanged through Hex, e.g. "A"
            ' gives 10 and then "A"; a character that fails to parse throws and reaches the Catch.
            For i = 1 To 10
                compStr = Mid(myStr, i, 1)
                compHex = System.Convert.ToInt32(compStr, 16)

                If (Hex(compHex) <> compStr) Then
                    System.Media.SystemSounds.Beep.Play()
                    NewTagTextBox.Text = ""
                    Exit Sub
                End If

            Next
        Catch ex As Exception
            System.Media.SystemSounds.Beep.Play()
            NewTagTextBox.Text = ""
            Exit Sub
        End Try


        For Each item As Object In ListBox1.Items

            If item = myStr Then
                System.Media.SystemSounds.Beep.Play()
                MsgBox("Repeated item!")
                NewTagTextBox.Text = ""
                Exit Sub
            End If
        Next

        System.Media.SystemSounds.Hand.Play()
        NewTagTextBox.Text = ""

        ListBox1.Items.Add(myStr)
        ' Appends in the colon-terminated form doListBox splits, then rewrites validTag.txt in
        ' full; if the write fails the tag is still active in ListBox1 for this session.
        globalValidTagList &= myStr & ":"

        Try ' to capture file busy
            File.WriteAllText(logPath + "\validTag.txt", globalValidTagList)

        Catch ex As Exception
            Label7.Text = "Problem updating Valid Tag info - File maybe busy."
            tim3Cnt = 10
        End Try
    End Sub

    Private Sub TextBox2_TextChanged(sender As Object, e As EventArgs) Handles TextBox2.TextChanged

    End Sub

    ''' <summary>
    ''' Clears Label7 once tim3Cnt runs down: a value of 10 keeps a message through nine ticks and
    ''' clears it on the tenth, while a message set without raising tim3Cnt goes on the next tick.
    ''' </summary>
    Private Sub Timer3_Tick(sender As Object, e As EventArgs) Handles Timer3.Tick

        If (tim3Cnt > 1) Then
            tim3Cnt -= 1
        Else
            Label7.Text = ""
        End If

        ' DoorEntBut_Click only fills eulaText and sets contractbool. This tick opens the large
        ' layout that shows the text, within a second at the 1000 ms interval.
        If (contractbool) Then
            ' Large layout: TextBox2 shown and enabled with eulaText, No and Agree shown and
            ' enabled, ListBox1 shown, Label9 hidden.
            setUp(690, 600, 663, 492, 5, 12, 1, 1, 0, 0, 1, 1, 1, 1, 1, 0)
            Label8.Visible = False
            Label3.Visible = False
            contractbool = False
        End If

    End Sub

    Private Sub Label2_Click(sender As Object, e As EventArgs) Handles Label2.Click

    End Sub

    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox1.SelectedIndexChanged

    End Sub

    Private Sub Label3_Click(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Removes the selected tag and rebuilds globalValidTagList from the items left rather than
    ''' editing the string, so after a successful write the file matches ListBox1.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        If (ListBox1.SelectedIndex < 0) Then
            System.Media.SystemSounds.Beep.Play()
            Exit Sub
        End If


        ListBox1.Items.Remove(ListBox1.SelectedItem)

        globalValidTagList = ""
        For Each item As Object In ListBox1.Items
            globalValidTagList &= item & ":"
        Next

        Try
            File.WriteAllText(logPath + "\validTag.txt", globalValidTagList)
            System.Media.SystemSounds.Hand.Play()


        Catch ex As Exception
            Label7.Text = "Problem updating Valid Tag info - File maybe busy."
            tim3Cnt = 10
            System.Media.SystemSounds.Beep.Play()

        End Try


    End Sub

    ''' <summary>
    ''' Shows the relay label while StrikerOnPeriod counts down by one per tick, then blanks it.
    ''' </summary>
    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick

        If (StrikerOnPeriod > 0) Then
            Label5.Text = "Relay" & vbCrLf & "Activated!"
            StrikerOnPeriod -= 1
            If (StrikerOnPeriod = 0) Then
            End If
        Else
            Label5.Text = ""
        End If

    End Sub

    Private Sub DoorEntBut_Click(sender As Object, e As EventArgs) Handles DoorEntBut.Click

        ' The first line assigns rather than appends, so each click rebuilds eulaText from
        ' scratch.
        eulaText = "Foreword.  This free 'demo' software is provided to show users how the ID12-LA module works and to provide 'food for thought only'." & vbCrLf
        eulaText += "Never run the app except as a demo and absolutely NEVER if failure or malfunction or power drop-out may cause loss of life, injury, " & vbCrLf
        eulaText += "financial loss, or consequential loss. That is just common sense. Stay smart and have fun. - George Oblalio - GarreRios -" & vbCrLf & vbCrLf & vbCrLf
        eulaText += "Terms for the GarreRios free demo software Product" & vbCrLf & vbCrLf

        eulaText += "IMPORTANT! Read carefully:" & vbCrLf & vbCrLf

        eulaText += "This End User License Agreement ('EULA') is a legal agreement between you as licensee and GARRERIOS " & vbCrLf
        eulaText += " ' or 'us' or 'we,' for software ('Product Software') of the GARRERIOS product ('Product'). By using the Product Software " & vbCrLf
        eulaText += "that is embedded on the Product, you agree to be bound by the terms of this EULA between you and us." & vbCrLf & vbCrLf

        eulaText += "THIS IS A LEGAL AGREEMENT. BY ACCESSING AND USING THE PRODUCT SOFTWARE, YOU ARE ACCEPTING AND " & vbCrLf
        eulaText += "AGREEING TO THIS EULA ON BEHALF OF YOURSELF OR THE ENTITY YOU REPRESENT IN CONNECTION WITH THE " & vbCrLf
        eulaText += "ACCESS. YOU REPRESENT AND WARRANT THAT YOU HAVE THE RIGHT, AUTHORITY, AND CAPACITY TO ACCEPT AND " & vbCrLf
        eulaText += "AGREE TO THIS EULA ON BEHALF OF YOURSELF OR THE ENTITY YOU REPRESENT. YOU REPRESENT THAT YOU ARE " & vbCrLf
        eulaText += "OF SUFFICIENT LEGAL AGE IN YOUR JURISDICTION OR RESIDENCE TO USE OR ACCESS THE PRODUCT SOFTWARE " & vbCrLf
        eulaText += "AND TO ENTER INTO THIS EULA. IF YOU DO NOT AGREE WITH ANY OF THE PROVISIONS OF THESE TERMS, YOU " & vbCrLf
        eulaText += "SHOULD IMMEDIATELY CEASE ACCESSING OR USING THE PRODUCT SOFTWARE." & vbCrLf

        eulaText += "AS DESCRIBED BELOW, SECTION 7 DESCRIBES IMPORTANT LIMITATIONS OF THE 'DEMO' PRODUCT SOFTWARE " & vbCrLf
        eulaText += "ESPECIALLY IN CONNECTION WITH LIFE, SAFETY AND CRITICAL USES. PLEASE READ THESE DISCLOSURES " & vbCrLf
        eulaText += "CAREFULLY, AS BY USING THE PRODUCT SOFTWARE YOU ARE ACKNOWLEDGING THEM AND ACCEPTING THEM." & vbCrLf & vbCrLf

        eulaText += "1. License" & vbCrLf
        eulaText += "Subject to the terms of this EULA, GarreRios grants to you a limited and nonexclusive license to execute or copy the object code" & vbCrLf
        eulaText += "in executable form only, solely for 'DEMONSTRATION' purposes only." & vbCrLf

        eulaText += "2. Restrictions" & vbCrLf
        eulaText += "The Product is provided free for 'demonstration purposes only'. You agree not to, and you will not permit others to:" & vbCrLf
        eulaText += "(a) commercially exploit the free 'DEMO' Product Software." & vbCrLf
        eulaText += "(b) copy or use the Product Software for any purpose other than as permitted in Section 1," & vbCrLf
        eulaText += "(c) use the Product Software on any device or computer other than the Product that you own or control," & vbCrLf
        eulaText += "(d) remove or alter any trademark, logo, copyright or other proprietary notices, legends, symbolsor labels in the Product Software, or" & vbCrLf
        eulaText += "(e) modify, make derivative works of, disassemble, reverse compile or reverse engineer any part of the Product Software." & vbCrLf & vbCrLf

        eulaText += "3. Ownership" & vbCrLf
        eulaText += "You do not acquire ownership of copyright, trade secrets or other intellectual property rights in any part of the Product Software by" & vbCrLf
        eulaText += "virtue of this EULA. The Product Software And other intellectual property rights therein are the exclusive property of GarreRios" & vbCrLf
        eulaText += "And the rights therein are the exclusive property of GarreRios . " & vbCrLf

        eulaText += "The Product Software (And all copies thereof) Is freely licensed to you, Not sold, under this EULA. There are no implied licenses in " & vbCrLf
        eulaText += "this EULA. " & vbCrLf

        eulaText += "4. Term And termination" & vbCrLf
        eulaText += "GarreRios may terminate this EULA at any time If you breach any term(s) Of this EULA. " & vbCrLf

        eulaText += "5. Warranty disclaimer" & vbCrLf
        eulaText += "NOTWITHSTANDING ANYTHING To THE CONTRARY And To THE MAXIMUM EXTENT PERMITTED BY LAW, " & vbCrLf
        eulaText += "GARRERIOS PROVIDES THE PRODUCT SOFTWARE 'AS-IS' AND EXCLUDES ALL WARRANTIES AND CONDITIONS, " & vbCrLf
        eulaText += "WHETHER EXPRESS, IMPLIED, OR STATUTORY, INCLUDING THE WARRANTIES OF MERCHANTABILITY, FITNESS FOR " & vbCrLf
        eulaText += "A PARTICULAR PURPOSE, RELIABILITY, TITLE, ACCURACY, MEETING YOUR OR ANY OTHER REQUIREMENTS AND" & vbCrLf
        eulaText += "NON-INFRINGEMENT OF THIRD-PARTY RIGHTS. GARRERIOS DOES NOT GUARANTEE ANY SPECIFIC RESULTS" & vbCrLf
        eulaText += "FROM THE USE OF THE PRODUCT SOFTWARE. GarreRios EXCLUDES ALL WARRANTIES THAT THE PRODUCT  " & vbCrLf
        eulaText += "SOFTWARE WILL BE UNINTERRUPTED, FREE OF VIRUSES OR OTHER HARMFUL CODE, TIMELY, SECURE, OR" & vbCrLf
        eulaText += "ERROR-FREE." & vbCrLf

        eulaText += "YOU AGREE TO USE ALL PRODUCT INFORMATION (AS DEFINED BELOW), THE PRODUCT SOFTWARE, AND THE " & vbCrLf
        eulaText += "PRODUCT AT YOUR OWN DISCRETION AND SOLE RISK. YOU WILL BE SOLELY RESPONSIBLE FOR (AND " & vbCrLf
        eulaText += "GARRERIOS EXCLUDES) ANY AND ALL CLAIMS, LOSS, LIABILITY, OR DAMAGES, AND COSTS INCURRED OR " & vbCrLf
        eulaText += "SUFFERED BY YOU INCLUDING WITHOUT LIMITATION TO YOUR ELECTRICAL SYSTEM, SOLAR ELECTRICITY SYSTEM," & vbCrLf
        eulaText += "HVAC SYSTEM, LIGHTING, PLUMBING, HOME, PRODUCT, OTHER PERIPHERALS CONNECTED DIRECTLY OF " & vbCrLf
        eulaText += "INDIRECTLY TO THE PRODUCT, COMPUTER, MOBILE DEVICE, AND ALL OTHER ITEMS AND PETS IN YOUR HOME, " & vbCrLf
        eulaText += "RESULTING FROM YOUR USE OR MISUSE OR INABILITY TO USE THE PRODUCT INFORMATION, PRODUCT SOFTWARE, " & vbCrLf
        eulaText += "OR PRODUCT." & vbCrLf

        eulaText += "NOTHING IN THIS EULA EXCLUDES, RESTRICTS OR MODIFIES ANY RIGHT OR REMEDY, OR ANY GUARANTEE, " & vbCrLf
        eulaText += "WARRANTY OR OTHER TERM IMPLIED OR IMPOSED BY LEGISLATION WHICH CANNOT BE LAWFULLY EXCLUDED OR " & vbCrLf
        eulaText += "LIMITED (EACH A NON-EXCLUDABLE TERM). SUCH LEGISLATION INCLUDES THE AUSTRALIAN CONSUMER LAW WHICH" & vbCrLf
        eulaText += "CONTAINS GUARANTEES THAT PROTECT THE PURCHASERS OF GOODS OR SERVICES IN CERTAIN CIRCUMSTANCES. " & vbCrLf

        eulaText += "SUBJECT TO GARRERIO'S OBLIGATIONS UNDER THE NON EXCLUDABLE TERMS AND TO THE FULLEST EXTENT" & vbCrLf
        eulaText += "PERMISSIBLE BY LAW, GARRERIOS EXPRESSLY DISCLAIMS ALL WARRANTIES OF ANY KIND WITH RESPECT " & vbCrLf
        eulaText += "TO THE PRODUCT SOFTWARE AND PRODUCT, WHETHER EXPRESS, IMPLIED, STATUTORY, OR ARISING OUT OF " & vbCrLf
        eulaText += "COURSE OF PERFORMANCE, COURSE OF DEALING OR USAGE OF TRADE, INCLUDING ANY WARRANTIES OF " & vbCrLf
        eulaText += "MERCHANTABILITY, FITNESS FOR A PARTICULAR PURPOSE, SATISFACTORY QUALITY, ACCURACY, TITLE OR " & vbCrLf
        eulaText += "NON-INFRINGEMENT." & vbCrLf & vbCrLf

        eulaText += "'6. Limitation of liability'" & vbCrLf
        eulaText += "SUBJECT TO THE OBLIGATIONS OF GARRERIOS UNDER THE NON-EXCLUDABLE TERMS AND TO THE FULLEST " & vbCrLf
        eulaText += "EXTENT PERMISSIBLE BY LAW, NEITHER GARRERIOS NOR GARRERIOS'S SUPPLIERS WILL BE LIABLE " & vbCrLf
        eulaText += "(WHETHER IN CONTRACT, NEGLIGENCE OR OTHERWISE) TO YOU OR ANY THIRD PARTY;" & vbCrLf
        eulaText += "(A) FOR ANY INDIRECT, CONSEQUENTIAL, EXEMPLARY, PUNITIVE, SPECIAL, OR INCIDENTAL DAMAGES, INCLUDING ANY " & vbCrLf
        eulaText += "DAMAGES (WHETHER DIRECT OR INDIRECT) FOR LOST DATA OR LOST REVENUE OR PROFITS, " & vbCrLf
        eulaText += "ARISING FROM OR RELATING TO THE PRODUCTS OR PRODUCT SOFTWARE, EVEN IF GARRERIOS KNEW OR SHOULD" & vbCrLf
        eulaText += "HAVE KNOWN OF THE POSSIBILITY OF SUCH DAMAGES,) OR" & vbCrLf
        eulaText += "(B) FOR ANY INDIRECT, CONSEQUENTIAL, EXEMPLARY, PUNITIVE, SPECIAL, OR INCIDENTAL DAMAGES, INCLUDING ANY " & vbCrLf
        eulaText += "DAMAGES(WHETHER DIRECT Or INDIRECT) In Each Case, ARISING OUT Of THE USE Or INABILITY To USE THE PRODUCT" & vbCrLf
        eulaText += "SOFTWARE Or PRODUCT, EVEN If GARRERIOS HAS BEEN ADVISED Of THE POSSIBILITY Of SUCH DAMAGES Or If " & vbCrLf
        eulaText += "SUCH DAMAGES ARE FORESEEABLE. SUBJECT To THE OBLIGATIONS Of GARRERIOS UNDER THE NON-EXCLUDABLE " & vbCrLf
        eulaText += "TERMS And To THE FULLEST EXTENT PERMISSIBLE BY LAW, In NO Event WILL GARRERIOS'S LIABILITY FOR ALL" & vbCrLf
        eulaText += "DAMAGES EXCEED THE AMOUNT ACTUALLY PAID BY YOU TO GARRERIOS Or GARRERIOS'S AUTHORIZED " & vbCrLf
        eulaText += "RESELLER FOR THE PRODUCT SOFTWARE. THIS LIMITATION Is CUMULATIVE And WILL Not BE INCREASED BY THE " & vbCrLf
        eulaText += "EXISTENCE OF MORE THAN ONE INCIDENT Or CLAIM. GARRERIOS DISCLAIMS ALL LIABILITY OF ANY KIND OF ID" & vbCrLf
        eulaText += "INNOVATIONS." & vbCrLf & vbCrLf

        eulaText += "7. Indemnity" & vbCrLf
        eulaText += "YOU INDEMNIFY, DEFEND AND HOLD HARMLESS GARRERIOS ITS ASSOCIATED AND RELATED ENTITIES, AGENTS, " & vbCrLf
        eulaText += "EMPLOYEES, OFFICEHOLDERS And/Or SUPPLIERS IN RESPECT OF ALL ACTIONS, CLAIMS,PROCEEDINGS,DEMANDS, " & vbCrLf
        eulaText += "LIABILITIES, LOSSES, DAMAGES, EXPENSES And COSTS INCLUDING LEGAL FEES On A FULL INDEMNITY BASIS, IN " & vbCrLf
        eulaText += "CONNECTION WITH ANY OF THE FOLLOWING:" & vbCrLf
        eulaText += "     a. any breach of this EULA by you;" & vbCrLf
        eulaText += "     b. your negligent acts Or omissions; Or" & vbCrLf
        eulaText += "     c. your use of the Product Software Or Product, including any third-party claims made in " & vbCrLf
        eulaText += "        connection with, Or arising out of, your use of the Product Software Or Product." & vbCrLf & vbCrLf

        eulaText += "8. Limitations Of product software" & vbCrLf
        eulaText += "You acknowledge that the Products And Product Software are for demonstration only And Not certified For emergency response." & vbCrLf
        eulaText += "All Product Information Is provided 'as is' and 'as available'. We cannot guarantee that it is correct or up to date.  " & vbCrLf & vbCrLf

        eulaText += "9. Export compliance" & vbCrLf
        eulaText += "The Product Software And related technology may be subject To export Or import regulations in other countries. You agree To strictly" & vbCrLf
        eulaText += "comply With all such laws And regulations And acknowledge that you have the responsibility To obtain authorization To export, Or " & vbCrLf
        eulaText += "import the Product Software And related technology, As may be required. You will indemnify And hold GARRERIOS harmless from " & vbCrLf
        eulaText += "all claims, losses, liabilities, damages, fines, penalties, costs And expenses (including attorney's fees) arising from or" & vbCrLf
        eulaText += "relating breach by you of your obligations under this section." & vbCrLf & vbCrLf

        eulaText += "10. Entire agreement" & vbCrLf
        eulaText += "This EULA constitutes the entire Contract between you and GarreRios, unless otherwise epressly agreed to in writing by ID" & vbCrLf
        eulaText += "INNOVATIONS." & vbCrLf & vbCrLf

        eulaText += "11. Severability" & vbCrLf
        eulaText += "In the event that a term of the EULA is declared or found to be illegal by any court, such term shall be read down, and should the term" & vbCrLf
        eulaText += "Not be able To be read down, Void With respect To the jurisdiction Of that court Or tribunal And all the remaining terms Of the EULA" & vbCrLf
        eulaText += "shall remain In force And correct." & vbCrLf & vbCrLf

        eulaText += "12. Jurisdiction And applicable law" & vbCrLf
        eulaText += "This Agreement Is governed by And construed In accordance With the laws Of the State Of Western Autralia, Australia." & "If a dispute " & vbCrLf
        eulaText += "arises From this EULA, you agree To submit To the non-exclusive jurisdiction Of the courts Of Western Autralia, Australia." & vbCrLf & vbCrLf
        contractbool = True

    End Sub
    ''' <summary>
    ''' Applies a form layout in one call: form size, TextBox2's size, position, visibility and
    ''' enabled state, and the shown and enabled state of NoBtn, AgreeButton, ListBox1, Label1 and
    ''' Label9. The parameters are untyped, so callers pass 0 and 1 or False and True and VB
    ''' converts them on assignment. Parameter names such as formW and formHt match fields of the
    ''' class and hide them, so those fields are not written here.
    ''' </summary>
    Function setUp(formW, formht, textbox2w, textbox2h, textbox2Locw, textbox2Loch, textbox2Vis, textbox2En, dorEntButEn, lbl1Vis, noBtnEn, noBtnVis, yesBtnEn, yesBtnVis, listbox1vis, lbl9vis)

        ' Size is the form's own size, width first, then height.
        Size = New System.Drawing.Size(formW, formht)

        TextBox2.Size = New System.Drawing.Size(textbox2w, textbox2h)
        TextBox2.Enabled = textbox2En
        TextBox2.Location = New System.Drawing.Point(textbox2Locw, textbox2Loch)
        TextBox2.Visible = textbox2Vis
        NoBtn.Enabled = noBtnEn
        NoBtn.Visible = noBtnVis
        AgreeButton.Enabled = yesBtnEn
        AgreeButton.Visible = yesBtnVis
        ListBox1.Visible = listbox1vis
        ' TextBox2 is always reloaded with eulaText, so it stays empty until DoorEntBut_Click has
        ' filled it.
        TextBox2.Text = eulaText
        Label1.Visible = lbl1Vis
        Label9.Visible = lbl9vis

    End Function 'SetUp
    ''' <summary>
    ''' Automatic connect: puts the UI into the disconnected state, asks WMI for the serial ports
    ''' and takes the first whose name contains "Arduino", opens the COM port named in its brackets,
    ''' waits for "g", sends "C" and waits for "w". Each wait sleeps on the UI thread, so the form
    ''' doesn't respond until the method returns.
    ''' </summary>
    Function connectToArduino()
        Dim isConnected As Boolean = False
        Dim myArduinoPort As String

        Dim readRx As String

        scanPortBut.Enabled = True
        Timer1.Stop()
        Timer4.Stop()
        ConnectButton.Text = "Connect"
        SerialPort1.Close()
        nline = vbCrLf
        PortCombo.Enabled = True
        PortCombo.Visible = True
        Label9.Text = "Serial not connected!"

        SerialPort1.Close()

        Label9.Text = "Searching for Arduino - Please Wait"
        Threading.Thread.Sleep(100)

        Try

            ' Each port name is shown for half a second while searching; when no name matches,
            ' myArduinoPort keeps the last one read.
            Using searcher As New System.Management.ManagementObjectSearcher("root\cimv2", "SELECT * FROM Win32_SerialPort"), serialPorts = searcher.Get()
                For Each queryObj As System.Management.ManagementObject In serialPorts
                    myArduinoPort = queryObj("Name")

                    Label9.Text = "Found " + myArduinoPort

                    Label9.Refresh()
                    Threading.Thread.Sleep(500)

                    If queryObj("Name").contains("Arduino") Then
                        isConnected = True
                        Exit For
                    End If

                Next
            End Using

        Catch e As System.Management.ManagementException
            ' Do Nothing
        End Try

        ' Without a match the user is left with the manual Scan Ports and Connect path.
        If Not isConnected Then
            Label9.Text = "Cannot find 'Arduino' - Use 'Scan Ports'/ 'Connect'"
            Exit Function
        End If

        Dim phead As Integer
        Dim i As Integer

        ' Takes the text between "(" and the final ")": for "Arduino Uno (COM3)", "(COM" is at 13
        ' and Mid(name, 14, 18 - 13 - 1) gives "COM3".
        phead = InStr(myArduinoPort, "(COM")
        SerialPort1.PortName = Mid(myArduinoPort, phead + 1, Len(myArduinoPort) - phead - 1)
        ' myCOMM is the port Timer4 reopens after a lost connection; the Connect button sets it too.
        myCOMM = SerialPort1.PortName

        Try
            SerialPort1.Open()
        Catch ex As Exception

            Label9.Text = "Cannot open '" & myArduinoPort
            GoTo AllDone

        End Try

        ' Polls up to 100 times 55 ms apart, about 5.5 s, for the "g" the device sends; phead
        ' keeps the last result for the check after the loop.
        For i = 1 To 100
            readRx = SerialPort1.ReadExisting()
            phead = InStr(readRx, "g", CompareMethod.Binary)
            If (phead > 0) Then Exit For
            Threading.Thread.Sleep(55)
        Next
        If (phead < 1) Then

            Label9.Text = "Arduino not Responding Failure"
            SerialPort1.Close()
            Exit Function

        End If


        SerialPort1.Write("C") 'asking the Arduino to send me a rx1 string to let me know it is connected and Tx'ing
        ' Timer4 and Timer1 are started here but cannot tick until this method returns, since they
        ' run on the UI thread, so the reads in the loop below take the reply before Timer1 sees
        ' it.
        Timer4.Enabled = True
        ' Clearing GlobalRx keeps leftover text from an earlier session out of the tag parser.
        GlobalRx = ""
        Timer1.Start()

        ConnectButton.Text = "DisConnect"
        scanPortBut.Enabled = False
        PortCombo.Enabled = False
        PortCombo.Visible = False

        ConnectButton.Enabled = True

        GlobalRx = ""

        ' Waits up to 101 polls, about 5.5 s, for "w"; on success it sends "f" twice, discards the
        ' 200 ms reply in between and jumps to AllDone.
        For i = 0 To 100
            readRx = SerialPort1.ReadExisting()

            If InStr(readRx, "w", CompareMethod.Binary) > 0 Then
                Label9.Text = "Connected to " & myArduinoPort
                TagTextBox.Text &= vbCrLf

                SerialPort1.Write("f")

                Threading.Thread.Sleep(200)
                SerialPort1.ReadExisting()
                'wait for startup Tx

                Timer4.Enabled = True
                SerialPort1.Write("f")
                GoTo AllDone

            End If
            Threading.Thread.Sleep(55)
        Next

        ' On timeout Timer4 is switched off so no keepalive runs; Timer1 and the open port stay as
        ' they were set above.
        Label9.Text = "Cannot connect to 'Arduino' - Use 'Scan Ports' then 'Connect'"
        Timer4.Enabled = False

AllDone:
        Exit Function


    End Function

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs)

    End Sub

End Class
