' Drives a digital multimeter over NI VISA from a Windows form: it connects to the instrument,
' configures it, triggers a batch of readings and shows the statistics the meter computes. Execute
' runs RunProgram, which opens the port if needed and then calls Setup, GetReadings and
' Check_Error in that order. Every instrument exchange goes through SendCmd for writes and GetData
' for reads, both using the shared session handle vi. Any exception or I/O failure shows a
' message, closes the session and ends the process with End.
Option Strict Off
Option Explicit On

imports System
imports System.Text

Public Class VISAExample
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    '/*************************************************************************/
    ' * VB.NET Example Program for controlling operation, acquiring data
    ' * and performing basic statistics calculations from a 3458
    ' * Digital Multimeter using the NI VISA library.
    ' * Initiate operations, get readings, and output statistics calculations
    ' *
    ' * Instrument: 3458A
    ' * Revision: 1.0
    ' *************************************************************************/
    ' Declarations
    Dim videfaultRM As Integer = 0
    ''' <summary>
    ''' VISA session handle for the instrument; valid only while connected is True, and used by
    ''' every read and write.
    ''' </summary>
    Dim vi As Integer = 0
    Dim errorStatus As Integer
    ''' <summary>
    ''' Decides whether RunProgram must open a port first, and whether error paths close the two
    ''' VISA handles before ending.
    ''' </summary>
    Dim connected As Boolean = False

    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment on the UI thread.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(New VISAExample)
    End Sub

    Private Sub VISAExample_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Exit Sub
    End Sub

    Private Sub RunProgram()
        Dim msg As String

        Try
            ' If not connected to instrument, open port to instrument
            If connected = False Then
                If OpenPort() = False Then Exit Sub
            End If
            Execute.Enabled = False
            ' Clear all fields
            Nsamp.Text = ""
            ' Each Refresh repaints the box at once, because the UI thread stays blocked in VISA
            ' calls until the run finishes.
            Nsamp.Refresh()
            Sdev.Text = ""
            Sdev.Refresh()
            Mean.Text = ""
            Mean.Refresh()
            Upper.Text = ""
            Upper.Refresh()
            Lower.Text = ""
            Lower.Refresh()
            ' Setup the Instrument
            Setup()
            ' Get readings from the instrument
            GetReadings()
            Execute.Enabled = True
            EndProg.Focus()
            ' Runs after the statistics are read, so any instrument error from the whole run ends
            ' the program before another run can start.
            Check_Error("RunProgram")
        Catch ex As Exception
            msg = ex.ToString
            MsgBox(msg)
            If connected = True Then End_Prog()
            End
        End Try
    End Sub

    Private Sub Setup()
        Dim Init_List As String
        Dim msg As String
        Try
            Init_List = "PRESET NORM;"
            Init_List = Init_List & "NRDGS 100,AUTO;"
            Init_List = Init_List & "TARM AUTO;"
            Init_List = Init_List & "TRIG HOLD;"
            Init_List = Init_List & "MEM FIFO;"
            Init_List = Init_List & "MFORMAT DINT;"
            Init_List = Init_List & "OFORMAT ASCII;"
            ' The setup commands are joined with semicolons and sent in one write by SendCmd.
            Init_List = Init_List & "APER 1E-4"
            ' Now Determine if it's Real-Time or Post Processing
            If RealTime.Checked = True Then
                Init_List = Init_List & ";MATH STAT"
            End If
            SendCmd(Init_List)
            Check_Error("Setup")
        Catch ex As Exception
            msg = ex.ToString
            MsgBox(msg)
            If connected = True Then End_Prog()
            End
        End Try
    End Sub

    Sub GetReadings()
        Dim msg As String
        Try
            ' Reset timeout
            errorStatus = visa32.viSetAttribute(vi, visa32.VI_ATTR_TMO_VALUE, 8000)
            ' First trigger the reading
            SendCmd("TRIG SGL")
            ' Now for Post Processing Statistics
            If Post.Checked = True Then
                SendCmd("MMATH STAT")
            End If
            ' Check Number Of Readings Taken first
            SendCmd("RMATH NSAMP")
            ' Val takes the leading number, Int drops any fraction, and Str adds a leading space
            ' for positive values that LTrim removes; for example, a reply of "100.0" is shown as
            ' "100".
            Nsamp.Text = LTrim(Str(Int(Val(GetData()))))
            ' Check Standard Deviation
            SendCmd("RMATH SDEV")
            Sdev.Text = LTrim(GetData())
            ' Check Mean Value
            SendCmd("RMATH MEAN")
            Mean.Text = LTrim(GetData())
            ' Check Upper Value
            SendCmd("RMATH UPPER")
            Upper.Text = LTrim(GetData())
            ' Check Lower Value
            SendCmd("RMATH LOWER")
            Lower.Text = LTrim(GetData())
            ' Reset Timeout
            errorStatus = visa32.viSetAttribute(vi, visa32.VI_ATTR_TMO_VALUE, 2000)
            Check_Error("GetReadings")
        Catch ex As Exception
            msg = ex.ToString
            MsgBox(msg)
            If connected = True Then End_Prog()
            End
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when a session opens and the ID reply contains the expected model text; on
    ''' either failure it closes what was opened, resets the address box to the default and returns
    ''' False.
    ''' </summary>
    Function OpenPort() As Boolean
        ' Open Instrument with unique name from VI, if any.
        Dim ID As String
        Dim msg As String

        Try
            ' If already connected to instrument, close port to instrument
            If connected = True Then
                ' Closes any earlier session first, so pressing SelectIO again reconnects instead
                ' of leaking handles.
                errorStatus = visa32.viClose(vi)
                errorStatus = visa32.viClose(videfaultRM)
            End If
            ' Open a communications session with the instrument
            errorStatus = visa32.viOpenDefaultRM(videfaultRM)
            ' The resource string is the address box text in upper case plus "::INSTR", e.g.
            ' "GPIB0::22::INSTR".
            errorStatus = visa32.viOpen(videfaultRM, UCase(ioType.Text) & "::INSTR", 0, 0, vi)
            If errorStatus < 0 Then
                MsgBox("Unable to Open port; check address")
                errorStatus = visa32.viClose(videfaultRM)
                ioType.Text = "GPIB0::22"
                ioType.Refresh()
                connected = False
                OpenPort = False
                Exit Function
            End If
            ' Set default timeout to 2 seconds.
            errorStatus = visa32.viSetAttribute(vi, visa32.VI_ATTR_TMO_VALUE, 2000)
            ' Set Data Termination Characteristic - Must use Carriage Return, EOI "just in case"
            errorStatus = visa32.viSetAttribute(vi, visa32.VI_ATTR_TERMCHAR, 13)
            ' Character 13 (carriage return) is the read terminator, and enabling it makes viScanf
            ' stop there instead of waiting for the timeout.
            errorStatus = visa32.viSetAttribute(vi, visa32.VI_ATTR_TERMCHAR_EN, 1)
            SendCmd("ID?")
            ID = GetData()
            If InStr(ID, "3458A") = 0 Then
                MsgBox("Incorrect instrument addressed; use the correct address.")
                errorStatus = visa32.viClose(vi)
                errorStatus = visa32.viClose(videfaultRM)
                ioType.Text = "GPIB0::22"
                ioType.Refresh()
                connected = False
                OpenPort = False
                Exit Function
            Else
                connected = True
                OpenPort = True
            End If
        Catch ex As Exception
            msg = ex.ToString
            MsgBox(msg)
            If connected = True Then End_Prog()
            End
        End Try
    End Function

    ''' <summary>
    ''' Appends a line feed to each command; a negative VISA status closes the session and ends the
    ''' program.
    ''' </summary>
    Private Sub SendCmd(ByVal Cmds As String)

        Dim msg As String

        Try
            ' Send Command Strings to Digital Multimeter
            errorStatus = visa32.viPrintf(vi, Cmds & vbLf)
            If errorStatus < 0 Then
                MsgBox("I/O Error")
                errorStatus = visa32.viClose(vi)
                End
            End If
        Catch ex As Exception
            msg = ex.ToString
            MsgBox(msg)
            If connected = True Then End_Prog()
            End
        End Try

    End Sub
    Function GetData() As String
        Dim s As StringBuilder
        Dim ResultString As String
        Dim locationcr As Integer
        Dim amountcr As Integer
        Dim amount As Integer
        Dim msg As String

        ' Instantiate String Buffer for Data
        s = New StringBuilder(2048)
        Try
            ' Read All Data Available
            errorStatus = visa32.viScanf(vi, "%2048t", s)
            If errorStatus < 0 Then
                MsgBox("I/O Error")
                errorStatus = visa32.viClose(vi)
                End
            End If
            ' Filter Out Carriage Returns and Line Feeds
            ResultString = s.ToString()
            ' Check if Carriage Return is present
            locationcr = InStr(ResultString, vbCr)
            ' InStr is 1-based and Remove is 0-based, so the text from the first CR to the end is
            ' cut; for "1.23" & vbCr & vbLf, length 6 and CR at 5 give amountcr 2, and Remove(4,
            ' 2) leaves "1.23".
            If locationcr <> 0 Then
                ' Filter out the CR and LF
                amount = Len(ResultString)
                amountcr = amount - locationcr + 1
                ResultString = ResultString.Remove(locationcr - 1, amountcr)
            End If
            GetData = ResultString
        Catch ex As Exception
            msg = ex.ToString
            MsgBox(msg)
            If connected = True Then End_Prog()
            End
        End Try

    End Function

    ''' <summary>
    ''' msg names the caller so error boxes show where the error was found.
    ''' </summary>
    Sub Check_Error(ByVal msg As String)

        Dim ErrorNum As Short
        Dim Errormsg As String
        Dim ex As Exception

        Try
            SendCmd("ERRSTR?")
            Errormsg = GetData()
            ' Val reads the leading error number from the reply; zero means the error queue is
            ' empty.
            ErrorNum = Val(Errormsg)
            If ErrorNum <> 0 Then
                ' Shows one message per queued error, reading again until the number is zero, then
                ' ends the program, so any error at all is fatal.
                Do While ErrorNum <> 0
                    MsgBox("Error is: " & Errormsg & vbLf & "In sub/function: " & msg)
                    SendCmd("ERRSTR?")
                    Errormsg = GetData()
                    ErrorNum = Val(Errormsg)
                Loop
                End_Prog()
            End If
        Catch ex
            MsgBox(ex.ToString)
            If connected = True Then End_Prog()
            End
        End Try

    End Sub

    ''' <summary>
    ''' End always terminates the process, even when no session is open.
    ''' </summary>
    Sub End_Prog()

        If connected = True Then
            errorStatus = visa32.viClose(vi)
            errorStatus = visa32.viClose(videfaultRM)
        End If
        End

    End Sub
    Private Sub SelectIO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectIO.Click
        OpenPort()
    End Sub

    Private Sub Execute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Execute.Click
        RunProgram()
    End Sub

    Private Sub EndProg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EndProg.Click
        End_Prog()
    End Sub

    Private Sub ioType_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ioType.TextChanged
        Exit Sub
    End Sub

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click
        Exit Sub
    End Sub

    Private Sub Post_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Post.CheckedChanged
        Exit Sub
    End Sub
End Class
