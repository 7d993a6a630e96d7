' Drives a serial-attached device over a framed protocol. OpenPort configures and opens m_Port,
' and every other method checks IsOpen before touching it. Command_Request runs a whole exchange:
' it clears the link with CAN and ENQ, sends the request as STX, payload, two-digit checksum, ETX
' through sendrequest, then reads, checks and acknowledges the framed reply. The wait helpers
' (waitc, waitfor, sbuff) busy-poll BytesToRead against Environment.TickCount and share the buff
' field. Zenlavex_LCD_Print and the SputC overloads write straight to the port without that
' handshake.
Imports System.IO.Ports
Imports System.Threading
Imports System.Text

Public Class Rs232ZenlavexProtocol

    ''' <summary>
    ''' Holds 256 slots, indexes 0 to 255, so any Byte error code can index it directly.
    ''' </summary>
    Public ErrorDescription(255) As String

    ''' <summary>
    ''' Framing and link-control characters. Strings written through them go out in the port's
    ''' Encoding set by OpenPort, where these low codes map to the same single bytes.
    ''' </summary>
    Private STX As String = Chr(&H2)
    Private ETX As String = Chr(&H3)
    Private ENQ As String = Chr(&H5)
    Private ACK As String = Chr(&H6)
    Private NAK As String = Chr(&H15)
    Private CAN As String = Chr(&H18)

    Private buff As Int32
    ''' <summary>
    ''' Count CTS polls inside the RTS-handshake wait: CtsPolls for the string SendData and
    ''' CtsPollsBytes for the byte-array one, so the two overloads keep separate counts.
    ''' </summary>
    Private CtsPolls As Integer = 0
    Private CtsPollsBytes As Integer = 0

    Private PrnMessage As String = "Device not responding." & vbCrLf & "Please check the device and reprint."
    ''' <summary>
    ''' Filled from the last valid reply frame by Command_Request and kept until the next one
    ''' arrives.
    ''' </summary>
    Private ErrorCode, DevStat, AppStat As Byte

    Public Enum PrinterFontType
        NORMAL = 1
        DOUBLE_WIDTH = 2
        DOUBLE_HEIGHT = 3
        DOUBLE_WIDTH_HEIGHT = 4
    End Enum

    Public Enum PrinterStation
        RECEIPT = 1
        JOURNAL = 2
    End Enum

    Public Enum AdjustmentTypes
        DIDSCOUNT = 1
        MARKUP = 2
        COUPON = 3
        TICKET = 4
    End Enum

    Public Enum DrawerTypes
        CashIN = 1
        CashOut = 2
    End Enum

    Public Enum PAD
        Left = 0
        Right = 1
    End Enum

    ''' <summary>
    ''' Chr(line) sends this value as the line byte after STX, so First goes out as 0 and Second as
    ''' 1.
    ''' </summary>
    Public Enum LCDLines
        First = 0
        Second = 1
    End Enum

    Public Enum SaleTypes
        SALE = 1
        VOID = 2
        REFUND = 3
    End Enum

    ' -----------------------------------------------------------------------------------------

    Public Function EnumSerialPorts() As String()
        Return System.IO.Ports.SerialPort.GetPortNames()
    End Function

    ''' <summary>
    ''' Returns False without touching the port when PortName is not among the names GetPortNames
    ''' reports. If the port is already open, none of the settings are changed and the call still
    ''' returns True. Any exception while configuring or opening also gives False.
    ''' </summary>
    Public Function OpenPort(ByVal PortName As String, ByVal BaudRate As Integer, Optional ByVal state As System.IO.Ports.Handshake = System.IO.Ports.Handshake.None) As Boolean
        Dim PortFl As Boolean
        Dim sp() As String
        Dim p As String

        PortFl = False

        Try
            sp = EnumSerialPorts()
            For Each p In sp
                If PortName = p Then
                    PortFl = True
                End If
            Next

            If Not PortFl Then
                Return PortFl
            End If

            If m_Port.IsOpen = False Then
                m_Port.PortName = PortName
                m_Port.BaudRate = BaudRate
                m_Port.Parity = System.IO.Ports.Parity.None
                m_Port.DataBits = 8
                m_Port.StopBits = System.IO.Ports.StopBits.One
                m_Port.ReadBufferSize = 2048
                m_Port.WriteBufferSize = 512
                ' Code page 1253 applies to every String written through Write, including the
                ' framed requests and control characters.
                m_Port.Encoding = System.Text.Encoding.GetEncoding(1253)

                m_Port.DtrEnable = True

                'Allow with cash drawers and other...
                m_Port.Handshake = state
                m_Port.Open()
            End If

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Sub ClosePort()
        If m_Port.IsOpen Then
            m_Port.Close()
        End If
    End Sub

    Public Function IsPortOpened()
        Return m_Port.IsOpen
    End Function

    ''' <summary>
    ''' Busy-polls without sleeping. It returns the byte count as soon as any data is waiting, or 0
    ''' once timeout milliseconds have passed with nothing received.
    ''' </summary>
    Public Function HowManyBytesWaiting(ByVal timeout As Integer) As Integer

        If Not m_Port.IsOpen Then
            Return 0
        End If

        If m_Port.IsOpen Then
            Dim startTime As Integer
            Dim nowTime As Integer

            startTime = Environment.TickCount
            Do
                buff = m_Port.BytesToRead
                If buff > 0 Then
                    Return buff
                End If

                nowTime = Environment.TickCount
            ' Elapsed time is taken modulo 2^32, so it stays right when TickCount wraps.
            Loop Until ((CLng(nowTime) - startTime) And &HFFFFFFFFL) > timeout

        End If

        Return 0
    End Function

    Public Function ReadNumberOfBytes() As String
        If Not m_Port.IsOpen Then
            ' A sentinel string that callers can tell apart from real data, which is "" when
            ' nothing is waiting.
            Return ("COMPORTCLOSED")
        End If

        ' Nothing waiting reads as "", as ReadExisting gives on Windows; Mono's waits for a byte.
        If m_Port.BytesToRead = 0 Then Return ""
        Return m_Port.ReadExisting
    End Function

    ''' <summary>
    ''' On a closed port it returns Nothing, which is False for a Boolean. It only tests whether
    ''' data is waiting and reads nothing, so the caller still has to consume the byte.
    ''' </summary>
    Public Function waitc(ByVal timeout As Integer) As Boolean
        If Not m_Port.IsOpen Then
            Return Nothing
        End If

        If m_Port.IsOpen Then
            Dim startTime As Integer
            Dim nowTime As Integer

            startTime = Environment.TickCount
            Do
                buff = m_Port.BytesToRead
                If buff > 0 Then

                    Return True

                End If

                nowTime = Environment.TickCount
            Loop Until ((CLng(nowTime) - startTime) And &HFFFFFFFFL) > timeout
        End If
        Return False
    End Function

    ''' <summary>
    ''' Reads and consumes exactly one byte whenever one arrives within 50 ms, even when that byte
    ''' does not match b.
    ''' </summary>
    Public Function waitfor(ByVal b As Char) As Boolean
        Dim cc As Char

        If Not m_Port.IsOpen Then Return Nothing

        If Not waitc(50) Then
            Return False
        End If

        cc = Chr(m_Port.ReadByte())

        If b = cc Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns Nothing, which is 0 for a Byte, on a closed port or after 50 ms of silence, so a
    ''' received zero byte looks the same as no byte.
    ''' </summary>
    Public Function sbuff() As Byte
        If Not m_Port.IsOpen Then Return Nothing

        If (waitc(50) = True) Then
            Dim cc As Byte = m_Port.ReadByte()

            Return cc
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Writes one character at a time so the RTS handshake can gate each one. On a closed port it
    ''' returns Nothing, which is False. Any exception makes it wait 1000 ms and then return False.
    ''' </summary>
    Public Function SendData(ByVal s As String) As Boolean
        Dim i As Integer
        Dim byteread As Boolean = True

        If (Not m_Port.IsOpen) Then
            Return Nothing
        End If

        If (s.Length = 0) Then
            Return True
        End If

        Try
            For i = 1 To s.Length

                If m_Port.Handshake = Handshake.RequestToSend Then
                    Do
                        CtsPolls += 1
                        ' Once the count reaches 5000 it drops back to 2005, so it cycles between
                        ' 2005 and 4999 and never meets 2000 again while CTS stays low.
                        If CtsPolls < 5000 Then 'wait constantly
                        Else
                            CtsPolls = 2005
                        End If
                        ' After 2000 polls without CTS, byteread turns False. The loop still waits
                        ' for CTS, but this byte and every later one is skipped and the call
                        ' returns False.
                        If CtsPolls = 2000 Then
                            byteread = False
                        End If
                    Loop Until m_Port.CtsHolding

                    If CtsPolls <> 0 Then
                        CtsPolls = 0
                    End If
                End If

                If (byteread) Then
                    m_Port.Write(s.ToCharArray, i - 1, 1)
                End If
            Next

            Return byteread
        Catch objExc As Exception
            If InStr(objExc.Message, "Safe handle") <> 0 Then

            Else

            End If
            System.Threading.Thread.Sleep(1000)

            byteread = False

            Return byteread
        End Try
    End Function

    ''' <summary>
    ''' Same per-byte gating as the String overload, but it writes raw bytes with no encoding and
    ''' uses its own poll counter.
    ''' </summary>
    Public Function SendData(ByVal s As Byte()) As Boolean
        Dim i As Integer
        Dim byteread As Boolean = True

        If (Not m_Port.IsOpen) Then
            Return Nothing
        End If

        If (s.Length = 0) Then
            Return True
        End If

        Try
            For i = 1 To s.Length

                If m_Port.Handshake = Handshake.RequestToSend Then
                    Do
                        CtsPollsBytes += 1
                        If CtsPollsBytes < 5000 Then 'wait constantly
                        Else
                            CtsPollsBytes = 2005
                        End If
                        If CtsPollsBytes = 2000 Then
                            byteread = False
                        End If
                    Loop Until m_Port.CtsHolding

                    If CtsPollsBytes <> 0 Then
                        CtsPollsBytes = 0
                    End If
                End If

                If (byteread) Then
                    m_Port.Write(s, i - 1, 1)
                End If
            Next

            Return byteread
        Catch objExc As Exception
            If InStr(objExc.Message, "Safe handle") <> 0 Then

            Else

            End If
            System.Threading.Thread.Sleep(1000)

            byteread = False

            Return byteread
        End Try
    End Function

    ''' <summary>
    ''' Sends the bytes 16, 4, 1 and waits up to 2 s for a one-byte answer. If none comes, it
    ''' returns without reading anything.
    ''' </summary>
    Public Sub PrinterStatus()
        Dim bB As Byte
        Dim bits() As Byte
        Dim sB() As Byte = {16, 4, 1}

        SputC(sB)
        If Not waitc(2000) Then
            Exit Sub
        End If

        bB = m_Port.ReadByte
        ' Byte2Bin gives the bits most significant first, so index 3 holds the bit worth 16.
        bits = Byte2Bin(bB)

        If bits(3) > 0 Then
            'Print OK
        Else
            'Print Problems
        End If
    End Sub

    ''' <summary>
    ''' Writes the bytes one per call, with no handshake wait.
    ''' </summary>
    Public Sub SputC(ByVal s() As Byte)
        Dim i As Integer

        If Not m_Port.IsOpen Then Exit Sub

        For i = 1 To s.Length
            m_Port.Write(s, i - 1, 1)
        Next
    End Sub

    Public Sub SputC(ByVal s As String)
        Dim i As Integer

        If Not m_Port.IsOpen Then Exit Sub

        For i = 1 To s.Length

            ' With RTS handshaking, waits for CTS with no timeout, as SendData does.
            While m_Port.Handshake = Handshake.RequestToSend AndAlso Not m_Port.CtsHolding
            End While

            m_Port.Write(s.ToCharArray, i - 1, 1)
        Next
    End Sub

    ''' <summary>
    ''' Only one byte is sent. With VB's default overflow checks, a value outside 0 to 255 throws
    ''' OverflowException when it is assigned to v(0).
    ''' </summary>
    Public Sub SputC(ByVal s As Integer)
        Dim v(1) As Byte
        v(0) = s

        If Not m_Port.IsOpen Then Exit Sub

        m_Port.Write(v, 0, 1)
    End Sub

    Public Sub Zenlavex_LCD_Print(ByVal line As LCDLines, ByVal s As String)
        Dim b() As Byte
        Dim i As Integer

        If (Not m_Port.IsOpen) Then
            Exit Sub
        End If

        ' The text goes out as raw code page 737 bytes, while STX, the line byte, the padding and
        ' ETX go out through the port's own encoding.
        b = ConvertToOEM(s)


        m_Port.Write(Me.STX & Chr(line))
        m_Port.Write(b, 0, b.Length)
        ' Short text is padded with spaces to 16 bytes. Longer text is sent in full and is not
        ' cut.
        If b.Length < 16 Then
            For i = 1 To (16 - b.Length)
                m_Port.Write(" ")
            Next
        End If
        m_Port.Write(ETX)
    End Sub

    Public Function ConvertToOEM(ByRef sData As String) As Byte()
        Dim oEncoding As System.Text.Encoding = System.Text.Encoding.GetEncoding(737)
        Dim oUnicode As System.Text.Encoding = System.Text.Encoding.Unicode
        Dim arrOEM() As Byte
        Dim arrUnicode() As Byte
        arrUnicode = oUnicode.GetBytes(sData)
        arrOEM = System.Text.Encoding.Convert(oUnicode, oEncoding, arrUnicode)
        Return arrOEM
    End Function

    ''' <summary>
    ''' The checksum is the byte sum kept modulo 256, then taken modulo 100 and sent as two ASCII
    ''' digits. For example, "AB" gives 65+66 = 131, which becomes 31 and is sent as "31". The frame
    ''' is sent up to 3 times, and each try waits 3 s for a reply byte. Only ACK returns 1; any
    ''' other byte is consumed and the frame is resent. After 3 failed tries it returns 0.
    ''' </summary>
    Public Function sendrequest(ByVal s() As Byte) As Byte
        Dim i As Integer
        Dim SCHECK As Integer = 0
        Dim chk As String
        Dim attempts As Integer
        Dim reading As Char

        If Not m_Port.IsOpen Then Return Nothing

        For i = 0 To s.Length - 1
            SCHECK = SCHECK + s(i)
            SCHECK = SCHECK Mod 256
        Next
        SCHECK = SCHECK Mod 100
        chk = Format(SCHECK, "00")


        For attempts = 1 To 3

            SendData(STX)
            SendData(s)
            SendData(chk & ETX)
            If waitc(3000) Then

                reading = Chr(m_Port.ReadByte)

                If reading = ACK Then
                    Return 1
                End If
            End If
        Next

        Return 0
    End Function

    ''' <summary>
    ''' Same checksum and retry rules as the byte-array overload. Here the checksum uses Asc of each
    ''' character, and the whole frame goes out in one Write using the port encoding.
    ''' </summary>
    Public Function sendrequest(ByVal s As String) As Byte
        Dim i As Integer
        Dim SCHECK As Integer = 0
        Dim chk As String
        Dim attempts As Integer
        Dim reading As Char

        Dim length As Integer = Len(s)

        If Not m_Port.IsOpen Then Return Nothing

        For i = 1 To length
            SCHECK = SCHECK + Asc(Mid(s, i, 1))
            SCHECK = SCHECK Mod 256
        Next
        SCHECK = SCHECK Mod 100
        chk = Format(SCHECK, "00")

        For attempts = 1 To 3
            m_Port.Write(STX & s & chk & ETX)

            If waitc(3000) Then
                reading = Chr(m_Port.ReadByte)

                If reading = ACK Then
                    Return 1
                End If

            End If
        Next
        Return 0
    End Function

    Public Function CTS() As Boolean
        Return m_Port.CtsHolding
    End Function


    ''' <summary>
    ''' The last two bytes must be the ASCII checksum digits, and everything before them is summed,
    ''' so length must be at least 2. Returns 1 on a match and 0 otherwise.
    ''' </summary>
    Public Function VerifyCheckSUM(ByVal packet As Byte(), ByVal length As Integer) As Integer

        Const maxValue As Integer = 100
        Dim checksum_V As Integer = 0
        Dim checkStr As String = ""
        Dim i As Integer

        checkStr = checkStr & Chr(packet(length - 2))
        checkStr = checkStr & Chr(packet(length - 1))
        For i = 0 To length - 3
            checksum_V += packet(i)
            checksum_V = checksum_V Mod 256
        Next

        checksum_V = checksum_V Mod maxValue

        If checksum_V = Val(checkStr) Then
            Return 1
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Runs the whole exchange: flush the output, CAN, flush the input, ENQ and wait for ACK (up to 3
    ''' tries), then the framed request, then the framed reply. Returns the device error code, 222 if
    ''' the port is closed and 255 on any link failure. reply is only assigned when a valid frame
    ''' arrives.
    ''' </summary>
    Public Function Command_Request(ByVal S As String, ByRef reply As String) As Byte
        Dim passes As Int16 = 0
        Dim attempts, ss As Int16
        Dim scheck As Integer, sk As String
        Dim kar, kar2 As Char
        Dim s2, frame As String

        If Not m_Port.IsOpen Then Return 222
' Jumping back here repeats the exchange from CAN/ENQ. passes counts them, but only the code 14
' retry checks it.
DECISION:
        passes = passes + 1

        ' Each try drops any unsent output, sends CAN, clears stale input and sends ENQ, then
        ' waits 50 ms for one byte. Any byte other than ACK uses up that try.
        For attempts = 1 To 3
            m_Port.DiscardOutBuffer()
            m_Port.Write(CAN)
            m_Port.DiscardInBuffer()
            m_Port.Write(ENQ)

            If waitfor(ACK) Then
                GoTo cont1
            End If
        Next

        Return 255

cont1:
        ' The request is encoded with Encoding.Default here, not with the port's 1253 encoding.
        If sendrequest(System.Text.Encoding.Default.GetBytes(S)) = 0 Then
            Return 255
        End If

        attempts = 1
        Do
            ' A byte other than STX is read and ignored without using up an attempt. The loop only
            ' returns 255 after 5 s with no byte at all.
            If waitc(5000) = False Then
                Return 255
            End If

            kar = Chr(m_Port.ReadByte)

            If kar = STX Then
                frame = ""

                Do
                    If waitc(5000) = False Then
                        m_Port.Write(NAK)
                        GoTo cont2
                    End If

                    kar2 = Chr(m_Port.ReadByte)

                    If kar2 <> ETX Then
                        frame = frame + kar2
                    End If
                Loop While kar2 <> ETX

                ' Eight characters is the shortest reply that holds the three two-digit status
                ' fields.
                If Len(frame) < 8 Then
                    m_Port.Write(NAK)
                    GoTo cont2
                End If

                sk = Microsoft.VisualBasic.Right(frame, 2)
                scheck = 0

                For ss = 1 To Len(frame) - 2
                    s2 = Mid(frame, ss, 1)
                    scheck = scheck + Asc(s2)
                    scheck = scheck Mod 256
                Next
                scheck = scheck Mod 100

                ' Worked example: a reply of "00/01/02/76" sums to 176 over its first nine
                ' characters modulo 256, and 176 modulo 100 is 76, so it matches its last two
                ' digits.
                If scheck <> Val(sk) Then
                    m_Port.Write(NAK)
                    GoTo cont2

                Else
                    ' Drops the two checksum digits and the one character before them. In the
                    ' example this leaves "00/01/02", with hex fields at positions 1, 4 and 7.
                    ' Text that is not hex in those fields makes Convert.ToInt32 throw, and
                    ' nothing here catches it.
                    frame = Mid(frame, 1, Len(frame) - 3)
                    ErrorCode = Convert.ToInt32(Mid(frame, 1, 2), 16)
                    DevStat = Convert.ToInt32(Mid(frame, 4, 2), 16)
                    AppStat = Convert.ToInt32(Mid(frame, 7, 2), 16)

                    ' When the reply is longer than the three fields, reply is the whole frame
                    ' without its checksum. Otherwise it is the three fields joined with "/".
                    If Len(frame) > 8 Then
                        reply = frame
                    Else
                        reply = String.Format("{0}/{1}/{2}", Mid(frame, 1, 2), Mid(frame, 4, 2), Mid(frame, 7, 2))

                    End If

                    ' The reply is acknowledged before the error code is acted on, including when
                    ' the exchange is repeated from DECISION.
                    m_Port.Write(ACK)

                    If ErrorCode = 26 Then 'print out of paper
                        ' passes is not checked on this branch, so the exchange keeps repeating
                        ' for as long as the device answers with 26.
                        GoTo DECISION

                    ElseIf ErrorCode = 14 And passes < 3 Then 'Y2K Firmware updating
                        GoTo DECISION

                    Else
                        Return ErrorCode

                    End If
                End If
cont2:
                ' The NAK, timeout and checksum failures all land here. After three of them the
                ' loop ends and 255 is returned.
                attempts += 1
                If attempts > 3 Then Exit Do
            End If
        Loop

        Return 255

    End Function

    ''' <summary>
    ''' Returns the reply text when Command_Request set one. Otherwise it returns the Byte code
    ''' converted to text, for example "255" or "222".
    ''' </summary>
    Public Function Rs232Packet(ByVal Packet As String) As String
        Dim retstring As String = ""
        Dim reply As String = ""

        retstring = Command_Request(Packet, reply)

        If reply.Length > 0 Then
            Return reply
        Else
            Return retstring
        End If

    End Function

    ' ------------------------------------------------
    Private Sub Rs232ZenlavexProtocol_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Removes the handler that New adds, so that later LanguageChanged events stop calling
        ' this disposed instance.
        RemoveHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

    Private Sub Rs232ZenlavexProtocol_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Kept hidden, so the instance serves only as a protocol object and not as a visible
        ' control.
        Me.Visible = False
        AddHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

    Protected Overridable Sub ml_UpdateControls()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Rs232ZenlavexProtocol))
    End Sub

    ''' <summary>
    ''' Returns the ASCII digit codes of the 8-bit binary string, most significant bit first. For
    ''' example, 18 gives "00010010", which is 48, 48, 48, 49, 48, 48, 49, 48. An input of 0 fails
    ''' the range check and returns eight 9s instead.
    ''' </summary>
    Private Function Byte2Bin(ByVal bb As Byte) As Byte()
        Dim ris(7) As Byte
        Dim v1 As String
        Dim i As Int16

        For i = 0 To 7
            ris(i) = 9
        Next

        i = bb

        If i > 255 Or i < 1 Then
            Return ris
        End If

        If i >= 128 Then
            i = i - 128
            v1 = "1"
        Else
            v1 = "0"
        End If

        If i >= 64 Then
            i = i - 64
            v1 = v1 & "1"
        Else
            v1 = v1 & "0"
        End If

        If i >= 32 Then
            i = i - 32
            v1 = v1 & "1"
        Else
            v1 = v1 & "0"
        End If


        If i >= 16 Then
            i = i - 16
            v1 = v1 & "1"
        Else
            v1 = v1 & "0"
        End If


        If i >= 8 Then
            i = i - 8
            v1 = v1 & "1"
        Else
            v1 = v1 & "0"
        End If


        If i >= 4 Then
            i = i - 4
            v1 = v1 & "1"
        Else
            v1 = v1 & "0"
        End If


        If i >= 2 Then
            i = i - 2
            v1 = v1 & "1"
        Else
            v1 = v1 & "0"
        End If

        If i >= 1 Then
            i = i - 1
            v1 = v1 & "1"
        Else
            v1 = v1 & "0"
        End If

        Return System.Text.Encoding.Default.GetBytes(v1)
    End Function

End Class
