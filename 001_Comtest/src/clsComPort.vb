' Wraps one serial port: on each receive event it reads every waiting byte into a circular buffer,
' together with a shared timestamp, seconds value, daylight-saving flag and a decoded line number
' and state. Callers poll DataAvailable and then call GetData to take entries in arrival order.
' The receive handler moves the put index and GetData moves the get index, so those two indices
' are the state both sides share. Open must run first, because it sizes the buffer and resets both
' indices. Caught failures are put in front of strError instead of being thrown.
Option Strict Off
Option Explicit On


Public Class clsComPort


#Region " Private Data Variables "
    Private Const MODULENAME As String = "clsComPort"

    Private Const DEFAULT_BAUD_RATE As Integer = 19200
    ''' <summary>
    ''' ReDim with this value gives slots 0 through 500, and the indices wrap from 500 back to 0.
    ''' One slot always stays unused so that equal indices can mean empty, which leaves room for at
    ''' most 500 unread entries.
    ''' </summary>
    Private Const BUFFER_SIZE As Integer = 500

    Private WithEvents ComPort As New System.IO.Ports.SerialPort

    ''' <summary>
    ''' intPut is the slot written last and intGet the slot read last; when they are equal the
    ''' buffer is empty.
    ''' </summary>
    Private Structure structBuffer
        Dim intPut As Integer
        Dim intGet As Integer
        Dim sData() As structData
    End Structure

    Public Structure structData
        Dim bytData As Byte
        Dim intLine As Integer
        Dim bolState As Boolean
        Dim dteTimestamp As Date
        Dim dblSeconds As Double
        Dim bolDST As Boolean
    End Structure

    Private sSerialBuffer As structBuffer
#End Region

#Region " Methods "
    ''' <summary>
    ''' Returns True only if an open and close at the default rate both succeed; any exception
    ''' leaves False. It also leaves PortName set on the shared port.
    ''' </summary>
    Public Function ComPortAvailable(ByVal strPortname As String) As Boolean

        ComPortAvailable = False

        Try

            With ComPort
                .PortName = strPortname
                .BaudRate = DEFAULT_BAUD_RATE
                .Open()
                .Close()
            End With

            ComPortAvailable = True

        Catch ex As System.IO.IOException
            ' Non existant serial port.
        Catch ex2 As System.InvalidOperationException
            ' Serial port in use.
        Catch ex3 As Exception
        End Try

    End Function

    Public Function Open(ByVal strPortname As String) As Boolean
        Return Open(strPortname, DEFAULT_BAUD_RATE)
    End Function

    ''' <summary>
    ''' The Long baud rate is assigned to the Integer BaudRate property, which Option Strict Off
    ''' allows. Only IOException is caught here.
    ''' </summary>
    Public Function Open(ByVal strPortname As String, ByVal lngBaudRate As Long) As Boolean
        Open = False

        Try
            With ComPort
                .PortName = strPortname
                .BaudRate = lngBaudRate
                .Handshake = System.IO.Ports.Handshake.None
                .RtsEnable = True
                .DtrEnable = True
                .Parity = IO.Ports.Parity.None
                .DataBits = 8
                .StopBits = IO.Ports.StopBits.One
                ' With a threshold of 1, the DataReceived event fires as soon as any byte arrives.
                .ReceivedBytesThreshold = 1
            End With

            sSerialBuffer.intPut = 0
            sSerialBuffer.intGet = 0
            ' The buffer is reset before the port opens, so the first event writes into a clean
            ' buffer.
            ReDim sSerialBuffer.sData(BUFFER_SIZE)

            ComPort.Open()

            Open = True

        Catch ex As System.IO.IOException
            strError = "clsComPort.Open:" & vbTab & ex.Message & vbTab & strError
        End Try


    End Function

    Public Function Close() As Boolean
        Close = False

        Try
            If ComPort.IsOpen Then
                ComPort.Close()
            End If
            Close = True
        Catch ex As System.IO.IOException
            strError = "clsComPort.Close:" & vbTab & ex.Message & vbTab & strError
        End Try

    End Function

    Public Function DataAvailable() As Boolean
        DataAvailable = False

        If sSerialBuffer.intPut <> sSerialBuffer.intGet Then
            DataAvailable = True
        End If
    End Function

    ''' <summary>
    ''' Moves intGet forward first, wrapping 500 to 0, and then returns that slot. On an empty
    ''' buffer it returns a default structData.
    ''' </summary>
    Public Function GetData() As structData
        'Use DataAvailable first.

        Try
            If sSerialBuffer.intGet <> sSerialBuffer.intPut Then
                sSerialBuffer.intGet = IIf(sSerialBuffer.intGet < BUFFER_SIZE, sSerialBuffer.intGet + 1, 0)
                GetData = sSerialBuffer.sData(sSerialBuffer.intGet)
            End If

        Catch ex As Exception
            strError = "clsComPort.GetData:" & vbTab & ex.Message & vbTab & strError
        End Try


    End Function
#End Region

#Region " Events "

    Private Sub ComPort_DataReceived(ByVal sender As Object, ByVal e As IO.Ports.SerialDataReceivedEventArgs) Handles ComPort.DataReceived
        ' These Static flags keep their value across events; once set, they stay True for the life
        ' of the object.
        Static bolAddressMode As Boolean = False        'Device address is active?
        Static bolDataMode As Boolean = False           'Data value is active?

        Dim bytData As Byte
        Dim dteTimestamp As Date
        Dim intPtr As Integer

        Try
            ' Every byte drained in this event shares a single timestamp.
            dteTimestamp = Now
            While ComPort.BytesToRead > 0

                bytData = ComPort.ReadByte

                'Find the next location in the buffer to store the data value.  If out of buffer space
                'wrap to the beginning of the buffer.
                intPtr = sSerialBuffer.intPut
                ' Example: if intPut is 500 the next slot is 0, and if intGet is also 0 that
                ' counts as an overflow.
                intPtr = IIf(intPtr < BUFFER_SIZE, intPtr + 1, 0)

                'Test for buffer overflow (data loss!).
                If intPtr = sSerialBuffer.intGet Then
                    ' The raised error jumps to the Catch block, which records it and ends the
                    ' loop. Bytes not yet read stay in the port until a later event.
                    Err.Raise(-1, , "buffer overflow")
                Else
                    With sSerialBuffer.sData(intPtr)
                        .bytData = bytData
                        .dteTimestamp = dteTimestamp
                        ConvertDateToSeconds("ComPort_DataReceived", dteTimestamp, .dblSeconds)
                        .bolDST = DateAndTime.Now.IsDaylightSavingTime()

                        'Test for start of address or data mode.
                        If bytData = 242 Then bolAddressMode = True
                        ' The marker bytes 242 and 243 are 240 or higher, so the decoding below
                        ' skips them. Their slot keeps whatever intLine and bolState it held
                        ' before.
                        If bytData = 243 Then bolDataMode = True

                        'Extract the data.
                        If bytData < 240 Then
                            .intLine = bytData And &H3F         'Data bits for line
                            .bolState = CBool(bytData And &H80) ' State is in the high bit.

                            ' Address mode is checked first, so it wins when both flags are set.
                            ' Bits 1 to 7 become the line (the byte shifted right by one) and bit
                            ' 0 is the state. Example: 11 gives 1+4=5 and state True.
                            If bolAddressMode Then
                                'In the address mode, the data is bit mapped.
                                .intLine = 0
                                If (bytData And &H2S) Then .intLine += 1
                                If (bytData And &H4S) Then .intLine += 2
                                If (bytData And &H8S) Then .intLine += 4
                                If (bytData And &H10S) Then .intLine += 8
                                If (bytData And &H20S) Then .intLine += 16
                                If (bytData And &H40S) Then .intLine += 32
                                If (bytData And &H80S) Then .intLine += 64
                                .bolState = CBool(bytData And &H1S)

                            ElseIf bolDataMode Then
                                .intLine = bytData And &H3F         'Data bits for line
                                .bolState = CBool(bytData And &H40)
                            End If
                        End If


                        ' intPut moves only after the slot is filled, so GetData never sees a
                        ' half-written entry.
                        sSerialBuffer.intPut = intPtr

                    End With 'sSerialBuffer.sData(intPtr)

                End If


            End While

        Catch ex As Exception
            strError = "clsComPort.ComPort_DataReceived:" & vbTab & ex.Message & vbTab & strError
        End Try

    End Sub

    ''' <summary>
    ''' On an IO or invalid-operation error it closes the port quietly and returns the default
    ''' False. Other exceptions pass to the caller.
    ''' </summary>
    Public Function Test() As Boolean
        ' Try writing to the port.

        Try
            ComPort.Write("X")
            Return True
        Catch ex As System.IO.IOException
            If ComPort.IsOpen Then
                Try
                    ComPort.Close()
                Catch ex2 As System.IO.IOException

                Catch ex3 As System.InvalidOperationException

                End Try
            End If
        Catch ex As System.InvalidOperationException
            If ComPort.IsOpen Then
                Try
                    ComPort.Close()
                Catch ex2 As System.IO.IOException

                Catch ex3 As System.InvalidOperationException

                End Try
            End If
        End Try

    End Function

    Public Sub WriteCR()
        ' No exception handling here: a closed port makes this throw to the caller.
        ComPort.Write(vbCr)
    End Sub
#End Region


End Class
