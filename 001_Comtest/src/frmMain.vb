' Reads bytes from a serial device and shows them as text in a form. On first activation it scans
' the system's port names, opens each port that the port object reports as available, sends a
' carriage return and starts Timer1. Each tick drains every waiting byte from the shared ComPort
' object. Values 240 to 243 and 255 act as mode markers, and the other values are shown either as
' characters or as line-state readings. Static flags in the tick handler keep the current mode
' between ticks, so a marker changes how later bytes are shown, even in later ticks.
Option Explicit On

Imports Microsoft.VisualBasic
Public Class frmMain
    Const MODULENAME As String = "frmMain"

    Public ComPort As New clsComPort()

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Text = Text & " v" & Application.ProductVersion

        ' center the panels 
        With pnlBearPawAndCompanyName
            ' Keeps the panel 3 pixels above the bottom of the client area and centers it across,
            ' e.g. a client width of 400 and a panel width of 100 give Left 150.
            .Top = Me.ClientSize.Height - .Height - 3
            .Left = CInt(Me.ClientSize.Width / 2 - .Width / 2)
        End With
    End Sub

    Private Sub frmMain_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Static limits the scan to the first activation, since Activated fires each time the form
        ' regains focus.
        Static bolFirstRun As Boolean = True

        If bolFirstRun Then
            bolFirstRun = False

            ' Check the serial ports until the requested port is found
            Dim ComPortFound As Boolean = False
            Dim strCom As String

            ' obtain a list of comports available
            For Each strCom In System.IO.Ports.SerialPort.GetPortNames()

                ' if comport available, open communication
                If ComPort.ComPortAvailable(strCom) Then
                    ComPort.Open(strCom)

                    Text = Text & "  " & strCom ' keep the com port assigned
                    TextBox1.Text = ""

                    ' For testing purposes, send a CR to the unit to force a starting display
                    ComPort.WriteCR()

                    ' keep track we found at least one 
                    ComPortFound = True

                    Timer1.Enabled = True
                    ' if we have a comport that is no longer available 
                ElseIf ComPortFound Then

                    ' Once a port has been opened, the next listed port that is not available
                    ' starts another copy of the program by its title and ends the scan.
                    Shell(My.Application.Info.Title & ".exe", AppWinStyle.NormalFocus)
                    Exit For
                End If
            Next

            ' notify the user if no ports could be found
            If Not ComPortFound Then
                TextBox1.AppendText(vbCrLf & "No serial ports found")
            End If
        End If
    End Sub

    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ComPort.Close()
        Me.Dispose()
        Me.Close()
        End
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Static bolSingleCharacter As Boolean = False
        Static bolPingDisplay As Boolean = False
        Static bolDataByte As Boolean = False

        Static TrackerData As clsComPort.structData
        ' The timer stays off while the loop drains the port, so a long pass cannot overlap the
        ' next tick.
        Timer1.Enabled = False
        While ComPort.DataAvailable()
            TrackerData = ComPort.GetData()

            ' A 240 also sets bolDataByte, which nothing here clears, so after a later 241 the
            ' ordinary bytes go to ProcessDataByte instead of ProcessCharacter.
            If TrackerData.bytData = 240 Then
                SingleTextbox()
                bolDataByte = True
                bolSingleCharacter = True
                TextBox1.Text = ""
            ElseIf TrackerData.bytData = 241 Then
                bolSingleCharacter = False
            ElseIf TrackerData.bytData = 242 Then
                ProcessPing()
            ElseIf TrackerData.bytData = 243 Then
                ' A 243 sets bolPingDisplay, which nothing here clears, so from then on ordinary
                ' bytes are split by their high bit.
                bolPingDisplay = True
                ProcessPing()

            ElseIf TrackerData.bytData = 255 Then
                ProcessPing()

            ElseIf Not bolPingDisplay Then
                If bolSingleCharacter Then
                    ProcessCharacter(TrackerData)
                ElseIf bolDataByte Then
                    ProcessDataByte(TrackerData)
                Else
                    ProcessCharacter(TrackerData)
                End If
            ElseIf bolPingDisplay Then
                ' With the high bit clear the byte prints as a character (65 shows "A"); with it
                ' set, e.g. 133, the byte is shown as a line reading.
                If (TrackerData.bytData And &H80) = 0 Then
                    ProcessCharacter(TrackerData)
                Else
                    ProcessDataByte(TrackerData)
                End If
            End If
        End While
        Timer1.Enabled = True
    End Sub

    Private Sub ProcessCharacter(ByVal TrackerData As clsComPort.structData)
        TextBox1.Text = TextBox1.Text & Chr(TrackerData.bytData)
        If TextBox2.Visible Then
            ' Hex adds no leading zero, so a byte of 10 appears as "  A".
            TextBox2.Text = TextBox2.Text & "  " & Hex(TrackerData.bytData)
        End If
    End Sub

    Private Sub ProcessPing()
        SingleTextbox()

        TextBox1.AppendText(".")
    End Sub
    Private Sub ProcessDataByte(ByVal TrackerData As clsComPort.structData)
        ' Shows the state letter and a two-digit line number, e.g. bolState True and intLine 7
        ' give "  H07".
        TextBox1.AppendText(IIf(TrackerData.bolState, "  H", "  L") & Format$(TrackerData.intLine, "00"))
    End Sub

    Private Sub TextBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.Click
        ' Sends the same carriage return that is sent right after a port opens.
        ComPort.WriteCR()
    End Sub
    Private Sub SingleTextbox()
        If TextBox2.Visible Then
            ' TextBox1 grows down to where TextBox2 ended, and this happens only once because
            ' TextBox2 is then hidden.
            TextBox1.Height = TextBox2.Bottom - TextBox1.Top    ' Make the textbox into one large textbox without a gap for textbox2
            TextBox2.Visible = False
        End If
    End Sub
End Class
