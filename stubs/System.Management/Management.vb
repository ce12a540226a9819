' Stand-in for WMI (System.Management), a Windows service that this machine lacks.
' It answers a query on Win32_SerialPort from this machine: under Mono a PortName such as
' "COM3" is opened as that path relative to the working directory, so each entry COM<n> of the
' working directory that links to a serial device is a COM port here. Its "Name" is the file
' name of the link's target followed by " (COM<n>)".

Public Class ManagementException
    Inherits Exception

    Public Sub New(message As String)
        MyBase.New(message)
    End Sub
End Class

Public Class ManagementObject
    Private ReadOnly name As String

    Friend Sub New(name As String)
        Me.name = name
    End Sub

    ' Only "Name" is known; WMI throws for a property that the class lacks.
    Default Public ReadOnly Property Item(propertyName As String) As Object
        Get
            If Not String.Equals(propertyName, "Name", StringComparison.OrdinalIgnoreCase) Then Throw New ManagementException("Not found")
            Return name
        End Get
    End Property
End Class

' The objects that a query found. Disposing it, as a caller of WMI does, releases nothing here.
Public Class ManagementObjectCollection
    Inherits List(Of ManagementObject)
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class

Public Class ManagementObjectSearcher
    Inherits ComponentModel.Component
    Private ReadOnly className As String

    <DllImport("libc", SetLastError:=True)>
    Private Shared Function readlink(path As String, buffer As Byte(), size As IntPtr) As IntPtr
    End Function

    Public Sub New(scope As String, queryString As String)
        className = Regex.Match(queryString, "\bFROM\s+(\w+)", RegexOptions.IgnoreCase).Groups(1).Value
    End Sub

    Public Function [Get]() As ManagementObjectCollection
        If Not String.Equals(className, "Win32_SerialPort", StringComparison.OrdinalIgnoreCase) Then
            Throw New ManagementException("Invalid class")
        End If
        Dim ports As New ManagementObjectCollection
        For Each entry In Directory.GetFileSystemEntries(".", "COM*")
            Dim portName = Path.GetFileName(entry)
            Dim target = LinkTarget(entry)
            ' File.Exists follows the link, so a link whose device is gone is no port.
            If Regex.IsMatch(portName, "^COM\d+$") AndAlso target IsNot Nothing AndAlso File.Exists(entry) Then
                ports.Add(New ManagementObject(Path.GetFileName(target) & " (" & portName & ")"))
            End If
        Next
        Return ports
    End Function

    Private Shared Function LinkTarget(linkPath As String) As String
        Dim buffer(4095) As Byte
        Dim length = readlink(linkPath, buffer, New IntPtr(buffer.Length)).ToInt32()
        If length <= 0 Then Return Nothing
        Return Encoding.UTF8.GetString(buffer, 0, length)
    End Function
End Class
