Option Strict Off
Option Explicit On

Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports Xunit

' The form's jobs, run against the VISA and 3458A stand-ins in stubs/. A path that reaches End runs
' the built program as a child process under the display and drives it with xdotool.
Public Class VISAExampleTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own form and its own
    ''' temporary readings file.
    ''' </summary>
    Private ReadOnly Form As New VISAExample
    Private ReadOnly Readings As String = Path.GetTempFileName()
    Private App As Process

    Public Sub New()
        ' Sum 8.5 over five readings gives a mean of 1.7, an upper of 3 and a lower of -0.5, which
        ' GetReadings_FillsTheStatistics checks.
        File.WriteAllLines(Readings, {"1.5", "2.5", "3.0", "-0.5", "2"})
        ' Set on this process, so the meter class in this process reads this file anew at each
        ' TRIG SGL.
        Environment.SetEnvironmentVariable("VISA_METER_READINGS", Readings)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Dispose()
        ' Tests that end the program leave it exited, so only a child that is still running is
        ' killed.
        If App IsNot Nothing AndAlso Not App.HasExited Then App.Kill()
        File.Delete(Readings)
    End Sub

    Private Function Box(ByVal name As String) As Control
        ' True searches nested containers too, and the (0) index throws if no control has that
        ' name.
        Return Form.Controls.Find(name, True)(0)
    End Function

    ' Shows the form, clicks the button and returns the text of each message box that the click
    ' raises, closing it.
    Private Function Click(ByVal name As String) As List(Of String)
        Dim texts As New List(Of String)
        ' The timer ticks inside the message box's modal loop, so it can close the boxes the click
        ' opens; otherwise PerformClick would not return until someone closed them.
        Dim closer As New Timer With {.Interval = 100}
        AddHandler closer.Tick, Sub()
                                    ' Any open form other than the tested one counts as a message
                                    ' box; ToList takes a copy first because Close changes
                                    ' OpenForms.
                                    For Each shown In Application.OpenForms.OfType(Of Form)().Where(Function(f) f IsNot Form).ToList()
                                        ' Under Mono a message box is a form that keeps its text in this field.
                                        texts.Add(shown.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(shown))
                                        shown.Close()
                                    Next
                                End Sub
        Form.Show()
        closer.Start()
        CType(Box(name), Button).PerformClick()
        ' Disposing stops the timer once the click has returned, so no later tick reads or closes
        ' forms.
        closer.Dispose()
        Return texts
    End Function

    ' Starts the built program on the readings file and waits for its window.
    Private Sub StartApp()
        ' The path is quoted so that a location with spaces reaches mono as one argument.
        Dim info As New ProcessStartInfo("mono", """" & GetType(VISAExample).Assembly.Location & """") With {.UseShellExecute = False}
        info.EnvironmentVariables("VISA_METER_READINGS") = Readings
        App = Process.Start(info)
        ' --sync waits until a visible window whose title is exactly VISA Example exists, since ^
        ' and $ anchor the pattern.
        Xdo("search --sync --onlyvisible --name ""^VISA Example$""")
    End Sub

    Private Sub Xdo(ByVal args As String)
        ' timeout ends a hung xdotool after 30 seconds with a nonzero status, so the assert fails
        ' instead of the test hanging.
        Dim xdotool As Process = Process.Start(New ProcessStartInfo("timeout", "30 xdotool " & args) With {.UseShellExecute = False})
        xdotool.WaitForExit()
        Assert.Equal(0, xdotool.ExitCode)
    End Sub

    <Fact>
    Public Sub Start_OpensTheWindow()
        StartApp()
        Assert.False(App.HasExited)
    End Sub

    <Fact>
    Public Sub SelectAddress_ConnectsToTheMeter()
        Box("ioType").Text = "gpib0::22"
        Assert.Empty(Click("SelectIO"))
        Assert.Equal("gpib0::22", Box("ioType").Text)
    End Sub

    <Fact>
    Public Sub SelectAddress_WrongOrEmptyAddress_IsRefused()
        For Each address In {"GPIB0::9", ""}
            Box("ioType").Text = address
            Assert.Equal({"Unable to Open port; check address"}, Click("SelectIO"))
            ' For both the wrong and the empty address, the form is expected to put the default
            ' address back.
            Assert.Equal("GPIB0::22", Box("ioType").Text)
        Next
    End Sub

    <Fact>
    Public Sub SelectAddress_AnotherInstrument_IsRefused()
        ' ID? replies with this value, so the form sees another model; Finally clears it so other
        ' tests get HP3458A again.
        Environment.SetEnvironmentVariable("VISA_METER_ID", "HP34401A")
        Try
            Box("ioType").Text = "GPIB0::22"
            Assert.Equal({"Incorrect instrument addressed; use the correct address."}, Click("SelectIO"))
        Finally
            Environment.SetEnvironmentVariable("VISA_METER_ID", Nothing)
        End Try
    End Sub

    <Theory>
    <InlineData("RealTime")>
    <InlineData("Post")>
    Public Sub GetReadings_FillsTheStatistics(ByVal mode As String)
        CType(Box(mode), RadioButton).Checked = True
        Assert.Empty(Click("Execute"))
        Assert.Equal("5", Box("Nsamp").Text)
        ' Deviations from 1.7 are -0.2, 0.8, 1.3, -2.2 and 0.3, whose squares sum to 7.3, divided
        ' by n-1 = 4.
        Assert.Equal(Math.Sqrt(7.3 / 4), Double.Parse(Box("Sdev").Text, CultureInfo.InvariantCulture), 12)
        Assert.Equal("1.7", Box("Mean").Text)
        Assert.Equal("3", Box("Upper").Text)
        Assert.Equal("-0.5", Box("Lower").Text)
    End Sub

    <Fact>
    Public Sub GetReadings_InstrumentError_IsShownAndEndsTheProgram()
        ' 1.5 becomes a reading, but overload queues error 102, which the program is expected to
        ' show in a box titled App.
        File.WriteAllLines(Readings, {"1.5", "overload"})
        StartApp()
        ' %1 is the first window the search found; the click lands 10 pixels inside the button.
        Xdo("search --sync --onlyvisible --name ""^Get Readings$"" mousemove --window %1 10 10 click 1")
        Xdo("search --sync --onlyvisible --name ""^App$"" windowfocus --sync key Return")
        Assert.True(App.WaitForExit(10000))
    End Sub

    <Fact>
    Public Sub Exit_EndsTheProgram()
        StartApp()
        Xdo("search --sync --onlyvisible --name ""^Exit$"" mousemove --window %1 10 10 click 1")
        Assert.True(App.WaitForExit(10000))
    End Sub
End Class
