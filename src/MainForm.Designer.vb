<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.TagTextBox = New System.Windows.Forms.TextBox()
        Me.scanPortBut = New System.Windows.Forms.Button()
        Me.PortCombo = New System.Windows.Forms.ComboBox()
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ConnectButton = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.DoorEntBut = New System.Windows.Forms.Button()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.NewTagTextBox = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.AgreeButton = New System.Windows.Forms.Button()
        Me.NoBtn = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Timer4 = New System.Windows.Forms.Timer(Me.components)
        Me.Label9 = New System.Windows.Forms.Label()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.Timer5 = New System.Windows.Forms.Timer(Me.components)
        Me.Label8 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'TagTextBox
        '
        Me.TagTextBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TagTextBox.Font = New System.Drawing.Font("Consolas", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TagTextBox.Location = New System.Drawing.Point(12, 61)
        Me.TagTextBox.Margin = New System.Windows.Forms.Padding(8, 3, 3, 3)
        Me.TagTextBox.Multiline = True
        Me.TagTextBox.Name = "TagTextBox"
        Me.TagTextBox.ReadOnly = True
        Me.TagTextBox.Size = New System.Drawing.Size(344, 267)
        Me.TagTextBox.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.TagTextBox, resources.GetString("TagTextBox.ToolTip"))
        '
        'scanPortBut
        '
        Me.scanPortBut.Location = New System.Drawing.Point(12, 382)
        Me.scanPortBut.Name = "scanPortBut"
        Me.scanPortBut.Size = New System.Drawing.Size(100, 23)
        Me.scanPortBut.TabIndex = 2
        Me.scanPortBut.Text = "Scan Ports"
        Me.ToolTip1.SetToolTip(Me.scanPortBut, resources.GetString("scanPortBut.ToolTip"))
        Me.scanPortBut.UseVisualStyleBackColor = True
        '
        'PortCombo
        '
        Me.PortCombo.FormattingEnabled = True
        Me.PortCombo.Location = New System.Drawing.Point(117, 384)
        Me.PortCombo.Name = "PortCombo"
        Me.PortCombo.Size = New System.Drawing.Size(100, 21)
        Me.PortCombo.TabIndex = 4
        '
        'ConnectButton
        '
        Me.ConnectButton.Location = New System.Drawing.Point(15, 411)
        Me.ConnectButton.Name = "ConnectButton"
        Me.ConnectButton.Size = New System.Drawing.Size(100, 23)
        Me.ConnectButton.TabIndex = 6
        Me.ConnectButton.Text = "Connect/Disconnect"
        Me.ToolTip1.SetToolTip(Me.ConnectButton, "Once you have scanned the ports using the 'Scan Ports'" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "button, hit 'Connect'" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "To disconnect hit the 'Disconnect' button.")
        Me.ConnectButton.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Times New Roman", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(6, 5)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(219, 36)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "GarreRios  "
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Times New Roman", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(9, 41)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(260, 17)
        Me.Label4.TabIndex = 17
        Me.Label4.Text = "ID12LA reader  'For FUN only'  Demo v.1"
        '
        'DoorEntBut
        '
        Me.DoorEntBut.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DoorEntBut.Location = New System.Drawing.Point(282, 12)
        Me.DoorEntBut.Name = "DoorEntBut"
        Me.DoorEntBut.Size = New System.Drawing.Size(74, 46)
        Me.DoorEntBut.TabIndex = 18
        Me.DoorEntBut.Text = "Run Demo tag logger and Relay Control?"
        Me.ToolTip1.SetToolTip(Me.DoorEntBut, resources.GetString("DoorEntBut.ToolTip"))
        Me.DoorEntBut.UseVisualStyleBackColor = True
        '
        'ListBox1
        '
        Me.ListBox1.Enabled = False
        Me.ListBox1.Font = New System.Drawing.Font("Consolas", 13.0!)
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.ItemHeight = 20
        Me.ListBox1.Location = New System.Drawing.Point(372, 64)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(110, 264)
        Me.ListBox1.TabIndex = 20
        Me.ToolTip1.SetToolTip(Me.ListBox1, "Use below buttons to add and " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "remove your validated tags.")
        '
        'NewTagTextBox
        '
        Me.NewTagTextBox.Enabled = False
        Me.NewTagTextBox.Font = New System.Drawing.Font("Consolas", 14.0!, System.Drawing.FontStyle.Bold)
        Me.NewTagTextBox.Location = New System.Drawing.Point(372, 444)
        Me.NewTagTextBox.Name = "NewTagTextBox"
        Me.NewTagTextBox.Size = New System.Drawing.Size(106, 29)
        Me.NewTagTextBox.TabIndex = 21
        Me.ToolTip1.SetToolTip(Me.NewTagTextBox, "Either type in the Hex number tag ID you wish to validate in this box" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "- or copy and paste from" &
        " the tag display." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Then hit 'Add New Tag' button.")
        '
        'Button1
        '
        Me.Button1.Enabled = False
        Me.Button1.Location = New System.Drawing.Point(372, 402)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(110, 36)
        Me.Button1.TabIndex = 23
        Me.Button1.Text = "Add New Tag"
        Me.ToolTip1.SetToolTip(Me.Button1, resources.GetString("Button1.ToolTip"))
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Enabled = False
        Me.Button2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.Button2.Location = New System.Drawing.Point(372, 341)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(110, 55)
        Me.Button2.TabIndex = 24
        Me.Button2.Text = "Remove Selected Tag"
        Me.ToolTip1.SetToolTip(Me.Button2, "Select a tag you want to remove from " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "the 'Valid Tag List' and then hit the " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "'Remove Selected Tag' button.")
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(305, 447)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(51, 13)
        Me.Label1.TabIndex = 25
        Me.Label1.Text = "Add Tag "
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(383, 5)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(57, 18)
        Me.Label5.TabIndex = 27
        Me.Label5.Text = "Label5"
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(373, 41)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(109, 20)
        Me.Label6.TabIndex = 28
        Me.Label6.Text = "  Valid Tags"
        '
        'Timer3
        '
        Me.Timer3.Enabled = True
        Me.Timer3.Interval = 1000
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Black
        Me.Label7.Location = New System.Drawing.Point(16, 354)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(153, 16)
        Me.Label7.TabIndex = 29
        Me.Label7.Text = "Info Msg : System OK"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(12, 5)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBox2.Size = New System.Drawing.Size(100, 30)
        Me.TextBox2.TabIndex = 31
        '
        'AgreeButton
        '
        Me.AgreeButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AgreeButton.ForeColor = System.Drawing.Color.DarkBlue
        Me.AgreeButton.Location = New System.Drawing.Point(204, 533)
        Me.AgreeButton.Name = "AgreeButton"
        Me.AgreeButton.Size = New System.Drawing.Size(106, 29)
        Me.AgreeButton.TabIndex = 33
        Me.AgreeButton.Text = "Yes - I Agree "
        Me.AgreeButton.UseVisualStyleBackColor = True
        '
        'NoBtn
        '
        Me.NoBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NoBtn.ForeColor = System.Drawing.Color.DarkBlue
        Me.NoBtn.Location = New System.Drawing.Point(306, 533)
        Me.NoBtn.Name = "NoBtn"
        Me.NoBtn.Size = New System.Drawing.Size(176, 29)
        Me.NoBtn.TabIndex = 34
        Me.NoBtn.Text = "    No - I do not Agree!"
        Me.NoBtn.UseVisualStyleBackColor = True
        '
        'ToolTip1
        '
        Me.ToolTip1.AutomaticDelay = 2000
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(215, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(43, 13)
        Me.Label3.TabIndex = 39
        Me.Label3.Text = "HELP!"
        Me.ToolTip1.SetToolTip(Me.Label3, resources.GetString("Label3.ToolTip"))
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(9, 455)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(105, 18)
        Me.Label9.TabIndex = 38
        Me.Label9.Text = "Info Messages"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.25!)
        Me.Label8.Location = New System.Drawing.Point(216, 10)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(48, 12)
        Me.Label8.TabIndex = 40
        Me.Label8.Text = "Hover  for "
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.ClientSize = New System.Drawing.Size(490, 597)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.NoBtn)
        Me.Controls.Add(Me.AgreeButton)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.NewTagTextBox)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.DoorEntBut)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ConnectButton)
        Me.Controls.Add(Me.PortCombo)
        Me.Controls.Add(Me.scanPortBut)
        Me.Controls.Add(Me.TagTextBox)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "MainForm"
        Me.Text = "GarreRios ID12 xx support for Arduino - George  Oblalio"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TagTextBox As TextBox
    Protected WithEvents scanPortBut As Button
    Friend WithEvents PortCombo As ComboBox
    Friend WithEvents SerialPort1 As IO.Ports.SerialPort
    Friend WithEvents Timer1 As Timer
    Friend WithEvents ConnectButton As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents DoorEntBut As Button
    Friend WithEvents ListBox1 As ListBox
    Friend WithEvents NewTagTextBox As TextBox
    Friend WithEvents Button1 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents Timer2 As Timer
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Timer3 As Timer
    Friend WithEvents Label7 As Label
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents AgreeButton As Button
    Friend WithEvents NoBtn As Button
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents Timer4 As Timer
    Friend WithEvents Label9 As Label
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents Timer5 As Timer
    Friend WithEvents Label3 As Label
    Friend WithEvents Label8 As Label
End Class
