' Stand-in for the VISA library (module visa32): the real one is a Windows DLL that can't be had
' here. It holds only the members that the program calls. Sessions are numbered from 1, and each
' call returns 0 on success or a negative status on failure. The one instrument that answers is
' the 3458A stand-in (Meter3458A.vb) at GPIB0::22::INSTR.
Option Strict Off
Option Explicit On

Imports System.Text

Public Module visa32
    Public Const VI_ATTR_TMO_VALUE As Integer = 1
    Public Const VI_ATTR_TERMCHAR As Integer = 2
    Public Const VI_ATTR_TERMCHAR_EN As Integer = 3

    Private Const VI_SUCCESS As Integer = 0
    Private Const VI_ERROR_INV_OBJECT As Integer = -1
    Private Const VI_ERROR_RSRC_NFOUND As Integer = -2
    Private Const VI_ERROR_TMO As Integer = -3

    Private Class Session
        ' The resource manager that opened this session; 0 for a resource manager itself.
        Public Owner As Integer
        Public Instrument As Meter3458A
        Public ReadOnly Attributes As New Dictionary(Of Integer, Integer)
    End Class

    Private ReadOnly Meter As New Meter3458A
    Private ReadOnly Sessions As New Dictionary(Of Integer, Session)
    Private LastSession As Integer = 0

    Private Function NewSession(ByVal owner As Integer, ByVal instrument As Meter3458A) As Integer
        LastSession += 1
        Sessions(LastSession) = New Session With {.Owner = owner, .Instrument = instrument}
        Return LastSession
    End Function

    ' The instrument behind an open instrument session, or Nothing.
    Private Function InstrumentOf(ByVal vi As Integer) As Meter3458A
        Dim s As Session = Nothing
        If Sessions.TryGetValue(vi, s) Then Return s.Instrument
        Return Nothing
    End Function

    Public Function viOpenDefaultRM(ByRef sesn As Integer) As Integer
        sesn = NewSession(0, Nothing)
        Return VI_SUCCESS
    End Function

    Public Function viOpen(ByVal sesn As Integer, ByVal rsrcName As String, ByVal accessMode As Integer, ByVal openTimeout As Integer, ByRef vi As Integer) As Integer
        vi = 0
        If Not Sessions.ContainsKey(sesn) OrElse Sessions(sesn).Owner <> 0 Then Return VI_ERROR_INV_OBJECT
        If rsrcName <> Meter3458A.Address Then Return VI_ERROR_RSRC_NFOUND
        vi = NewSession(sesn, Meter)
        Return VI_SUCCESS
    End Function

    Public Function viSetAttribute(ByVal vi As Integer, ByVal attrName As Integer, ByVal attrValue As Integer) As Integer
        If Not Sessions.ContainsKey(vi) Then Return VI_ERROR_INV_OBJECT
        Sessions(vi).Attributes(attrName) = attrValue
        Return VI_SUCCESS
    End Function

    ' Hands the text to the instrument as it stands.
    Public Function viPrintf(ByVal vi As Integer, ByVal writeFmt As String) As Integer
        Dim instrument As Meter3458A = InstrumentOf(vi)
        If instrument Is Nothing Then Return VI_ERROR_INV_OBJECT
        instrument.Write(writeFmt)
        Return VI_SUCCESS
    End Function

    ' Puts the instrument's pending reply, terminator included, into arg.
    Public Function viScanf(ByVal vi As Integer, ByVal readFmt As String, ByVal arg As StringBuilder) As Integer
        Dim instrument As Meter3458A = InstrumentOf(vi)
        If instrument Is Nothing Then Return VI_ERROR_INV_OBJECT
        Dim reply As String = instrument.Read()
        If reply Is Nothing Then Return VI_ERROR_TMO
        arg.Append(reply)
        Return VI_SUCCESS
    End Function

    ' Closing a resource manager closes the sessions it opened.
    Public Function viClose(ByVal vi As Integer) As Integer
        If Not Sessions.Remove(vi) Then Return VI_ERROR_INV_OBJECT
        For Each owned In Sessions.Where(Function(p) p.Value.Owner = vi).Select(Function(p) p.Key).ToList()
            Sessions.Remove(owned)
        Next
        Return VI_SUCCESS
    End Function
End Module
