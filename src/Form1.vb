' Talks over the selected serial port through SerPort, sending short slash-delimited text commands
' with SerPort.Command_Request. The response is read from the shared Reply variable and split by
' ParseSlash into fields, which are copied into text boxes and, for the header, passed to
' CheckBoxesStat. Each of the three command routines first checks SerPort.IsPortOpened and does
' nothing at all when the port is closed, not even a status update, so a port must be open before
' any read or write has an effect. Each routine reports its outcome in StatusLbl, and a nonzero
' result code is turned into text by ErrorHnd.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents Aprovald As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Serial As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents CheckBox29 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox30 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox31 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox32 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox18 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox25 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox26 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox27 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox28 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox19 As System.Windows.Forms.TextBox
    Friend WithEvents EJ As System.Windows.Forms.CheckBox
    Friend WithEvents Ejno As System.Windows.Forms.TextBox
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents Button26 As System.Windows.Forms.Button
    Friend WithEvents Button27 As System.Windows.Forms.Button
    Friend WithEvents Button28 As System.Windows.Forms.Button
    Friend WithEvents Button23 As System.Windows.Forms.Button
    Friend WithEvents Button24 As System.Windows.Forms.Button
    Friend WithEvents Button25 As System.Windows.Forms.Button
    Friend WithEvents Button20 As System.Windows.Forms.Button
    Friend WithEvents Button21 As System.Windows.Forms.Button
    Friend WithEvents Button22 As System.Windows.Forms.Button
    Friend WithEvents Button19 As System.Windows.Forms.Button
    Friend WithEvents Button18 As System.Windows.Forms.Button
    Friend WithEvents Button17 As System.Windows.Forms.Button
    Friend WithEvents Button16 As System.Windows.Forms.Button
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents Button14 As System.Windows.Forms.Button
    Friend WithEvents Button13 As System.Windows.Forms.Button
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents Button36 As System.Windows.Forms.Button
    Friend WithEvents Button35 As System.Windows.Forms.Button
    Friend WithEvents Button34 As System.Windows.Forms.Button
    Friend WithEvents Button33 As System.Windows.Forms.Button
    Friend WithEvents Button32 As System.Windows.Forms.Button
    Friend WithEvents Button31 As System.Windows.Forms.Button
    Friend WithEvents Button30 As System.Windows.Forms.Button
    Friend WithEvents Button29 As System.Windows.Forms.Button
    Friend WithEvents Button37 As System.Windows.Forms.Button

    ''' <summary>
    ''' Releases the serial port whenever the form closes, whatever caused the close.
    ''' </summary>
    Private Sub Form1_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        SerPort.ClosePort()
    End Sub

    ''' <summary>
    ''' Fills the port list first so that its first entry can be preselected, and sets the baud rate
    ''' to 115200. When no ports are found, the port box is left with no selection.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Call EnumSerialPorts()

        BaudCMB.Text = "115200"
        If PortCMB.Items.Count > 0 Then PortCMB.SelectedItem = PortCMB.Items.Item(0)

        ' Zreports and FMreports are created beside the executable only when they are missing, so
        ' both folders exist once loading finishes.
        If System.IO.Directory.Exists(Application.StartupPath & "\Zreports") = False Then
            System.IO.Directory.CreateDirectory(Application.StartupPath & "\Zreports")
        End If

        If System.IO.Directory.Exists(Application.StartupPath & "\FMreports") = False Then
            System.IO.Directory.CreateDirectory(Application.StartupPath & "\FMreports")
        End If
    End Sub

    ''' <summary>
    ''' Writes the five values in TextBox13 to TextBox17 with one "b/" command. Each value is
    ''' followed by a slash, so the entries 18, 8, 0, 5 and 24 produce "b/18/8/0/5/24/". The text is
    ''' sent exactly as typed, with no trimming or checks. Success shows a fixed message, and any
    ''' nonzero code is shown through ErrorHnd.
    ''' </summary>
    Private Sub SetVAT()

        Dim CMDRes As Integer
        Dim vatstr As String

        If SerPort.IsPortOpened = False Then
            Exit Sub
        End If

        vatstr = TextBox13.Text & "/" & TextBox14.Text & "/" & TextBox15.Text & "/" & TextBox16.Text & "/" & TextBox17.Text & "/"

        CMDRes = SerPort.Command_Request("b/" & vatstr, Reply)
        If (CMDRes = 0) Then
            StatusLbl.Text = "Vats Set Succesfully"
        Else
            StatusLbl.Text = ErrorHnd(CMDRes)

        End If
    End Sub

    ''' <summary>
    ''' Reads the values with an "e/" command and fills the same five boxes that SetVAT sends, so a
    ''' read followed by a write sends back the trimmed values that were read. Reply fields 3
    ''' through 7 go to TextBox13 through TextBox17, and fields 0 to 2 are not used here.
    ''' </summary>
    Private Sub GetVAT()

        Dim CMDRes As Integer
        Dim Res() As String = Nothing

        If SerPort.IsPortOpened = False Then
            Exit Sub
        End If

        CMDRes = SerPort.Command_Request("e/", Reply)
        If (CMDRes = 0) Then

            Res = ParseSlash(Reply)
            If Res.Length <> 0 Then
                TextBox13.Text = Trim(Res(3))
                TextBox14.Text = Trim(Res(4))
                TextBox15.Text = Trim(Res(5))
                TextBox16.Text = Trim(Res(6))
                TextBox17.Text = Trim(Res(7))

            Else
            End If
            ' The ".." status is set after any zero result, even when ParseSlash returns no fields
            ' and the boxes keep their old contents.
            StatusLbl.Text = ".."
        Else
            StatusLbl.Text = ErrorHnd(CMDRes)

        End If

    End Sub

    ''' <summary>
    ''' Reads eight header entries with an "h/" command. In the reply, each entry takes two fields:
    ''' the odd field is passed to CheckBoxesStat along with the entry number 1 to 8, and the even
    ''' field after it is the trimmed text. For entry 1, Res(3) goes to CheckBoxesStat(1, ...) and
    ''' Res(4) goes to TextBox7. Entry 8 uses Res(17) and Res(18).
    ''' </summary>
    Private Sub GetHeader()

        Dim Res() As String = Nothing

        If SerPort.IsPortOpened = False Then
            Exit Sub
        End If

        Dim CMDRes As Integer
        CMDRes = SerPort.Command_Request("h/", Reply)
        If (CMDRes = 0) Then
            Res = ParseSlash(Reply)
            If Res.Length <> 0 Then
                TextBox7.Text = Trim(Res(4))
                TextBox8.Text = Trim(Res(6))
                TextBox9.Text = Trim(Res(8))
                TextBox10.Text = Trim(Res(10))
                TextBox11.Text = Trim(Res(12))
                TextBox12.Text = Trim(Res(14))
                ' Entries 7 and 8 go to TextBox19 and then TextBox18, so the box numbers do not
                ' continue in order from TextBox12.
                TextBox19.Text = Trim(Res(16))
                TextBox18.Text = Trim(Res(18))

                CheckBoxesStat(1, Res(3))
                CheckBoxesStat(2, Res(5))
                CheckBoxesStat(3, Res(7))
                CheckBoxesStat(4, Res(9))
                CheckBoxesStat(5, Res(11))
                CheckBoxesStat(6, Res(13))
                CheckBoxesStat(7, Res(15))
                CheckBoxesStat(8, Res(17))

            Else
            End If
            StatusLbl.Text = ".."
        Else
            StatusLbl.Text = ErrorHnd(CMDRes)

        End If
    End Sub

End Class
