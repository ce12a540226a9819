' The virtual serial cable: a pair of pseudo-terminals from socat, the program's end linked as
' /dev/ttyACM0. The test plays the board on the far end.
Public Class Cable
    Public Const ProgramEnd = "/dev/ttyACM0"
    Private ReadOnly boardEnd As String = Path.Combine(Path.GetTempPath(), "board-" & Path.GetRandomFileName())
    Private ReadOnly receivedText As New Text.StringBuilder()
    Private socat As Process
    Private board As SerialPort
    ''' <summary>When set, the board sends "g" until it gets "C", then answers "w".</summary>
    Private answering As Boolean

    Public ReadOnly Property Received As String
        Get
            SyncLock receivedText
                Return receivedText.ToString()
            End SyncLock
        End Get
    End Property

    Public Sub Lay(Optional answering As Boolean = False)
        Me.answering = answering
        socat = Process.Start(New ProcessStartInfo("socat", "pty,raw,echo=0,link=" & ProgramEnd & " pty,raw,echo=0,link=" & boardEnd) With {.UseShellExecute = False})
        Dim watch = Stopwatch.StartNew()
        While Not (File.Exists(boardEnd) AndAlso File.Exists(ProgramEnd)) AndAlso watch.ElapsedMilliseconds < 5000
            Thread.Sleep(20)
        End While
        board = New SerialPort(boardEnd, 9600)
        board.Open()
        Dim reader As New Thread(AddressOf Listen) With {.IsBackground = True}
        reader.Start(board)
    End Sub

    Public Sub Send(text As String)
        board.Write(text)
    End Sub

    ''' <summary>Stops the board and the cable, as when the board's USB lead is pulled.</summary>
    Public Sub Cut()
        If socat Is Nothing Then Return
        board.Close()
        socat.Kill()
        socat.WaitForExit()
        socat = Nothing
        File.Delete(boardEnd)
        File.Delete(ProgramEnd)
    End Sub

    Private Sub Listen(port As SerialPort)
        Dim connected = False
        Try
            While port.IsOpen
                Dim text = port.ReadExisting()
                SyncLock receivedText
                    receivedText.Append(text)
                End SyncLock
                If answering AndAlso text.Contains("C") Then
                    port.Write("w")
                    connected = True
                ElseIf answering AndAlso Not connected Then
                    port.Write("g")
                End If
                Thread.Sleep(50)
            End While
        Catch ex As Exception When Not port.IsOpen
        End Try
    End Sub
End Class
