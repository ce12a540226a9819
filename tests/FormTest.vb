' Drives the real MainForm in a window, through its buttons and timers, as a user would. Each
' test works in a folder of its own, so the log folder's path (a name in the working directory
' under Mono) starts out missing. A message box is answered here, as a user would answer it.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public MustInherit Class FormTest
    Implements IDisposable

    Protected Const LogFolder = "C:\ID-Innovations Demo\tag logs"
    Protected Const TagLog = LogFolder & "\tagLog.txt"
    Protected Const ValidTags = LogFolder & "\validTag.txt"

    Protected Form As MainForm
    ''' <summary>Every text that a label of the form has shown, in order.</summary>
    Protected ReadOnly Shown As New List(Of String)
    ''' <summary>The text of each message box shown, in order.</summary>
    Protected ReadOnly Messages As New List(Of String)
    ''' <summary>The buttons to press in the next message boxes; "OK" once they run out.</summary>
    Protected ReadOnly Answers As New Queue(Of String)
    Protected ReadOnly Cable As New Cable()
    Private ReadOnly answerer As New System.Windows.Forms.Timer With {.Interval = 50}
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "tagtest-" & Path.GetRandomFileName())
    Private ReadOnly culture As Globalization.CultureInfo = Globalization.CultureInfo.CurrentCulture

    Protected Sub New()
        Directory.CreateDirectory(folder)
        Environment.CurrentDirectory = folder
        AddHandler answerer.Tick, AddressOf AnswerMessageBox
        answerer.Start()
    End Sub

    ''' <summary>Starts the program and waits until its search for the Arduino has ended.</summary>
    Protected Sub StartForm()
        Form = New MainForm()
        For Each label In Form.Controls.OfType(Of Label)()
            AddHandler label.TextChanged, Sub(sender, e) Shown.Add(DirectCast(sender, Label).Text)
        Next
        Form.Show()
        WaitUntil(Function() Control("Label9").Text <> "Info Messages")
    End Sub

    Protected Function Control(name As String) As Control
        Return Form.Controls(name)
    End Function

    Protected Function ValidTagList() As String()
        Return DirectCast(Control("ListBox1"), ListBox).Items.Cast(Of String)().ToArray()
    End Function

    Protected Sub Click(name As String)
        DirectCast(Control(name), Button).PerformClick()
        Pump(100)
    End Sub

    Protected Sub Pump(milliseconds As Integer)
        WaitUntil(Function() False, milliseconds)
    End Sub

    ''' <summary>Runs the form's message loop until the condition holds or the time is up.</summary>
    Protected Function WaitUntil(condition As Func(Of Boolean), Optional milliseconds As Integer = 10000) As Boolean
        Dim watch = Stopwatch.StartNew()
        Do
            Application.DoEvents()
            If condition() Then Return True
            Thread.Sleep(10)
        Loop While watch.ElapsedMilliseconds < milliseconds
        Return False
    End Function

    ''' <summary>Makes the log folder with its two files, as agreeing to the terms leaves it.</summary>
    Protected Shared Sub MakeLogFolder(Optional tagLogText As String = "", Optional validTagText As String = "")
        Directory.CreateDirectory(LogFolder)
        File.WriteAllText(TagLog, tagLogText)
        File.WriteAllText(ValidTags, validTagText)
    End Sub

    ''' <summary>Links COM3 here to the Arduino's device on the cable, as the README's start does.</summary>
    Protected Shared Sub LinkArduinoPort()
        Directory.CreateDirectory("/dev/serial/by-id")
        LinkPort("/dev/serial/by-id/usb-Arduino_Uno-if00", Cable.ProgramEnd)
        LinkPort("COM3", "/dev/serial/by-id/usb-Arduino_Uno-if00")
    End Sub

    Protected Shared Sub LinkPort(link As String, target As String)
        Process.Start("ln", "-sfn " & target & " " & link).WaitForExit()
    End Sub

    Private Sub AnswerMessageBox(sender As Object, e As EventArgs)
        ' Mono's message box is a form of its own that keeps its text in msgbox_text.
        Dim box = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
        If box Is Nothing Then Return
        Messages.Add(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(box))
        Dim answer = If(Answers.Count > 0, Answers.Dequeue(), "OK")
        box.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = answer).PerformClick()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        answerer.Dispose()
        Form?.Dispose()
        Cable.Cut()
        Globalization.CultureInfo.CurrentCulture = culture
        Environment.CurrentDirectory = Path.GetTempPath()
        Directory.Delete(folder, True)
    End Sub
End Class
