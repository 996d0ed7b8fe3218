Imports Comtest

Public Class ComtestTests
    Implements IDisposable

    ''' <summary>
    ''' GetTempFileName creates an empty file, so every test starts with its own existing port path.
    ''' </summary>
    Private ReadOnly strPort As String = Path.GetTempFileName()
    ''' <summary>
    ''' Every port a test opens is kept here so that Dispose closes it before the file is deleted.
    ''' </summary>
    Private ReadOnly Ports As New List(Of clsComPort)

    Public Sub New()
        ' strError is shared module state. Clearing it keeps one test's errors out of another's
        ' assertions.
        modCommon.strError = ""
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each Port As clsComPort In Ports
            Port.Close()
        Next
        File.Delete(strPort)
    End Sub

    ' The port is a regular file: what it holds is what the unit sent.
    Private Function OpenPort(ByVal bytSent() As Byte, Optional ByVal Port As clsComPort = Nothing) As clsComPort
        File.WriteAllBytes(strPort, bytSent)
        If Port Is Nothing Then Port = New clsComPort()
        Ports.Add(Port)
        Assert.True(Port.Open(strPort))
        ' Bytes reach the port on a background reader thread, so the test waits until at least one
        ' item can be read.
        If bytSent.Length > 0 Then WaitFor(Function() Port.DataAvailable())
        Return Port
    End Function

    Private Function NewTester() As frmMain
        Dim Tester As New frmMain()
        Ports.Add(Tester.ComPort)
        Return Tester
    End Function

    <Fact>
    Public Sub FirstActivationOpensTheFirstPortOrSaysThereIsNone()
        Environment.SetEnvironmentVariable("SERIAL_PORTS", strPort)
        Dim Tester As frmMain = NewTester()
        Invoke(Tester, "frmMain_Activated", Tester, EventArgs.Empty)
        Assert.Equal("Comtest  " & strPort, Tester.Text)
        ' Activation wrote a single carriage return to the chosen port.
        Assert.Equal(vbCr, File.ReadAllText(strPort))
        Assert.True(Tester.Timer1.Enabled)
        Tester.Timer1.Enabled = False

        Environment.SetEnvironmentVariable("SERIAL_PORTS", "")
        Dim Idle As frmMain = NewTester()
        Invoke(Idle, "frmMain_Activated", Idle, EventArgs.Empty)
        Assert.EndsWith(vbCrLf & "No serial ports found", Idle.TextBox1.Text)
    End Sub

    <Fact>
    Public Sub ReceivedBytesAreDecodedInOrderAndAddressModeWinsOverDataMode()
        Dim Port As clsComPort = OpenPort(New Byte() {&H85, &H5, 243, &H45, &H5, 242, &H25, &H45})
        Dim intLines() As Integer = {5, 5, 0, 5, 5, 0, 18, 34}
        Dim bolStates() As Boolean = {True, False, False, True, False, False, True, True}

        For i As Integer = 0 To intLines.Length - 1
            Assert.True(Port.DataAvailable())
            Dim Data As clsComPort.structData = Port.GetData()
            Assert.Equal(intLines(i), Data.intLine)
            Assert.Equal(bolStates(i), Data.bolState)
        Next
        Assert.False(Port.DataAvailable())
    End Sub

    <Fact>
    Public Sub AFullBufferKeeps500BytesAndRecordsTheOverflow()
        ' 600 'A' bytes overrun the buffer. The test waits for the error, not for data, because
        ' data is available long before the overflow is recorded.
        Dim Port As clsComPort = OpenPort(Enumerable.Repeat(CByte(65), 600).ToArray())
        WaitFor(Function() modCommon.strError <> "")

        Dim intCount As Integer = 0
        While Port.DataAvailable()
            Port.GetData()
            intCount += 1
        End While
        Assert.Equal(500, intCount)
        Assert.Contains("buffer overflow", modCommon.strError)
    End Sub

    <Fact>
    Public Sub AMissingPortIsNotAvailableAndDoesNotOpen()
        Dim Port As New clsComPort()
        Assert.False(Port.ComPortAvailable(strPort & ".missing"))
        Assert.False(Port.Open(strPort & ".missing"))
        ' The error text starts with the class and method, then a tab, and not with " called from
        ' ".
        Assert.StartsWith("clsComPort.Open:" & vbTab, modCommon.strError)
    End Sub

    <Fact>
    Public Sub TimerShowsCharactersDataBytesAndPingsAsTheControlBytesSay()
        Dim Tester As frmMain = NewTester()
        Tester.Show()
        Tester.TextBox1.Text = ""

        OpenPort(New Byte() {65, 66}, Tester.ComPort)
        ' The tick handler is invoked directly, so the test needs no running timer.
        Invoke(Tester, "Timer1_Tick", Tester, EventArgs.Empty)
        Assert.Equal("AB", Tester.TextBox1.Text)
        ' TextBox2 shows each byte as two hex digits, padded to four characters: 65 becomes "
        ' 41".
        Assert.Equal("  41  42", Tester.TextBox2.Text)

        ' 240: one text box, one character a byte; 241: data bytes; 243: pings, and after them
        ' a byte with the high bit clear is a character.
        Tester.ComPort.Close()
        ' OpenPort rewrites the file and opens the same object again, so the port is closed first.
        OpenPort(New Byte() {240, 67, 241, &H85, &H5, 255, 243, 68, &H85, 242}, Tester.ComPort)
        Invoke(Tester, "Timer1_Tick", Tester, EventArgs.Empty)
        Assert.False(Tester.TextBox2.Visible)
        ' With TextBox2 hidden, TextBox1 stretches down to TextBox2's bottom edge.
        Assert.Equal(Tester.TextBox2.Bottom - Tester.TextBox1.Top, Tester.TextBox1.Height)
        Assert.Equal("C  H05  L05..D  L05.", Tester.TextBox1.Text)
        ' A timer left enabled by the form would keep ticking after the test.
        Tester.Timer1.Enabled = False
    End Sub

    <Fact>
    Public Sub AClickOnTheTextSendsACarriageReturn()
        Dim Tester As frmMain = NewTester()
        OpenPort(New Byte() {}, Tester.ComPort)
        Invoke(Tester, "TextBox1_Click", Tester.TextBox1, EventArgs.Empty)
        ' The file starts empty, so it must hold only the carriage return the click sent.
        Assert.Equal(vbCr, File.ReadAllText(strPort))
    End Sub

    <Fact>
    Public Sub TestWritesAnXOnlyWhileThePortIsOpen()
        Dim Port As clsComPort = OpenPort(New Byte() {})
        Assert.True(Port.Test())
        Assert.Equal("X", File.ReadAllText(strPort))
        Port.Close()
        ' After Close, Test reports False instead of writing.
        Assert.False(Port.Test())
    End Sub
End Class
