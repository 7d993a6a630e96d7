' Drives a fiscal device over a serial link from a test form. Text commands come from a text box,
' from fixed buttons or from a file of lines, and all of them go through SendCmd. SendCmd adds the
' trailing "/" terminator, calls Command_Request on the shared SerPort object and shows the
' outcome in StatusLbl through ErrorHnd. Replies are appended to TextBox3 as a running log, and
' the latest one is also put in TextBox5. A separate timer mode polls SerPort for raw bytes into
' TextBox4 and can save them to a file. Control captions are reloaded from resources when the
' runtime language changes; the handler is attached in New and detached on Disposed.
Imports System.IO.Ports
Imports RALDADOR.MLString
Imports System.Threading

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' This one connection object is shared by SendCmd and the Timer1 byte poll, so both paths talk
    ''' through the same port instance.
    ''' </summary>
    Private SerPort As New Rs232ZenlavexProtocol
    Private ECRType As Boolean = False
    Private WithoutHeaderButtons As Boolean = False

    Public CPL As Integer = 48

    ''' <summary>
    ''' Turns a Command_Request result code into a name by using the code as an index into the
    ''' table, so 0 reads "OK" and 1 reads "NUMFIELDS". The array order is the mapping itself:
    ''' inserting or removing a name shifts the meaning of every later code.
    ''' </summary>
    Private Function ErrorHnd(ByVal err As Integer) As String
        Dim errorNames() As String = {"OK", "NUMFIELDS", "FIELDLONG", "FIELDSMALL", "FIELDSIZE", "FIELDCHECK", "BADREQ", "FISCRECNO", "FISCFILEERR", "PRNTYPE", "DAYOPEN", "NORTCJUMPER", "RTCDATA", "NORECORDS", "BUSY", "NOMOREHEADERS", "INPROGRESS", "NOTOPEN", "SIGNDATAERR", "SIGNERR", "NEEDZ", "ZNOTFOUND", "ZRECORDBAD", "INTOMENU", "DAYLIMIT", "PAPEREND", "PRINTEROFFLINE", "FISCALOFFLINE", "FATALERR", "FISCALFULL", "NODATA", "NOSIGNATURE", "BATTERYBAD", "RECOVEROPEN", "NORESET", "RTCERROR", "CMDERR_JUPERON", "CMDERR_INVSALEOP", "CMDERR_DPTINDEXERR", "CMDERR_VATRATE", "CMDERR_PAYMENTINDEXERR", "CMDERR_PRINTERTIMEOUT", "CMDERR_HEADUP", "CMDERR_SLIPNOTREADY", "CMDERR_HEADERROR", "CMDERR_FROMSENSOR", "CMDERR_READSENSOR", "CMDERR_NOTENDREADLEGAL", "CMDERR_NOTENDREADILEGAL", "CMDERR_WRONGILEGALNUMBER", "CMDERR_FLASHERROR", "CMDERR_NOTFOUNDRECEIPT", "CMDERR_NOMOREILEGALRECEIP", "CMDERR_NOTSTARTREAD", "CMDERR_NOTFINISHREADRECEIPTDATA", "CMDERR_ENDREADFLAS", "CMDERR_HWTRAYAGAN", "CMDERR_NOTSTARTREADFLASH", "CMDERR_NOTFOUNDOPENDAY", "CMDERR_NOMOREINRECEIPTLINES", "CMDERR_NOTTRANSFERFLASH", "CMDERR_PRINTERDISCONECT", "CMDERR_TRANSACTIONINPROGRES", "CMDERR_TRANSACTIONNOTOPEN", "CMDERR_TRANSACTIONISOPEN", "CMDERR_NOMOREVAT", "CMDERR_CASHINOPEN", "CMDERR_CASHOUTOPEN", "CMDERR_INPAYMENT", "CMDERR_NOZERODM", "CMDERR_MAXDISCOUNTINVAT", "CMDERR_MAXDMINTRANSTOTAL", "CMDERR_NOTEQUALDMGETSUM", "CMDERR_NEGATIVEVATSALES", "CMDERR_MUSTCLOSETRANSACTION", "CMDERR_FLASHFULL", "CMDERR_NOZEROVAT", "CMDERR_NOSANEVATRATE", "CMDERR_NOSALESZEROPRICE", "CMDERR_NODATAFORPRNX", "CMDERR_WORNIGDATE", "CMDERR_FLASSTOPWORK", "CMDERR_NOTVALIDPLU", "CMDERR_INVALIDCATEGORI", "CMDERR_INVALIDDPTS", "CMDERR_BMPDATAERR", "CMDERR_CUTERERROR", "CMDERR_READFLASH", "CMDERR_NOTCANTPAYMENT", "CMDERR_NOZEROPAYMENT", "CMDERR_NOTINPAYMENT", "CMDERR_BARCODEDATA", "CMDERR_BMPDATAERR", "CMDERR_CLERKINDEXERR", "CMDERR_CLERKPASSERR", "CMDERR_PRICERROR", "CMDERR_INVDMTYPE", "CMDERR_DMINDEXERR", "CMDERR_NOMORESALES", "CMDERR_BATERY", "CMDERR_CLERKACC", "CMDERR_BAUDRAID", "CMDERR_QTY", "CMDERR_INTICKET", "CMDERR_INACTICKET", "CMDERR_DMLIMIT", "CMDERR_BLANKDESCR", "CMDERR_BARCNO", "CMDERR_NEGRECTOT", "CMDERR_CLIENTINDEXERR", "CMDERR_DBCLIENTNOTFOUND", "CMDERR_PAYMENTNORESTO", "CMDERR_PAYMENTINSAMOUNT", "CMDERR_SAMEHEADER", "CMDERR_INERROR", "CMDERR_RECLIMIT", "CMDERR_DAYLIMIT", "CMDERR_FISCAL_COMM", "CMDERR_NANDFULL", "CMDERR_WRONG_AFM", "CMDERR_EMPTY_EJ", "CMDERR_INVIP", "CMDERR_INVREFUND", "CMDERR_INVVOID", "CMDERR_AMOUNTLIMIT", "CMDERR_NULLHEADER", "CMDERR_INACTCLERK", "CMDERR_NOTRANS", "CMDERR_PROGR_AFM", "CMDERR_FORMATSD", "CMDERR_TIME", "CMDERR_ACCESSTEXNIKOS", "CMDERR_EJ_CANNOTOPEN", "CMDERR_EJ_CANNOTWRITE", "CMDERR_EJ_CANNOTREAD", "CMDERR_WRONG_AES_CODE", "CMDERR_WRONGCOUPON", "CMDERR_ETH_COM", "CMDERR_AES_GEN", "CMDERR_DELFOLDERS", "CMDERR_SLIPERROR", "CMDERR_SLIPNOTPAPER", "CMDERR_SLIP_LATER", "CMDERR_FISCAL_BLANK", "CMDERR_SET_INV_ROW", "CMDERR_HEADER_FM"}
        ' Any code above 149 is reported as a link failure rather than a device error. This test
        ' runs before the table length test, so such codes are never shown as a number.
        If err > 149 Then Return "Connection Problem."
        ' A code past the table's last name is shown as its number.
        If err >= errorNames.Length Then Return CStr(err)

        Return (errorNames(err))

    End Function

    Protected Overridable Sub ml_UpdateControls()
        ' A new resource manager reads the form's resources for the current UI culture, so running
        ' this after a culture change relabels each listed control. A control not in this list
        ' keeps its old text.
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        resources.ApplyResources(Me, "$this")
        resources.ApplyResources(Me.BaudCMB, "BaudCMB")
        resources.ApplyResources(Me.Button1, "Button1")
        resources.ApplyResources(Me.Button2, "Button2")
        resources.ApplyResources(Me.Button3, "Button3")
        resources.ApplyResources(Me.Button4, "Button4")
        resources.ApplyResources(Me.Button5, "Button5")
        resources.ApplyResources(Me.Button7, "Button7")
        resources.ApplyResources(Me.Ddate, "Ddate")
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
        resources.ApplyResources(Me.Label1, "Label1")
        resources.ApplyResources(Me.Label2, "Label2")
        resources.ApplyResources(Me.Label3, "Label3")
        resources.ApplyResources(Me.Label4, "Label4")
        resources.ApplyResources(Me.Label5, "Label5")
        resources.ApplyResources(Me.Label6, "Label6")
        resources.ApplyResources(Me.Label7, "Label7")
        resources.ApplyResources(Me.ProductRef, "ProductRef")
        resources.ApplyResources(Me.StatusLbl, "StatusLbl")
        resources.ApplyResources(Me.StatusStrip1, "StatusStrip1")
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        resources.ApplyResources(Me.ToolStrip1, "ToolStrip1")
        resources.ApplyResources(Me.ToolStripLabel1, "ToolStripLabel1")
        resources.ApplyResources(Me.ToolStripLabel2, "ToolStripLabel2")
        resources.ApplyResources(Me.ToolStripLabel3, "ToolStripLabel3")
        resources.ApplyResources(Me.ToolStripLabel5, "ToolStripLabel5")
        resources.ApplyResources(Me.Ttime, "Ttime")
        resources.ApplyResources(Me.Version, "Version")
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        AddHandler MLRuntime.MLRuntime.LanguageChanged, _
            New MLRuntime.MLRuntime.LanguageChangedEventHandler(AddressOf ml_UpdateControls)
    End Sub
    ''' <summary>
    ''' Detaches the language handler attached in New. A new delegate to the same method on the same
    ''' instance compares equal, so the removal matches. Without it, the shared event would keep a
    ''' reference to the disposed form and still call into it.
    ''' </summary>
    Private Sub Form1_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        RemoveHandler MLRuntime.MLRuntime.LanguageChanged, _
            New MLRuntime.MLRuntime.LanguageChangedEventHandler(AddressOf ml_UpdateControls)
    End Sub



    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Me.OpenFileDialog1.ShowDialog()
        Me.TextBox2.Text = Me.OpenFileDialog1.FileName
    End Sub

    ''' <summary>
    ''' Sends the file named in TextBox2 line by line, in file order, and logs each reply. A blank
    ''' line makes SendCmd return an empty string, so only an empty log line is added and StatusLbl
    ''' keeps its previous text.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Dim line As String
        Dim tr As IO.TextReader = New IO.StreamReader(Me.TextBox2.Text, System.Text.Encoding.Default)
        Dim ret As String
        Using tr
            line = tr.ReadLine
            While Not (line Is Nothing)
                ret = Me.SendCmd(line)
                Me.TextBox3.Text += (ret + vbCrLf)
                line = tr.ReadLine
            End While
        End Using
    End Sub

    ''' <summary>
    ''' The status label reflects only the last command sent. Callers get the reply text back and
    ''' decide where to display it.
    ''' </summary>
    Private Function SendCmd(ByVal Data As String) As String     'sends RS232 command and shows result to the form
        Dim err As Integer
        '-if command is empty then quit
        If Data = "" Then Return ""
        '-add endcommand for compatib
        If Data.Substring(Data.Length - 1, 1) <> "/" Then
            ' Adds the terminator when it is missing, so "L/2" becomes "L/2/", while "O/1/" is
            ' left as it is. The length check above is needed because Substring on an empty string
            ' would throw.
            Data = Data + "/"
        End If

        '-send command and catch error if serialport is closed
        err = Me.SerPort.Command_Request(Data, Me.Reply)
        ' A zero code shows "OK". Any other code goes through ErrorHnd, so 200 shows "Error
        ' :Connection Problem." and 1 shows "Error :NUMFIELDS".
        If err = 0 Then
            StatusLbl.Text = "OK"
        Else
            StatusLbl.Text = "Error :" + Me.ErrorHnd(err)
        End If


        ' Returns whatever Reply holds after Command_Request, whether or not the code was zero, so
        ' an error reply is still logged by the caller.
        Return (Me.Reply)
    End Function


    ''' <summary>
    ''' Sends the free-typed command in TextBox1. The reply is added to the log and also replaces
    ''' the text in TextBox5.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim ret As String
        ret = Me.SendCmd(Me.TextBox1.Text)
        Me.TextBox3.Text += (ret + vbCrLf)
        Me.TextBox5.Text = ret
    End Sub

    Private Sub GroupBox6_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox6.Enter

    End Sub


    ''' <summary>
    ''' Toggles the raw-read mode: the first press starts Timer1, and the next press stops it and
    ''' offers to save what TextBox4 collected.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        Dim mess, uMsgFile As String
        Dim wr As IO.StreamWriter

        If Timer1.Enabled = False Then          'GUI
            Timer1.Enabled = True
            ' Clears the shared ret field. A "COMPORTCLOSED" left over from an earlier run would
            ' otherwise stop the timer on its first tick.
            ret = ""
            Button10.Text = "End"
        Else                                    'GUI
            mess = "Να αποθηκευθεί το αρχείο ανάγνωσης Φ.Μ.;"
            Dim caption As String = "ΦΜ"
            If System.Windows.Forms.MessageBox.Show(mess, caption, MessageBoxButtons.YesNo) = DialogResult.Yes Then  'GUI
                ' The file name is the startup folder's FMreports subfolder plus SerialNo and a
                ' 14-digit stamp (month, day, four-digit year, 24-hour time). StreamWriter needs
                ' that folder to exist already.
                uMsgFile = String.Format("{0}\FMreports\{1}_{2}.txt", Application.StartupPath, SerialNo, Now.ToString("MMddyyyyHHmmss"))
                wr = New IO.StreamWriter(uMsgFile, False, System.Text.Encoding.Default)
                wr.Write(Me.TextBox4.Text)
                wr.Close()
            End If
            Timer1.Enabled = False              'GUI
            Button10.Text = "Start"
        End If

    End Sub
    ''' <summary>
    ''' Shared between Button10_Click and Timer1_Tick: it holds the last chunk read, and the next
    ''' tick checks it for the closed-port marker.
    ''' </summary>
    Private ret As String = ""
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick


        ' Checked before reading, so the marker text from the previous tick has already been
        ' appended to TextBox4 once before the timer stops and the button caption is reset.
        If ret = "COMPORTCLOSED" Then Timer1.Enabled = False : Button10.Text = "Start" : MsgBox("Η θύρα επικοινωνίας έιναι κλειστή") : Exit Sub
        ' Each tick appends whatever ReadNumberOfBytes returns; TextBox4 keeps every chunk until
        ' the user saves or clears it.
        ret = SerPort.ReadNumberOfBytes
        Me.TextBox4.Text += ret


    End Sub

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click

        Me.TextBox3.Text = ""
    End Sub

    Private Sub TabPage1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPage1.Click

    End Sub


    Private Connected As Boolean = False

    ''' <summary>
    ''' The same Button7 carries two captions, chosen by the EJ checkbox state.
    ''' </summary>
    Private Sub EJ_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EJ.CheckedChanged
        If EJ.Checked Then
            Button7.Text = "Ανάγνωση Ζno"
        Else
            Button7.Text = "Αναφορά Ζ"
        End If

    End Sub

    Private Sub Button26_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button26.Click
        Me.TextBox6.Text += "."
    End Sub

    ''' <summary>
    ''' Sends two fixed commands in a row. Both replies go to the log, but TextBox5 ends up showing
    ''' only the second one.
    ''' </summary>
    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click
        Dim ret As String
        ret = Me.SendCmd("5/1/ΜΕΤΡΗΤΑ//0/")
        Me.TextBox3.Text += (ret + vbCrLf)
        Me.TextBox5.Text = ret
        ret = Me.SendCmd("O/1/")
        Me.TextBox3.Text += (ret + vbCrLf)
        Me.TextBox5.Text = ret
    End Sub

    ''' <summary>
    ''' Each digit button appends to TextBox6, which acts as the amount entry for the department
    ''' buttons below; Button29 resets it to "0.00".
    ''' </summary>
    Private Sub Button25_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button25.Click
        Me.TextBox6.Text += "1"
    End Sub

    Private Sub Button24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button24.Click
        Me.TextBox6.Text += "2"
    End Sub

    Private Sub Button23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button23.Click
        Me.TextBox6.Text += "3"
    End Sub

    Private Sub Button22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button22.Click
        Me.TextBox6.Text += "4"
    End Sub

    Private Sub Button21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button21.Click
        Me.TextBox6.Text += "5"
    End Sub

    Private Sub Button20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button20.Click
        Me.TextBox6.Text += "6"
    End Sub

    Private Sub Button17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button17.Click
        Me.TextBox6.Text += "7"
    End Sub

    Private Sub Button18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button18.Click
        Me.TextBox6.Text += "8"
    End Sub

    Private Sub Button19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button19.Click
        Me.TextBox6.Text += "9"
    End Sub

    Private Sub Button27_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button27.Click
        Me.TextBox6.Text += "0"
    End Sub

    Private Sub Button28_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button28.Click
        Me.TextBox6.Text += "00"
    End Sub

    Private Sub Button29_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button29.Click
        Me.TextBox6.Text = "0.00"
    End Sub

    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        PrintZ()
    End Sub

    ''' <summary>
    ''' Records which department button was pressed last; it is set before the sale command is sent.
    ''' </summary>
    Private Department As Integer
    Private Sub Button30_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button30.Click
        Department = 1
        ' Commas in the typed amount become dots, so "12,50" is sent as "12.50". Each department
        ' button differs only in the department number and the fields that follow the amount.
        Reply = SendCmd("3/S//ΤΜΗΜΑ #1///1.000/" + Me.TextBox6.Text.Replace(",", ".") + "/1/6.00/1")
        Me.TextBox3.Text += (Reply + vbCrLf)
        Me.TextBox5.Text = Reply

    End Sub

    Private Sub Button31_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button31.Click
        Department = 2
        Reply = SendCmd("3/S//ΤΜΗΜΑ #2///1.000/" + Me.TextBox6.Text.Replace(",", ".") + "/2/13/1")
        Me.TextBox3.Text += (Reply + vbCrLf)
        Me.TextBox5.Text = Reply
    End Sub

    Private Sub Button32_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button32.Click
        Department = 3
        Reply = SendCmd("3/S//ΤΜΗΜΑ #3///1.000/" + Me.TextBox6.Text.Replace(",", ".") + "/3/23/1")
        Me.TextBox3.Text += (Reply + vbCrLf)
        Me.TextBox5.Text = Reply
    End Sub

    Private Sub Button33_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button33.Click
        Department = 4
        Reply = SendCmd("3/S//ΤΜΗΜΑ #4///1.000/" + Me.TextBox6.Text.Replace(",", ".") + "/4/36/1")
        Me.TextBox3.Text += (Reply + vbCrLf)
        Me.TextBox5.Text = Reply
    End Sub

    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        Dim line As String
        ' Replays a fixed sample script from an absolute path, using the same line loop as
        ' Button8_Click; the file must exist at that path or the StreamReader constructor throws.
        Dim tr As IO.TextReader = New IO.StreamReader("c:\WorkSpace\WORK.NET\Fiscal_Devices\ADHME_NET_ARM\Test_Samples\TEST_SALE2.txt", System.Text.Encoding.Default)
        Dim ret As String
        Using tr
            line = tr.ReadLine
            While Not (line Is Nothing)
                ret = Me.SendCmd(line)
                Me.TextBox3.Text += (ret + vbCrLf)
                line = tr.ReadLine
            End While
        End Using
    End Sub

    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
        Dim line As String
        Dim tr As IO.TextReader = New IO.StreamReader("c:\WorkSpace\WORK.NET\Fiscal_Devices\ADHME_NET_ARM\Test_Samples\TEST_SALE_DISC_SUBTOT.txt", System.Text.Encoding.Default)
        Dim ret As String
        Using tr
            line = tr.ReadLine
            While Not (line Is Nothing)
                ret = Me.SendCmd(line)
                Me.TextBox3.Text += (ret + vbCrLf)
                line = tr.ReadLine
            End While
        End Using
    End Sub

    Private Sub Button36_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button36.Click
        Dim line As String
        Dim ret As String
        Using tr As IO.TextReader = New IO.StreamReader("c:\WorkSpace\WORK.NET\Fiscal_Devices\ADHME_NET_ARM\Test_Samples\BARCODE.txt", System.Text.Encoding.Default)
            line = tr.ReadLine
            While Not (line Is Nothing)
                ret = Me.SendCmd(line)
                Me.TextBox3.Text += (ret + vbCrLf)
                line = tr.ReadLine
            End While
        End Using
        ' After the barcode script, one more fixed command is sent and logged.
        ret = Me.SendCmd("O/2/")
        Me.TextBox3.Text += (ret + vbCrLf)

    End Sub

    ''' <summary>
    ''' Sends a single fixed command and logs only to TextBox3, leaving TextBox5 unchanged.
    ''' </summary>
    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click
        Dim ret As String
        ret = Me.SendCmd("L/2/")
        Me.TextBox3.Text += (ret + vbCrLf)
    End Sub

    Private Sub Button37_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button37.Click
        Dim line As String
        Dim tr As IO.TextReader = New IO.StreamReader("c:\WorkSpace\WORK.NET\Fiscal_Devices\ADHME_NET_ARM\Test_Samples\TEST_SLIP_5_END.txt", System.Text.Encoding.Default)
        Dim ret As String
        Using tr
            line = tr.ReadLine
            While Not (line Is Nothing)
                ret = Me.SendCmd(line)
                Me.TextBox3.Text += (ret + vbCrLf)
                line = tr.ReadLine
            End While
        End Using
    End Sub

    ''' <summary>
    ''' Declared WithEvents so that Handles clauses in this class can bind to these controls;
    ''' ml_UpdateControls also relabels several of them.
    ''' </summary>
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripLabel3 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripLabel5 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
End Class
