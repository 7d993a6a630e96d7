' Stand-in for the fiscal device (cash register or fiscal printer) that RALDADOR programs and
' reads over RS-232; no such device is attached to these machines. It listens on the device end
' of a pseudo-terminal pair (stubs/fiscal-link.sh), speaks the link layer of Rs232ZenlavexProtocol
' and answers each command from what it keeps in memory: header, VAT rates, the day's receipts, Z
' reports with their files and fiscal-memory records.
' Start: FiscalDevice.exe <device end> [family S|E] [serial] [model]
' Its console is its display and keypad: it shows each command and reply, the customer display
' and each Z report's signature; a line typed there is a key: F sends the fiscal memory as text
' unasked, N puts noise on the next request and reply, E and a code (E147) refuses the next
' request with that code, U pulls the cable out or plugs it back in, Q switches the device off.
Imports System.Collections.Concurrent
Imports System.Collections.Generic
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Module FiscalDevice

    Const STX As Byte = 2, ETX As Byte = 3, ENQ As Byte = 5, ACK As Byte = 6, NAK As Byte = &H15

    ' One stream a direction: a FileStream read on one thread and written on another sends its
    ' read buffer back out.
    Private Port, PortIn As FileStream
    Private ReadOnly Incoming As New BlockingCollection(Of Byte)
    ' The device's code page, Greek 1253, for what it gets, keeps, shows and sends.
    Private ReadOnly Greek As Encoding = Encoding.GetEncoding(1253)
    Private Family As String = "S"
    Private Serial As String = "DCD12345678"
    Private Model As String = "FISCAL BOX DM 2000"
    Private Const Version As String = "1.00"
    Private NoiseIn, NoiseOut, Unplugged As Boolean
    Private Fault As Integer
    Private Held As Integer = -1

    Private Header() As String = {"1", "", "1", "", "1", "", "1", "", "1", "", "1", "", "1", "", "1", ""}
    Private Rates() As String = {"6.00", "13.00", "23.00", "36.00", "0.00"}
    ' Fiscal memory: one list of records a type, each record its fields from the date on.
    Private ReadOnly Records(7) As List(Of String())
    ' Z reports: their files as name, text pairs, for a later reading through "@/n/".
    Private ReadOnly ZFiles As New List(Of List(Of String()))
    Private ReadOnly Transfer As New Queue(Of String)
    Private ZeroPending, AwaitingTransfer As Boolean
    Private ResendZ As Integer

    ' The day since the last Z: receipts and totals, and the receipt being rung up.
    Private Journal As New StringBuilder
    Private Receipt As StringBuilder
    Private ReceiptTotal As Decimal
    Private ReceiptVat(4) As Decimal
    Private DayReceipts, DaySaleLines, DayPayments As Integer
    Private DayTotal As Decimal
    Private DayVat(4) As Decimal

    Sub Main(ByVal args() As String)
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.InvariantCulture
        ' The console is the technician's terminal, which shows UTF-8 whatever the locale.
        Console.OutputEncoding = New UTF8Encoding(False)
        If args.Length > 1 Then Family = args(1).ToUpper
        If args.Length > 2 Then Serial = args(2)
        If args.Length > 3 Then Model = args(3)
        For k = 0 To 7
            Records(k) = New List(Of String())
        Next
        PortIn = New FileStream(args(0), FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
        Port = New FileStream(args(0), FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
        Dim reader As New Threading.Thread(AddressOf ReadPort) With {.IsBackground = True}
        reader.Start()
        Dim keypad As New Threading.Thread(AddressOf ReadKeypad) With {.IsBackground = True}
        keypad.Start()
        Console.WriteLine("device {0} {1} {2} ready", Family, Serial, Model)
        Do
            Select Case NextByte(-1)
                Case ENQ
                    Send(ACK)
                Case STX
                    Dim first As Integer = NextByte(500)
                    If first = 0 OrElse first = 1 Then ShowDisplay(first) Else Request(first)
                Case 16
                    ' The status query 16, 4, 1: paper present, printer on line.
                    If NextByte(500) = 4 AndAlso NextByte(500) = 1 Then Send(&H12)
            End Select
        Loop
    End Sub

    Private Sub ReadPort()
        Do
            Dim b As Integer = PortIn.ReadByte()
            If b < 0 Then Exit Do
            If Not Unplugged Then Incoming.Add(CByte(b))
        Loop
    End Sub

    Private Sub ReadKeypad()
        Do
            Dim key As String = Console.ReadLine()
            If key Is Nothing Then Exit Sub
            Select Case key.Trim.ToUpper
                Case "F"
                    SendFiscalMemory()
                Case "N"
                    NoiseIn = True : NoiseOut = True
                Case "U"
                    Unplugged = Not Unplugged
                    Console.WriteLine(If(Unplugged, "cable pulled", "cable plugged in"))
                Case "Q"
                    Environment.Exit(0)
                Case Else
                    If key.Trim.ToUpper.StartsWith("E") AndAlso IsNumeric(key.Trim.Substring(1)) Then
                        Fault = CInt(key.Trim.Substring(1))
                        Console.WriteLine("next request refused: {0}", Fault)
                    End If
            End Select
        Loop
    End Sub

    ''' <summary>Next byte from the host, or -1 when none comes within timeout ms (-1: wait).</summary>
    Private Function NextByte(ByVal timeout As Integer) As Integer
        Dim b As Byte
        If Held >= 0 Then
            b = CByte(Held)
            Held = -1
            Return b
        End If
        If Incoming.TryTake(b, timeout) Then Return b
        Return -1
    End Function

    Private Sub Send(ByVal ParamArray data() As Byte)
        SyncLock Incoming
            Port.Write(data, 0, data.Length)
            Port.Flush()
        End SyncLock
    End Sub

    Private Function CheckSum(ByVal data() As Byte, ByVal count As Integer) As Integer
        Dim sum As Integer = 0
        For i = 0 To count - 1
            sum = (sum + data(i)) Mod 256
        Next
        Return sum Mod 100
    End Function

    ''' <summary>A request frame after STX: payload and two checksum digits up to ETX,
    ''' acknowledged and answered, or refused with NAK for the host to send again.</summary>
    Private Sub Request(ByVal first As Integer)
        Dim frame As New List(Of Byte)
        Dim b As Integer = first
        While b >= 0 AndAlso b <> ETX
            frame.Add(CByte(b))
            b = NextByte(500)
        End While
        Dim data() As Byte = frame.ToArray
        If b < 0 OrElse data.Length < 2 OrElse NoiseIn OrElse CheckSum(data, data.Length - 2) <> Val(Greek.GetString(data, data.Length - 2, 2)) Then
            NoiseIn = False
            Console.WriteLine("request refused: checksum")
            Send(NAK)
            Exit Sub
        End If
        Send(ACK)
        Dim command As String = Greek.GetString(data, 0, data.Length - 2)
        Console.WriteLine("< " & command)
        If Fault > 0 Then Answer(Refuse(Fault)) : Fault = 0 : Exit Sub
        Try
            Answer(Execute(command))
        Catch ex As IndexOutOfRangeException
            Answer(Refuse(1))
        End Try
    End Sub

    ''' <summary>Sends the reply frame, again on NAK, up to three times. The host's ACK ends the
    ''' exchange; any other byte already begins the next one and is kept for it.</summary>
    Private Sub Answer(ByVal body As String)
        Console.WriteLine("> " & body)
        Dim data() As Byte = Greek.GetBytes(body & "/")
        Dim check() As Byte = Greek.GetBytes(CheckSum(data, data.Length).ToString("00"))
        For attempt = 1 To 3
            Dim sent() As Byte = CType(data.Clone, Byte())
            If NoiseOut Then sent(0) = sent(0) Xor CByte(1) : NoiseOut = False
            Send(STX)
            Send(sent)
            Send(check(0), check(1), ETX)
            Dim b As Integer = NextByte(1000)
            If b <> NAK Then
                If b <> ACK Then Held = b
                Exit Sub
            End If
            Console.WriteLine("reply refused: checksum")
        Next
    End Sub

    ''' <summary>The customer display: line number, text in code page 737 padded to 16, ETX.</summary>
    Private Sub ShowDisplay(ByVal line As Integer)
        Dim text As New List(Of Byte)
        Dim b As Integer = NextByte(500)
        While b >= 0 AndAlso b <> ETX
            text.Add(CByte(b))
            b = NextByte(500)
        End While
        Console.WriteLine("display {0}: {1}", line, Encoding.GetEncoding(737).GetString(text.ToArray))
    End Sub

    Private Function Reply(ByVal ParamArray fields() As String) As String
        Dim body As String = String.Format("00/00/{0}", If(Receipt Is Nothing, "00", "01"))
        If fields.Length > 0 Then body &= "/" & String.Join("/", fields)
        Return body
    End Function

    Private Function Refuse(ByVal code As Integer) As String
        Return String.Format("{0:X2}/00/{1}", code, If(Receipt Is Nothing, "00", "01"))
    End Function

    Private Function Execute(ByVal command As String) As String
        Dim f() As String = command.Split("/"c)
        Select Case f(0)
            Case "a"
                If Family = "E" Then Return Reply(Serial.Substring(3), Model, Serial)
                Return Reply(Serial)
            Case "v"
                If Family = "E" Then Return Reply(Version)
                Return Reply(Serial, Model, Version)
            Case "t"
                Return Reply(Now.ToString("ddMMyy"), Now.ToString("HHmmss"))
            Case "h"
                Return Reply(Header)
            Case "H"
                If f.Length < 17 Then Return Refuse(1)
                Array.Copy(f, 1, Header, 0, 16)
                Dim fields As New List(Of String) From {"8"}
                fields.AddRange(Header)
                AddRecord(0, 0, fields.ToArray)
                Return Reply()
            Case "e"
                Return Reply(Rates)
            Case "b"
                If f.Length < 6 Then Return Refuse(1)
                For i = 1 To 5
                    If Not IsNumeric(f(i)) Then Return Refuse(5)
                Next
                Array.Copy(f, 1, Rates, 0, 5)
                ' Rates A to D as digits with two implied decimals, rate E as kept.
                Dim digits As New List(Of String)(From r In Rates.Take(4) Select CInt(Val(r) * 100).ToString("0000"))
                digits.Add(Rates(4))
                AddRecord(3, 4, digits.ToArray)
                Return Reply()
            Case "3"
                Return Sale(f)
            Case "5"
                If Receipt Is Nothing Then Return Refuse(63)
                Dim paid As Decimal = If(Val(f(4)) = 0, ReceiptTotal, CDec(Val(f(4))))
                Receipt.AppendFormat("CASH {0:0.00}" & vbCrLf, paid)
                DayPayments += 1
                Return Reply()
            Case "O"
                If Receipt Is Nothing Then Return Refuse(63)
                DayReceipts += 1
                Journal.AppendFormat("RECEIPT {0:0000}" & vbCrLf, DayReceipts).Append(Receipt).AppendFormat("TOTAL {0:0.00}" & vbCrLf, ReceiptTotal)
                DayTotal += ReceiptTotal
                For i = 0 To 4
                    DayVat(i) += ReceiptVat(i)
                Next
                Receipt = Nothing
                Return Reply()
            Case "L"
                Return Reply()
            Case "A"
                Dim z As Integer = ResendZ
                If z = 0 Then
                    If DayReceipts = 0 AndAlso Not ZeroPending Then ZeroPending = True : Return Refuse(128)
                    z = IssueZ()
                End If
                ResendZ = 0
                QueueFiles(z)
                Return Reply(ZFiles(z - 1).Count.ToString, z.ToString)
            Case "@"
                If Val(f(1)) < 1 OrElse Val(f(1)) > ZFiles.Count Then Return Refuse(21)
                ResendZ = CInt(Val(f(1)))
                Return Reply()
            Case "Q"
                If Transfer.Count = 0 Then Return Refuse(30)
                Return Reply(Transfer.Dequeue())
            Case "x"
                Return EcrCommand(f(1))
            Case "g"
                ' Each type's block: type, stored, room for, corrupt, valid.
                Dim room() As Integer = If(Family = "E", {50, 20, 100, 0, 30, 1800, 3650, 7300}, {50, 20, 100, 30, 1800, 3650, 3650, 1000})
                Dim summary As New List(Of String)
                For k = 0 To 7
                    summary.AddRange({k.ToString, Records(k).Count.ToString, room(k).ToString, "0", Records(k).Count.ToString})
                Next
                Return Reply(summary.ToArray)
            Case "r"
                Dim kind As Integer = CInt(Val(f(1))), n As Integer = CInt(Val(f(2)))
                If kind > 7 OrElse n >= Records(kind).Count Then Return Refuse(13)
                Dim fields As New List(Of String) From {n.ToString("0000")}
                fields.AddRange(Records(kind)(n))
                Return Reply(fields.ToArray)
        End Select
        Return Refuse(6)
    End Function

    ''' <summary>"x/2/0/" and "x/5/0/": the signature accepted or refused; "x/7///" a Z report and
    ''' "x/10///" its files' transfer confirmed, as an ECR takes them.</summary>
    Private Function EcrCommand(ByVal kind As String) As String
        Select Case kind
            Case "2", "5"
                AddRecord(If(kind = "2", 6, 7), 7, If(kind = "2", "1", "0"))
                Return Reply()
            Case "7"
                If DayReceipts = 0 AndAlso Not ZeroPending Then ZeroPending = True : Return Refuse(&H46)
                IssueZ()
                AwaitingTransfer = True
                Return Refuse(&H4F)
            Case "10"
                If Not AwaitingTransfer Then Return Refuse(30)
                AwaitingTransfer = False
                AddRecord(6, 7, "1")
                Return Reply()
        End Select
        Return Refuse(6)
    End Function

    Private Function Sale(ByVal f() As String) As String
        If f.Length < 10 Then Return Refuse(1)
        Dim vat As Integer = Array.FindIndex(Rates, Function(r) Val(r) = Val(f(9)))
        If vat < 0 Then Return Refuse(39)
        Dim amount As Decimal = Math.Round(CDec(Val(f(6)) * Val(f(7))), 2)
        If amount <= 0 Then Return Refuse(78)
        If Receipt Is Nothing Then
            Receipt = New StringBuilder
            ReceiptTotal = 0
            ReceiptVat = New Decimal(4) {}
        End If
        Receipt.AppendFormat("{0} DEPT {1} {2:0.000} X {3:0.00} = {4:0.00} {5}" & vbCrLf, f(3), f(8), Val(f(6)), Val(f(7)), amount, "ABCDE"(vat))
        ReceiptTotal += amount
        ReceiptVat(vat) += amount
        DaySaleLines += 1
        Return Reply()
    End Function

    ''' <summary>Closes the day into the next Z: its two files (the day's receipts and the Z
    ''' totals), its record and the day signature, the SHA-1 of the files' text.</summary>
    Private Function IssueZ() As Integer
        Dim z As Integer = ZFiles.Count + 1
        Dim name As String = String.Format("{0}_{1:0000}_", Serial, z)
        Dim totals As New StringBuilder
        totals.AppendFormat("Z {0:0000} {1:dd-MM-yy HH:mm:ss}" & vbCrLf & "RECEIPTS {2}" & vbCrLf & "TOTAL {3:0.00}" & vbCrLf, z, Now, DayReceipts, DayTotal)
        For i = 0 To 4
            totals.AppendFormat("VAT {0} {1} {2:0.00}" & vbCrLf, "ABCDE"(i), Rates(i), DayVat(i))
        Next
        Dim files As New List(Of String()) From {New String() {name & "a.txt", If(Journal.Length = 0, "NO SALES" & vbCrLf, Journal.ToString)},
                                                 New String() {name & "b.txt", totals.ToString}}
        ZFiles.Add(files)
        Dim signature As String = BitConverter.ToString(SHA1.Create.ComputeHash(Greek.GetBytes(files(0)(1) & files(1)(1)))).Replace("-", "")
        Console.WriteLine("Z {0} SIGNATURE {1}", z, signature)
        Dim record As New List(Of String) From {DayReceipts.ToString, DayTotal.ToString("0.00")}
        record.AddRange(From v In DayVat Select v.ToString("0.00"))
        record.AddRange({DaySaleLines.ToString, DayPayments.ToString, files.Count.ToString})
        AddRecord(4, 5, record.ToArray)
        AddRecord(5, 6, signature, files.Count.ToString)
        Journal = New StringBuilder
        DayReceipts = 0 : DaySaleLines = 0 : DayPayments = 0 : DayTotal = 0
        DayVat = New Decimal(4) {}
        ZeroPending = False
        Return z
    End Function

    ''' <summary>Queues Z z's files for "Q/": 0 a file begins, 1 a piece of its text with no "/",
    ''' 2 it ends, 3 the last file ends.</summary>
    Private Sub QueueFiles(ByVal z As Integer)
        Dim files As List(Of String()) = ZFiles(z - 1)
        Transfer.Clear()
        For i = 0 To files.Count - 1
            Transfer.Enqueue(String.Format("0/{0}/{1}", z, files(i)(0)))
            For p = 0 To files(i)(1).Length - 1 Step 100
                Transfer.Enqueue("1/" & files(i)(1).Substring(p, Math.Min(100, files(i)(1).Length - p)))
            Next
            Transfer.Enqueue(If(i = files.Count - 1, "3", "2"))
        Next
    End Sub

    ''' <summary>Adds a fiscal-memory record under its type in family S or in family E, dated
    ''' now and under the Z it belongs to (the last Z, or the day's Z still to come).</summary>
    Private Sub AddRecord(ByVal typeS As Integer, ByVal typeE As Integer, ByVal ParamArray fields() As String)
        Dim z As Integer = If(typeS >= 4, ZFiles.Count, ZFiles.Count + 1)
        Dim record As New List(Of String) From {Now.ToString("ddMMyy"), Now.ToString("HHmmss"), z.ToString}
        record.AddRange(fields)
        Records(If(Family = "E", typeE, typeS)).Add(record.ToArray)
    End Sub

    ''' <summary>The keypad's fiscal-memory print, sent as text through the port.</summary>
    Private Sub SendFiscalMemory()
        Dim text As New StringBuilder
        text.AppendFormat("FISCAL MEMORY {0}" & vbCrLf, Serial)
        For k = 0 To 7
            For n = 0 To Records(k).Count - 1
                text.AppendFormat("{0} {1:0000} {2}" & vbCrLf, k, n, String.Join(" ", Records(k)(n)))
            Next
        Next
        Dim data() As Byte = Greek.GetBytes(text.ToString)
        Send(data)
        Console.WriteLine("fiscal memory sent: {0} bytes", data.Length)
    End Sub

End Module
