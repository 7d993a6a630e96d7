' Talks to a fiscal device over the serial port held in SerPort: it connects, identifies the
' device and downloads a Z report. Button4 toggles the link, and on connect FindModel sends "a/",
' "v/" and "t/" to fill the labels and to set the shared flags ECRType, WithoutHeaderButtons and
' CPL. Button4 then uses those flags to show or hide the header and VAT controls before calling
' GetHeader and GetVAT. PrintZ reads ECRType as FindModel last set it, so a device must be
' identified before a report is printed. Its second flow polls "Q/" and writes the data it
' receives into files under Zreports, keeping a SHA-1 of that data for the user to compare.
Imports System.IO
Imports System.IO.Ports
Imports RALDADOR.Rs232ZenlavexProtocol
Imports System.Security.Cryptography
Imports System.Text


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared reply buffer for Command_Request, overwritten by every command; FindModel reads it
    ''' after "a/", and PrintZ after "A/" and "Q/".
    ''' </summary>
    Dim Reply As String

    ''' <summary>
    ''' Shared across all Form1 instances and set only by FindModel; disconnecting clears the labels
    ''' but leaves this value as it was.
    ''' </summary>
    Public Shared SerialNo As String

    ''' <summary>
    ''' Its text gives the port name for OpenPort, and any change to that text closes the port
    ''' (PortCMB_TextChanged).
    ''' </summary>
    Friend WithEvents PortCMB As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents BaudCMB As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ProductRef As System.Windows.Forms.ToolStripLabel
    Friend WithEvents Version As System.Windows.Forms.ToolStripLabel
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents Ttime As System.Windows.Forms.Label
    Friend WithEvents Ddate As System.Windows.Forms.Label
    Friend WithEvents StatusLbl As System.Windows.Forms.ToolStripStatusLabel
    ''' <summary>
    ''' Runs in marquee style only while PrintZ polls for Z data.
    ''' </summary>
    Friend WithEvents prgbar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' CheckBoxesStat handles these boxes in groups of four, one group per position: CheckBox1-4
    ''' for position 1, 5-8 for 2, and so on up to 29-32 for 8.
    ''' </summary>
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox21 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox22 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox23 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox24 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox17 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox18 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox19 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox20 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox13 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox14 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox15 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox16 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox9 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox10 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox11 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox12 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox7 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox8 As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Makes one group of four act like radio buttons: it clears all four boxes of group pos, then
    ''' checks the box for type 1 to 4. Group 1 runs in ascending order (type 1 is CheckBox1);
    ''' groups 2 to 8 run in descending order, so pos 2 with ttype "3" clears 5-8 and checks
    ''' CheckBox6. A pos outside 1-8 changes nothing, and a type of 0 or above 4 leaves the group
    ''' cleared.
    ''' </summary>
    Private Sub CheckBoxesStat(ByVal pos As Integer, ByVal ttype As String)

        ' An empty type becomes "0" so that CInt does not throw, and the group ends up cleared;
        ' any other non-numeric text still throws.
        If ttype = "" Then ttype = "0"
        Dim tartype As Integer = CInt(ttype)

        Select Case pos

            Case 1

                CheckBox1.Checked = False
                CheckBox2.Checked = False
                CheckBox3.Checked = False
                CheckBox4.Checked = False

                If tartype = 1 Then CheckBox1.Checked = True
                If tartype = 2 Then CheckBox2.Checked = True
                If tartype = 3 Then CheckBox3.Checked = True
                If tartype = 4 Then CheckBox4.Checked = True

            Case 2

                CheckBox8.Checked = False
                CheckBox7.Checked = False
                CheckBox6.Checked = False
                CheckBox5.Checked = False

                If tartype = 1 Then CheckBox8.Checked = True
                If tartype = 2 Then CheckBox7.Checked = True
                If tartype = 3 Then CheckBox6.Checked = True
                If tartype = 4 Then CheckBox5.Checked = True

            Case 3

                CheckBox12.Checked = False
                CheckBox11.Checked = False
                CheckBox10.Checked = False
                CheckBox9.Checked = False

                If tartype = 1 Then CheckBox12.Checked = True
                If tartype = 2 Then CheckBox11.Checked = True
                If tartype = 3 Then CheckBox10.Checked = True
                If tartype = 4 Then CheckBox9.Checked = True

            Case 4

                CheckBox16.Checked = False
                CheckBox15.Checked = False
                CheckBox14.Checked = False
                CheckBox13.Checked = False

                If tartype = 1 Then CheckBox16.Checked = True
                If tartype = 2 Then CheckBox15.Checked = True
                If tartype = 3 Then CheckBox14.Checked = True
                If tartype = 4 Then CheckBox13.Checked = True

            Case 5

                CheckBox20.Checked = False
                CheckBox19.Checked = False
                CheckBox18.Checked = False
                CheckBox17.Checked = False

                If tartype = 1 Then CheckBox20.Checked = True
                If tartype = 2 Then CheckBox19.Checked = True
                If tartype = 3 Then CheckBox18.Checked = True
                If tartype = 4 Then CheckBox17.Checked = True

            Case 6

                CheckBox24.Checked = False
                CheckBox23.Checked = False
                CheckBox22.Checked = False
                CheckBox21.Checked = False

                If tartype = 1 Then CheckBox24.Checked = True
                If tartype = 2 Then CheckBox23.Checked = True
                If tartype = 3 Then CheckBox22.Checked = True
                If tartype = 4 Then CheckBox21.Checked = True

            Case 7

                CheckBox28.Checked = False
                CheckBox27.Checked = False
                CheckBox26.Checked = False
                CheckBox25.Checked = False

                If tartype = 1 Then CheckBox28.Checked = True
                If tartype = 2 Then CheckBox27.Checked = True
                If tartype = 3 Then CheckBox26.Checked = True
                If tartype = 4 Then CheckBox25.Checked = True

            Case 8

                CheckBox32.Checked = False
                CheckBox31.Checked = False
                CheckBox30.Checked = False
                CheckBox29.Checked = False

                If tartype = 1 Then CheckBox32.Checked = True
                If tartype = 2 Then CheckBox31.Checked = True
                If tartype = 3 Then CheckBox30.Checked = True
                If tartype = 4 Then CheckBox29.Checked = True

        End Select

    End Sub

    ''' <summary>
    ''' Identifies the connected device and fills the labels. "a/" gives the identity, "v/" the
    ''' firmware and "t/" the date and time. The number of identity fields decides the device
    ''' family. Callers get "" on the normal paths and "---" when the port is closed or the time
    ''' reply is empty; Button4 ignores the result.
    ''' </summary>
    Private Function FindModel() As String

        Dim modelInfo As String
        Dim ecr As String
        Dim ecraprov As String
        Dim ecrfwver As String
        Dim modelsplit() As String


        modelInfo = ""
        ecr = ""
        ecraprov = ""
        ecrfwver = ""


        ' A closed port resets every label to its placeholder and returns before any flag is
        ' touched.
        If SerPort.IsPortOpened = False Then

            ProductRef.Text = ""
            Aprovald.Text = ""
            Serial.Text = ""
            TabPage1.Text = "00000000000"
            Version.Text = "---"
            Ddate.Text = "__/__/____"
            Ttime.Text = "__:__:__"

            modelInfo = "---" : Return modelInfo

        End If

        Dim rv As Integer

        ' Each device sets these afresh, so nothing of an earlier connection carries over.
        ECRType = False : WithoutHeaderButtons = False : CPL = 48

        ' 0 means success; on any other code the labels keep their earlier values, but "t/" is
        ' still sent below.
        rv = SerPort.Command_Request("a/", Reply)

        If (rv = 0) Then

            modelsplit = Reply.Split("/")

            ' A short reply such as "00/1/2/DCD12345678" gives four fields; field 3 is the whole
            ' serial, and its first three letters, "DCD", pick the name and approval.
            If (modelsplit.Length < 5) Then

                ecr = MatchDevice(modelsplit(3).Substring(0, 3), ecraprov)
                Aprovald.Text = ecraprov
                ProductRef.Text = ecr
                ' The serial is shown as the device gives it, prefix included: "DCD12345678".
                Serial.Text = modelsplit(3)
                SerialNo = modelsplit(3)
                TabPage1.Text = SerialNo

                ' The first nine characters of the firmware reply are skipped before it is split;
                ' a reply shorter than nine characters throws here.
                SerPort.Command_Request("v/", ecrfwver)
                modelsplit = ParseSlash(ecrfwver.Substring(9))


                If modelsplit.Length = 0 Then


                Else

                    ' The model name from the firmware reply replaces the name MatchDevice gave,
                    ' and field 2 is taken as the version.
                    ProductRef.Text = Trim(modelsplit(1))
                    Version.Text = modelsplit(2)

                    ' Models not listed keep the 48 that FindModel starts from.
                    If (Trim(modelsplit(1)) = "NCR6011") Or (Trim(modelsplit(1)) = "WINCTH320") Or (Trim(modelsplit(1)) = "MF-EJ320B") Then
                        CPL = 44
                    ElseIf (Trim(modelsplit(1)) = "TEPSON6000NET3") Then
                        CPL = 42
                    End If

                End If

            Else

                ' This family is marked by five or more identity fields; Button4 and PrintZ both
                ' branch on ECRType.
                ECRType = True
                ecr = MatchDevice(modelsplit(5).Substring(0, 3), ecraprov)
                Aprovald.Text = ecraprov
                ProductRef.Text = ecr
                ' The serial is built from the prefix at the start of field 5 and the number in
                ' field 3, so field 5 "DCD..." with field 3 "12345678" gives "DCD12345678", the
                ' same form as the short-reply family.
                Serial.Text = modelsplit(5).Substring(0, 3) & modelsplit(3)
                SerialNo = modelsplit(5).Substring(0, 3) & modelsplit(3)
                TabPage1.Text = SerialNo

                SerPort.Command_Request("v/", ecrfwver)
                modelsplit = ParseSlash(ecrfwver.Substring(9))

                If modelsplit.Length = 0 Then

                Else

                    ' In this family the version is field 0 of the firmware reply.
                    Version.Text = modelsplit(0)

                End If

            End If

        End If

        ' Sent whatever the identity result was. On failure the text from ErrorHnd is dropped, and
        ' the function ends without a Return, so it gives Nothing.
        rv = SerPort.Command_Request("t/", ecrfwver)

        If rv <> 0 Then

            ErrorHnd(rv)

        Else

            modelsplit = ecrfwver.Split("/")

            ' A first field of "4F" returns at once and leaves the date and time labels as they
            ' were.
            If (modelsplit(0) = "4F") Then

                Return modelInfo

            Else

                If modelsplit.Length = 0 Then

                    Version.Text = "---"
                    Ddate.Text = "__/__/____"
                    Ttime.Text = "__:__:__"
                    modelInfo = "---" : Return modelInfo

                Else

                    ' Field 3 is read as three pairs of digits and the last pair gets a "20"
                    ' prefix; field 4 as hours, minutes and seconds, so "093005" shows as
                    ' "09:30:05". Either field shorter than six characters throws.
                    Ddate.Text = String.Format("{0}/{1}/20{2}", modelsplit(3).Substring(0, 2), modelsplit(3).Substring(2, 2), modelsplit(3).Substring(4, 2))
                    Ttime.Text = String.Format("{0}:{1}:{2}", modelsplit(4).Substring(0, 2), modelsplit(4).Substring(2, 2), modelsplit(4).Substring(4, 2))


                End If

                Return modelInfo

            End If

        End If

    End Function


    ''' <summary>
    ''' Maps a three-letter serial prefix to a display name and an approval text by index in two
    ''' parallel arrays, so both arrays must keep the same order and length. "TEP" and "EPS" share
    ''' entry 11, and "GBB" and "TLT" share entry 9. GBB, GAA and TLT also set WithoutHeaderButtons.
    ''' An unknown prefix returns Nothing and leaves APROV as the caller passed it.
    ''' </summary>
    Private Function MatchDevice(ByVal s As String, ByRef APROV As String) As String

        Dim NewecrNames() As String = {"FISCAL BOX DM 2000", _
                                       "INFOCARINA NET i57", _
                                        "DCR ALL IN ONE", _
                                        "DCR STAR 20 PLUS", _
                                        "ALGOBOX Net", _
                                        "CITIZEN FISCAL", _
                                        "RBS MERCATO NET", _
                                        "RBS ELIO WEB", _
                                        "RBS 101 NET", _
                                        "TAXITRONIC (TX40-iSR40)", _
                                          "DIGITAX PRINTER-F1 Plus S", _
                                          "TEPSON 6000 2017"}

        ' Entry i here is the approval text for name i in NewecrNames; the last entry serves as a
        ' placeholder.
        Dim ecrApr() As String = {"15 DCD 513 / 17-12/2013", _
                                  "15 DCX 530 / 30 - 12 - 2013", _
                                  "15 DCF 515 / 17 - 12 - 2013", _
                                  "15 FGE 506 / 13 - 11 - 2013", _
                                  "15 FGG 508 / 13 - 11 - 2013", _
                                  "15 FGH 509 / 13 - 11 - 2013", _
                                  "15 DCV 529 / 30 - 12 - 2013", _
                                  "15 DCM 522 / 17 - 12 - 2013", _
                                   "15 FGB 503 / 13 - 11 - 2013", _
                                   "15 GB581 / 28-06-2017", _
                                   "15 GA580 / 28-06-2017", _
                                    "XX XXXXX / XX-XX-XXXX"}

        Dim res As String

        Select Case s

            Case "DCD"

                APROV = ecrApr(0) : res = NewecrNames(0)

            Case "DCX"

                APROV = ecrApr(1) : res = NewecrNames(1)

            Case "DCF"

                APROV = ecrApr(2) : res = NewecrNames(2)

            Case "FGE"

                APROV = ecrApr(3) : res = NewecrNames(3)

            Case "FGG"

                APROV = ecrApr(4) : res = NewecrNames(4)

            Case "FGH"

                APROV = ecrApr(5) : res = NewecrNames(5)

            Case "DCV"

                APROV = ecrApr(6) : res = NewecrNames(6)

            Case "DCM"

                APROV = ecrApr(7) : res = NewecrNames(7)

            Case "FGB"

                APROV = ecrApr(8) : res = NewecrNames(8)

            Case "GBB"

                APROV = ecrApr(9) : res = NewecrNames(9)
                WithoutHeaderButtons = True

            Case "GAA"

                APROV = ecrApr(10) : res = NewecrNames(10)
                WithoutHeaderButtons = True

            Case "TEP"

                APROV = ecrApr(11) : res = NewecrNames(11)

            Case "EPS"

                APROV = ecrApr(11) : res = NewecrNames(11)


            Case "TLT"

                APROV = ecrApr(9) : res = NewecrNames(9)
                WithoutHeaderButtons = True

        End Select

        Return res

    End Function

    ''' <summary>
    ''' Splits at every "/" and keeps empty pieces, so the result always has at least one element:
    ''' "a/b/" gives {"a","b",""} and "" gives {""}.
    ''' </summary>
    Private Function ParseSlash(ByVal st As String) As String()

        Dim slist As New List(Of String)
        Dim tstr As String

        tstr = ""
        For i = 0 To st.Length - 1

            If (st(i) = "/") Then

                slist.Add(tstr)
                tstr = ""

            Else

                tstr += st(i)

            End If

        Next

        slist.Add(tstr)

        Return slist.ToArray

    End Function


    ''' <summary>
    ''' Appends to the items already present, so a second call lists every port twice.
    ''' </summary>
    Private Sub EnumSerialPorts()

        Dim pn As String()

        pn = SerPort.EnumSerialPorts

        For i = 0 To pn.Length - 1

            PortCMB.Items.Add(pn(i))

        Next

    End Sub

    ''' <summary>
    ''' Fires on selection and on typing alike; it only closes the port and leaves Connected and the
    ''' Button4 caption unchanged.
    ''' </summary>
    Private Sub PortCMB_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PortCMB.TextChanged

        SerPort.ClosePort()

    End Sub

    ''' <summary>
    ''' Has no Handles clause. It sends the same "x/2/0/" that PrintZ sends when the user confirms
    ''' the signature.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If SerPort.IsPortOpened = False Then Exit Sub
        SerPort.Command_Request("x/2/0/", Reply)

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If SerPort.IsPortOpened = False Then Exit Sub
        SerPort.Command_Request("^/", Reply)
    End Sub

    ''' <summary>
    ''' The port is closed first on both paths, so a connect always starts from a closed port and a
    ''' disconnect needs no further port call. On connect the order matters: open, identify with
    ''' FindModel (which sets the flags), set control visibility from those flags, then load the
    ''' header and VAT.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        Me.SerPort.ClosePort()

        ' This button toggles between disconnect and connect.
        If Connected = True Then
            Button4.Text = "Σύνδεση"
            ProductRef.Text = ""
            Aprovald.Text = ""
            Serial.Text = ""
            TabPage1.Text = "00000000000"
            Version.Text = "---"

            Ddate.Text = "__/__/____"
            Ttime.Text = "__:__:__"
            Connected = False

        Else

            ' Val turns baud text such as "9600" into 9600; empty or non-numeric text gives 0.
            Me.SerPort.OpenPort(PortCMB.Text, Val(BaudCMB.Text), Handshake.None)


            ' Connected stays False, so the next click tries to connect again.
            If SerPort.IsPortOpened = False Then

                ProductRef.Text = ""
                Aprovald.Text = ""
                Serial.Text = ""
                TabPage1.Text = "00000000000"
                Version.Text = "---"

                Ddate.Text = "__/__/____"
                Ttime.Text = "__:__:__"

                StatusLbl.Text = "Αδυναμία σύνδεσης συσκευής"

            Else
                ' ECRType and WithoutHeaderButtons, read just below, come from this FindModel
                ' call.
                Connected = True
                Button4.Text = "Αποσύνδεση"
                FindModel()

                ' Devices matched as GBB, GAA or TLT lose the header boxes and GroupBox2, and
                ' Buttons 7, 5, 3 and 2 are disabled, so neither PrintZ nor SetVAT can be started
                ' from the form.
                If WithoutHeaderButtons Then

                    TextBox18.Visible = False
                    TextBox19.Visible = False
                    TextBox18.Visible = False
                    TextBox12.Visible = False
                    CheckBox21.Visible = False
                    CheckBox22.Visible = False
                    CheckBox23.Visible = False
                    CheckBox24.Visible = False
                    CheckBox25.Visible = False
                    CheckBox26.Visible = False
                    CheckBox27.Visible = False
                    CheckBox28.Visible = False
                    CheckBox29.Visible = False
                    CheckBox30.Visible = False
                    CheckBox31.Visible = False
                    CheckBox32.Visible = False

                    GroupBox2.Visible = False
                    Button7.Enabled = False
                    Button5.Enabled = False
                    Button3.Enabled = False
                    Button2.Enabled = False

                Else

                    GroupBox2.Visible = True
                    Button7.Enabled = True
                    Button5.Enabled = True
                    Button3.Enabled = True
                    Button2.Enabled = True

                    If ECRType Then

                        TextBox18.Visible = True
                        TextBox19.Visible = True
                        TextBox18.Visible = True
                        TextBox12.Visible = True
                        CheckBox21.Visible = True
                        CheckBox22.Visible = True
                        CheckBox23.Visible = True
                        CheckBox24.Visible = True
                        CheckBox25.Visible = True
                        CheckBox26.Visible = True
                        CheckBox27.Visible = True
                        CheckBox28.Visible = True
                        CheckBox29.Visible = True
                        CheckBox30.Visible = True
                        CheckBox31.Visible = True
                        CheckBox32.Visible = True

                    Else

                        TextBox18.Visible = True
                        TextBox19.Visible = True
                        TextBox18.Visible = True
                        TextBox12.Visible = True
                        CheckBox21.Visible = True
                        CheckBox22.Visible = True
                        CheckBox23.Visible = True
                        CheckBox24.Visible = True
                        CheckBox25.Visible = True
                        CheckBox26.Visible = True
                        CheckBox27.Visible = True
                        CheckBox28.Visible = True
                        CheckBox29.Visible = True
                        CheckBox30.Visible = True
                        CheckBox31.Visible = True
                        CheckBox32.Visible = True

                    End If

                End If

                ' Both run on every successful connect, whichever controls were hidden above.
                GetHeader()
                GetVAT()

            End If

        End If

    End Sub

    Private Sub Button2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        ' The status text is set before SetVAT runs; SetVAT may replace it.
        StatusLbl.Text = "Προγραμματισμός Συντ. Φ.Π.Α.. Παρακαλώ περιμένετε.."
        SetVAT()

    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        PrintZ()
    End Sub

    ''' <summary>
    ''' Runs one of two report flows, chosen by ECRType. The ECRType flow sends "x/7///" and, after
    ''' the user confirms, "x/10///". The other flow starts the report with "A/" (after "@/" when EJ
    ''' is checked), then polls "Q/" and acts on the state in field 3: 0 opens a file, 1 writes a
    ''' block, 2 closes the file and 3 closes the last file and asks about the signature.
    ''' </summary>
    Private Sub PrintZ()

        Dim fstream As StreamWriter
        Dim rv As Integer
        Dim Zinfo() As String
        Dim Zpath As String
        Dim exitloop As Integer
        Dim writingFile As Boolean = False
        ' The status text from before the report, used as the prefix for each file name shown
        ' during the download.
        Dim oldstatus As String = StatusLbl.Text

        Zinfo = Nothing
        Zpath = ""

        exitloop = 0

        If ECRType = True Then

            rv = SerPort.Command_Request("x/7///", Reply)

            ' Code &H46 shows a message and sends the same command once more; only that second
            ' result is then checked for &H4F.
            If rv = &H46 Then

                MsgBox("ZERO Z DETECTED")
                rv = SerPort.Command_Request("x/7///", Reply)

            End If

            If rv = &H4F Then

                ' Answering No asks again, so the loop ends only on Yes and a reply other than
                ' &HFF.
                While (1)

                    If MsgBox("Σωστή Μεταφορά Αρχείων?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                        rv = SerPort.Command_Request("x/10///", Reply)
                        If rv = &HFF Then Continue While
                        Exit While

                    End If

                End While

            End If

        Else

            While (1)

                ' With EJ checked, "@/" plus the Ejno text (for example "@/3/" for "3") is sent
                ' before each "A/" attempt, and its failure ends PrintZ.
                If EJ.Checked Then

                    rv = SerPort.Command_Request(String.Format("@/{0}/", Ejno.Text), Reply)

                    If rv <> 0 Then

                        StatusLbl.Text = ErrorHnd(rv)
                        Exit Sub

                    End If

                End If

                rv = SerPort.Command_Request("A/", Reply)


                If rv = 0 Then

                    Zinfo = ParseSlash(Reply)


                    If Zinfo.Length = 0 Then

                    Else

                        ' Only a first value; state 0 below builds the real path for each file.
                        Zpath = String.Format("{0}\Zreports\{1}", Application.StartupPath, Trim(Zinfo(4)))

                    End If


                    StatusLbl.Text = "OK"
                    Exit While

                ElseIf rv = 128 Then

                    ' After the message the loop tries again, sending "@/" (when EJ is checked)
                    ' and "A/" once more.
                    MsgBox("Εκδοση μηδενικού Ζ.")

                Else

                    StatusLbl.Text = ErrorHnd(rv)
                    Exit Sub

                End If

            End While

            ' One SHA-1 runs over every data block of every file in this report and is finalised
            ' only once, at state 3.
            Dim sha1new As New SHA1CryptoServiceProvider
            Dim fhash() As Byte = Nothing
            Dim sigstring As String = ""


            StatusLbl.Text = "Έκδοση αναφοράς Ζ. Παρακαλώ περιμένετε..."

            prgbar.Style = ProgressBarStyle.Marquee
            prgbar.Value = 0

            While (1)

                ' Marquee style animates by itself; the value only cycles from 0 to 99.
                prgbar.Value += 1
                If prgbar.Value >= 100 Then
                    prgbar.Value = 0
                End If

                ' A device error code is polled again with no delay. A link failure (a code above
                ' 149: no answer, or the port closed) or a state-3 reply ends this loop.
                rv = SerPort.Command_Request("Q/", Reply)

                If rv <> 0 Then

                    If rv > 149 Then
                        If writingFile Then fstream.Close()
                        StatusLbl.Text = ErrorHnd(rv)
                        Exit While
                    End If

                Else

                    Zinfo = ParseSlash(Reply)

                    ' Field 3 is compared as a number against the integer cases, so a non-numeric
                    ' state throws.
                    Select Case Zinfo(3)

                        Case 0

                            ' Field 4 names the report folder and field 5 the file, so "0012" and
                            ' "a.txt" give "<startup>\Zreports\Z-0012\a.txt".
                            Zpath = String.Format("{0}\Zreports\Z-{1}\{2}", Application.StartupPath, Trim(Zinfo(4)), Trim(Zinfo(5)))

                            ' Both steps must stay inside: the report folder inside Zreports, and
                            ' the file inside that folder. A name such as "..\x" resolves outside,
                            ' and PrintZ stops with the bar reset.
                            If Not IsInsideFolder(String.Format("{0}\Zreports", Application.StartupPath), String.Format("{0}\Zreports\Z-{1}", Application.StartupPath, Trim(Zinfo(4)))) OrElse _
                               Not IsInsideFolder(String.Format("{0}\Zreports\Z-{1}", Application.StartupPath, Trim(Zinfo(4))), Zpath) Then

                                StatusLbl.Text = "Μη έγκυρο όνομα αρχείου"
                                prgbar.Value = 0
                                prgbar.Style = ProgressBarStyle.Blocks
                                Exit Sub

                            End If

                            ' CreateDirectory also makes Zreports when it does not exist yet.
                            If Not IO.Directory.Exists(String.Format("{0}\Zreports\Z-{1}", Application.StartupPath, Trim(Zinfo(4)))) Then

                                IO.Directory.CreateDirectory(String.Format("{0}\Zreports\Z-{1}", Application.StartupPath, Trim(Zinfo(4))))

                            End If

redo:
                            ' Overwrites any existing file (append is False) and writes with
                            ' Encoding.Default, the same encoding used for hashing below.
                            fstream = New StreamWriter(Zpath, False, System.Text.Encoding.Default)

                            If IsNothing(fstream) Then

                                GoTo redo

                            End If

                            ' The file name must be at least nine characters long here, or
                            ' Substring throws.
                            If Trim(Zinfo(5)).Substring(Trim(Zinfo(5)).Length - 9) = "464_a.txt" Then
                                MsgBox("INN")
                            End If

                            StatusLbl.Text = String.Format("{0} >> {1}", oldstatus, Trim(Zinfo(5)))
                            ' Lets the form repaint the status label, since this loop otherwise
                            ' keeps the UI thread busy.
                            Application.DoEvents()
                            writingFile = True


                        Case 2

                            ' Closes the current file; the hash goes on, and the next state 0
                            ' opens the next file.
                            fstream.Close()
                            writingFile = False


                        Case 3

                            fstream.Close()
                            StatusLbl.Text = "Zreport Succesfully created"
                            writingFile = False
                            ' The empty final block finalises the hash over all state-1 data in
                            ' order of arrival. BitConverter gives pairs such as "AB-CD", and
                            ' removing the dashes leaves 40 hex digits.
                            sha1new.TransformFinalBlock(New Byte() {}, 0, 0)
                            sigstring = BitConverter.ToString(sha1new.Hash).Replace("-", "")

                            ' The reply code from either command is not checked; setting exitloop
                            ' ends the polling after this pass.
                            If (MsgBox(String.Format("Είναι η Υπογραφή : {0}{1}ταυτόσημη με την υπογραφή στην αναφορά 'Ζ';", sigstring.ToUpper, vbNewLine), MsgBoxStyle.YesNo) = MsgBoxResult.Yes) Then
                                rv = SerPort.Command_Request("x/2/0/", Reply)
                            Else
                                rv = SerPort.Command_Request("x/5/0/", Reply)
                            End If

                            exitloop = 1

                        ' Each state-1 reply carries one text block in field 4, appended to the
                        ' file opened at the last state 0.
                        Case 1

                            If Zinfo(4).Length > 299 Then

                                fstream.Write(Zinfo(4))

                            Else

                                fstream.Write(Zinfo(4))

                            End If

                            ' What is written also goes into the SHA-1 of the Z data, the signature
                            ' asked about when the last file ends.
                            fhash = System.Text.Encoding.Default.GetBytes(Zinfo(4))
                            ' The block is encoded with the same Encoding.Default the file uses
                            ' before it goes into the hash.
                            sha1new.TransformBlock(fhash, 0, fhash.Length, fhash, 0)

                        Case Else

                    End Select

                End If

                If exitloop = 1 Then Exit While

            End While

        End If

        ' Runs after both flows; the ECRType flow never changed the bar.
        prgbar.Value = 0
        prgbar.Style = ProgressBarStyle.Blocks

    End Sub

    ''' <summary>
    ''' Resolves both paths with GetFullPath (relative ones against the current directory) and gives
    ''' the base exactly one trailing separator. The candidate must start with that root, ignoring
    ''' case, and be longer than it. With base "C:\App\Zreports", the root is "C:\App\Zreports\":
    ''' "C:\App\Zreports\Z-1" passes, while "C:\App\Zreports2" and the base itself fail.
    ''' </summary>
    Private Shared Function IsInsideFolder(ByVal baseDir As String, ByVal candidate As String) As Boolean

        Dim root As String = Path.GetFullPath(baseDir).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
        Dim full As String = Path.GetFullPath(candidate)
        Return full.StartsWith(root, StringComparison.OrdinalIgnoreCase) AndAlso full.Length > root.Length

    End Function

End Class
