' Stand-in for System.IO.Ports.SerialPort, compiled into Comtest off Windows only. Mono's own
' SerialPort cannot run Comtest here (no ReceivedBytesThreshold, no DataReceived, no pseudo-
' terminal), so this one works on a terminal device file, such as one end of a socat pair; the
' Tracker unit is played at the other end. Only the members that Comtest uses are here.
Imports System.IO
Imports System.Text
Imports System.Threading

Namespace Global.System.IO.Ports

    Friend Class SerialPort

        ' The port that has each path open now. A reader still blocked on a stream that was
        ' closed hands the bytes it takes to this port, so none is lost.
        Private Shared Owners As New Dictionary(Of String, SerialPort)

        Private strPortName As String = "COM1"
        Private Reader As FileStream
        Private Writer As FileStream
        Private Received As New Queue(Of Byte)

        Public Property BaudRate As Integer
        Public Property Handshake As Handshake
        Public Property RtsEnable As Boolean
        Public Property DtrEnable As Boolean
        Public Property Parity As Parity
        Public Property DataBits As Integer
        Public Property StopBits As StopBits
        Public Property ReceivedBytesThreshold As Integer

        Public Event DataReceived As SerialDataReceivedEventHandler

        ' The ports are the paths in the SERIAL_PORTS setting, space-separated.
        Public Shared Function GetPortNames() As String()
            Return (If(Environment.GetEnvironmentVariable("SERIAL_PORTS"), "")).Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        End Function

        Public Property PortName As String
            Get
                Return strPortName
            End Get
            Set(ByVal value As String)
                If IsOpen Then Throw New InvalidOperationException("The port is already open.")
                strPortName = value
            End Set
        End Property

        Public ReadOnly Property IsOpen As Boolean
            Get
                Return Writer IsNot Nothing
            End Get
        End Property

        ' A port that another running copy holds is refused, as Windows does.
        Private ReadOnly Property LockFile As String
            Get
                Return Path.Combine(Path.GetTempPath(), strPortName.Replace("/", "_") & ".lock")
            End Get
        End Property

        Public Sub Open()
            If IsOpen Then Throw New InvalidOperationException("The port is already open.")
            If File.Exists(LockFile) Then
                Dim intId As Integer
                If Integer.TryParse(File.ReadAllText(LockFile), intId) AndAlso intId <> Process.GetCurrentProcess().Id Then
                    Try
                        Process.GetProcessById(intId).Dispose()
                        Throw New UnauthorizedAccessException("Access to the port '" & strPortName & "' is denied.")
                    Catch ex As ArgumentException
                        ' That copy has ended.
                    End Try
                End If
            End If
            ' A missing path throws FileNotFoundException, an IOException, as a missing port does.
            Reader = New FileStream(strPortName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
            Writer = New FileStream(strPortName, FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
            File.WriteAllText(LockFile, Process.GetCurrentProcess().Id.ToString())
            SyncLock Owners
                Owners(strPortName) = Me
            End SyncLock

            Dim ReadStream As FileStream = Reader
            Dim strPath As String = strPortName
            Dim ReadThread As New Thread(Sub() ReadLoop(ReadStream, strPath))
            ReadThread.IsBackground = True
            ReadThread.Start()
        End Sub

        Private Shared Sub ReadLoop(ByVal ReadStream As FileStream, ByVal strPath As String)
            Dim bytBuffer(4095) As Byte
            Dim intCount As Integer
            Dim Owner As SerialPort = Nothing

            Try
                Do
                    intCount = ReadStream.Read(bytBuffer, 0, bytBuffer.Length)
                    If intCount <= 0 Then Exit Do
                    SyncLock Owners
                        Owners.TryGetValue(strPath, Owner)
                    End SyncLock
                    If Owner IsNot Nothing Then Owner.Receive(bytBuffer, intCount)
                Loop
            Catch ex As Exception
                ' The stream was closed.
            End Try
        End Sub

        Private Sub Receive(ByVal bytBuffer() As Byte, ByVal intCount As Integer)
            SyncLock Received
                For i As Integer = 0 To intCount - 1
                    Received.Enqueue(bytBuffer(i))
                Next
            End SyncLock
            ' SerialDataReceivedEventArgs has no public constructor.
            RaiseEvent DataReceived(Me, Nothing)
        End Sub

        Public Sub Close()
            If Not IsOpen Then Exit Sub
            SyncLock Owners
                If Owners.ContainsKey(strPortName) AndAlso Owners(strPortName) Is Me Then Owners.Remove(strPortName)
            End SyncLock
            Writer.Close()
            Reader.Close()
            Writer = Nothing
            Reader = Nothing
            If File.Exists(LockFile) Then File.Delete(LockFile)
        End Sub

        Public ReadOnly Property BytesToRead As Integer
            Get
                SyncLock Received
                    Return Received.Count
                End SyncLock
            End Get
        End Property

        Public Function ReadByte() As Integer
            SyncLock Received
                If Received.Count = 0 Then Return -1
                Return Received.Dequeue()
            End SyncLock
        End Function

        Public Sub Write(ByVal text As String)
            If Not IsOpen Then Throw New InvalidOperationException("The port is closed.")
            Dim bytData() As Byte = Encoding.ASCII.GetBytes(text)
            Writer.Write(bytData, 0, bytData.Length)
            Writer.Flush()
        End Sub
    End Class

End Namespace
