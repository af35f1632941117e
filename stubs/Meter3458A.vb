' Stand-in for the 3458A digital multimeter, the instrument behind the VISA stand-in (visa32.vb)
' at GPIB0::22::INSTR. ID? replies with the setting VISA_METER_ID where it is set, else HP3458A.
' TRIG SGL takes its readings from the text file that the setting VISA_METER_READINGS names, one a
' line, up to NRDGS from the top; a line that is not a number queues an error instead.
Option Strict Off
Option Explicit On

Imports System.Globalization
Imports System.IO

Public Class Meter3458A
    Public Const Address As String = "GPIB0::22::INSTR"

    Private ReadOnly Replies As New Queue(Of String)
    Private ReadOnly Errors As New Queue(Of String)
    Private ReadOnly Memory As New List(Of Double)
    ' The readings that the statistics are computed over.
    Private ReadOnly Stats As New List(Of Double)
    Private MathStat As Boolean = False
    Private Nrdgs As Integer = 1

    ' One write holds commands separated by ";" and ends in LF; case does not matter.
    Public Sub Write(ByVal text As String)
        For Each part In text.Split(";"c)
            Dim cmd As String = part.Trim().ToUpperInvariant()
            If cmd <> "" Then Execute(cmd)
        Next
    End Sub

    ' The oldest pending reply, ending in CR LF, or Nothing when none is pending.
    Public Function Read() As String
        If Replies.Count = 0 Then Return Nothing
        Return Replies.Dequeue() & vbCrLf
    End Function

    Private Sub Execute(ByVal cmd As String)
        Select Case cmd
            Case "ID?"
                Replies.Enqueue(If(Environment.GetEnvironmentVariable("VISA_METER_ID"), "HP3458A"))
            Case "PRESET NORM"
                Memory.Clear()
                Stats.Clear()
                MathStat = False
            Case "MATH STAT"
                MathStat = True
                Stats.Clear()
            Case "TRIG SGL"
                Trigger()
            Case "MMATH STAT"
                Stats.Clear()
                Stats.AddRange(Memory)
            Case "RMATH NSAMP"
                Reply(Stats.Count)
            Case "RMATH SDEV"
                Dim mean As Double = If(Stats.Count = 0, 0, Stats.Average())
                Reply(If(Stats.Count < 2, 0, Math.Sqrt(Stats.Sum(Function(x) (x - mean) ^ 2) / (Stats.Count - 1))))
            Case "RMATH MEAN"
                Reply(If(Stats.Count = 0, 0, Stats.Average()))
            Case "RMATH UPPER"
                Reply(If(Stats.Count = 0, 0, Stats.Max()))
            Case "RMATH LOWER"
                Reply(If(Stats.Count = 0, 0, Stats.Min()))
            Case "ERRSTR?"
                Replies.Enqueue(If(Errors.Count = 0, "0,""NO ERROR""", Errors.Dequeue()))
            Case "TRIG HOLD"
                ' Accepted: readings are taken only at TRIG SGL.
            Case Else
                Select Case cmd.Split(" "c)(0)
                    Case "NRDGS"
                        Nrdgs = CInt(Val(cmd.Substring(5)))
                    Case "TARM", "MEM", "MFORMAT", "OFORMAT", "APER"
                        ' Accepted: nothing that this stand-in computes depends on them.
                    Case Else
                        Errors.Enqueue("101,""UNKNOWN COMMAND " & cmd & """")
                End Select
        End Select
    End Sub

    Private Sub Reply(ByVal value As Double)
        Replies.Enqueue(value.ToString(CultureInfo.InvariantCulture))
    End Sub

    ' The readings file is read anew at each trigger.
    Private Sub Trigger()
        Dim reading As Double
        For Each line In File.ReadAllLines(Environment.GetEnvironmentVariable("VISA_METER_READINGS")).Take(Nrdgs)
            If Double.TryParse(line, NumberStyles.Float, CultureInfo.InvariantCulture, reading) Then
                Memory.Add(reading)
                If MathStat Then Stats.Add(reading)
            Else
                Errors.Enqueue("102,""NOT A READING " & line & """")
            End If
        Next
    End Sub
End Class
