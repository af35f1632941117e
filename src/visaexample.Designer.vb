Option Strict Off
Option Explicit On

Partial Class VISAExample
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Upper As System.Windows.Forms.TextBox
    Friend WithEvents Lower As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Nsamp As System.Windows.Forms.TextBox
    Friend WithEvents Execute As System.Windows.Forms.Button
    Friend WithEvents Sdev As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents SelectIO As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Mean As System.Windows.Forms.TextBox
    Friend WithEvents ioType As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RealTime As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Post As System.Windows.Forms.RadioButton
    Friend WithEvents EndProg As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Execute = New System.Windows.Forms.Button
        Me.EndProg = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.ioType = New System.Windows.Forms.TextBox
        Me.SelectIO = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Nsamp = New System.Windows.Forms.TextBox
        Me.Sdev = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Mean = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Upper = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Lower = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Post = New System.Windows.Forms.RadioButton
        Me.RealTime = New System.Windows.Forms.RadioButton
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Execute
        '
        Me.Execute.Location = New System.Drawing.Point(90, 280)
        Me.Execute.Name = "Execute"
        Me.Execute.Size = New System.Drawing.Size(92, 24)
        Me.Execute.TabIndex = 0
        Me.Execute.Text = "Get Readings"
        '
        'EndProg
        '
        Me.EndProg.Location = New System.Drawing.Point(90, 312)
        Me.EndProg.Name = "EndProg"
        Me.EndProg.Size = New System.Drawing.Size(92, 24)
        Me.EndProg.TabIndex = 1
        Me.EndProg.Text = "Exit"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(256, 32)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Enter the GPIB address (e.g., GPIB0:22), click on 'Select Address', and then clic" & _
            "k on 'Get Readings'."
        '
        'ioType
        '
        Me.ioType.Location = New System.Drawing.Point(52, 40)
        Me.ioType.Name = "ioType"
        Me.ioType.Size = New System.Drawing.Size(64, 20)
        Me.ioType.TabIndex = 3
        Me.ioType.Text = "GPIB0::22"
        '
        'SelectIO
        '
        Me.SelectIO.Location = New System.Drawing.Point(128, 40)
        Me.SelectIO.Name = "SelectIO"
        Me.SelectIO.Size = New System.Drawing.Size(92, 24)
        Me.SelectIO.TabIndex = 4
        Me.SelectIO.Text = "Select Address"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(37, 152)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(112, 16)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Number of Samples:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Nsamp
        '
        Me.Nsamp.Location = New System.Drawing.Point(144, 152)
        Me.Nsamp.Name = "Nsamp"
        Me.Nsamp.Size = New System.Drawing.Size(48, 20)
        Me.Nsamp.TabIndex = 6
        Me.Nsamp.TabStop = False
        Me.Nsamp.Text = ""
        '
        'Sdev
        '
        Me.Sdev.Location = New System.Drawing.Point(144, 176)
        Me.Sdev.Name = "Sdev"
        Me.Sdev.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Sdev.Size = New System.Drawing.Size(104, 20)
        Me.Sdev.TabIndex = 8
        Me.Sdev.TabStop = False
        Me.Sdev.Text = ""
        Me.Sdev.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(32, 176)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(112, 16)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Standard Deviation:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Mean
        '
        Me.Mean.Location = New System.Drawing.Point(144, 200)
        Me.Mean.Name = "Mean"
        Me.Mean.Size = New System.Drawing.Size(104, 20)
        Me.Mean.TabIndex = 10
        Me.Mean.TabStop = False
        Me.Mean.Text = ""
        Me.Mean.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(32, 200)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(112, 16)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Mean (average):"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Upper
        '
        Me.Upper.Location = New System.Drawing.Point(144, 224)
        Me.Upper.Name = "Upper"
        Me.Upper.Size = New System.Drawing.Size(104, 20)
        Me.Upper.TabIndex = 12
        Me.Upper.TabStop = False
        Me.Upper.Text = ""
        Me.Upper.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(24, 224)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(128, 16)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Upper (maximum value):"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Lower
        '
        Me.Lower.Location = New System.Drawing.Point(144, 248)
        Me.Lower.Name = "Lower"
        Me.Lower.Size = New System.Drawing.Size(104, 20)
        Me.Lower.TabIndex = 14
        Me.Lower.TabStop = False
        Me.Lower.Text = ""
        Me.Lower.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(24, 248)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(128, 16)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "Lower (minimum value):"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.Post, Me.RealTime})
        Me.GroupBox1.Location = New System.Drawing.Point(56, 80)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(160, 64)
        Me.GroupBox1.TabIndex = 15
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Select Processing"
        '
        'Post
        '
        Me.Post.Location = New System.Drawing.Point(16, 40)
        Me.Post.Name = "Post"
        Me.Post.Size = New System.Drawing.Size(136, 16)
        Me.Post.TabIndex = 1
        Me.Post.Text = "Post Processing"
        '
        'RealTime
        '
        Me.RealTime.Checked = True
        Me.RealTime.Location = New System.Drawing.Point(16, 16)
        Me.RealTime.Name = "RealTime"
        Me.RealTime.Size = New System.Drawing.Size(136, 16)
        Me.RealTime.TabIndex = 0
        Me.RealTime.TabStop = True
        Me.RealTime.Text = "Real Time Processing"
        '
        'VISAExample
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(272, 341)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupBox1, Me.Lower, Me.Label6, Me.Upper, Me.Label5, Me.Mean, Me.Label4, Me.Sdev, Me.Label3, Me.Nsamp, Me.Label2, Me.SelectIO, Me.ioType, Me.Label1, Me.EndProg, Me.Execute})
        Me.Name = "VISAExample"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "VISA Example"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
