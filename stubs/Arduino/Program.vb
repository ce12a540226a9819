' Stand-in for the Arduino that carries the ID-12LA RFID reader and the relay driver on pin 13.
' It plays the board on its end of the virtual serial cable (9600 baud), as MainForm.vb speaks
' to it: "g" (ready) about every half second until "C" comes, answered with "w"; "f" is the
' keepalive, and none for about two seconds counts as disconnected, so "g" is sent again; "1"
' pulses the relay. Each line typed on standard input is a tag ID, sent as its hex digits and a
' space, as the reader's tag reaches the program.
Module Program
    Private ReadOnly port As New SerialPort()

    Sub Main(args As String())
        port.PortName = args(0)
        port.BaudRate = 9600
        port.Open()
        Console.WriteLine("Board on " & args(0) & ". Type a tag ID (10 hex digits) and Enter to read a tag.")
        Dim tagReader As New Thread(AddressOf ReadTags) With {.IsBackground = True}
        tagReader.Start()

        Dim connected = False
        Dim lastKeepalive = DateTime.Now
        Dim lastReady = DateTime.MinValue
        Do
            For Each received In port.ReadExisting()
                Select Case received
                    Case "C"c
                        port.Write("w")
                        connected = True
                        lastKeepalive = DateTime.Now
                        Console.WriteLine("received C: connected, sent w")
                    Case "f"c
                        ' Sent every 100 ms while connected, so it is not printed.
                        lastKeepalive = DateTime.Now
                    Case "1"c
                        Console.WriteLine("received 1: RELAY on pin 13 pulsed")
                    Case Else
                        Console.WriteLine("received " & received)
                End Select
            Next
            If connected AndAlso (DateTime.Now - lastKeepalive).TotalSeconds > 2 Then
                connected = False
                Console.WriteLine("no keepalive for 2 s: disconnected, sending g")
            End If
            If Not connected AndAlso (DateTime.Now - lastReady).TotalMilliseconds >= 500 Then
                port.Write("g")
                lastReady = DateTime.Now
            End If
            Thread.Sleep(20)
        Loop
    End Sub

    Private Sub ReadTags()
        Do
            Dim line = Console.ReadLine()
            If line Is Nothing Then Return
            line = line.Trim()
            If line <> "" Then
                port.Write(line & " ")
                Console.WriteLine("tag " & line & " read")
            End If
        Loop
    End Sub
End Module
