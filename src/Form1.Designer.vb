<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
        Me.PortCMB = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel
        Me.BaudCMB = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripLabel3 = New System.Windows.Forms.ToolStripLabel
        Me.ProductRef = New System.Windows.Forms.ToolStripLabel
        Me.ToolStripLabel5 = New System.Windows.Forms.ToolStripLabel
        Me.Version = New System.Windows.Forms.ToolStripLabel
        Me.StatusLbl = New System.Windows.Forms.ToolStripStatusLabel
        Me.prgbar = New System.Windows.Forms.ToolStripProgressBar
        Me.Aprovald = New System.Windows.Forms.ToolStripStatusLabel
        Me.Serial = New System.Windows.Forms.ToolStripStatusLabel
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Ddate = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Ttime = New System.Windows.Forms.Label
        Me.Button4 = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.TextBox7 = New System.Windows.Forms.TextBox
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.CheckBox2 = New System.Windows.Forms.CheckBox
        Me.CheckBox3 = New System.Windows.Forms.CheckBox
        Me.CheckBox4 = New System.Windows.Forms.CheckBox
        Me.TextBox8 = New System.Windows.Forms.TextBox
        Me.CheckBox8 = New System.Windows.Forms.CheckBox
        Me.CheckBox7 = New System.Windows.Forms.CheckBox
        Me.CheckBox6 = New System.Windows.Forms.CheckBox
        Me.CheckBox5 = New System.Windows.Forms.CheckBox
        Me.TextBox9 = New System.Windows.Forms.TextBox
        Me.CheckBox12 = New System.Windows.Forms.CheckBox
        Me.CheckBox11 = New System.Windows.Forms.CheckBox
        Me.CheckBox10 = New System.Windows.Forms.CheckBox
        Me.CheckBox9 = New System.Windows.Forms.CheckBox
        Me.TextBox10 = New System.Windows.Forms.TextBox
        Me.CheckBox16 = New System.Windows.Forms.CheckBox
        Me.CheckBox15 = New System.Windows.Forms.CheckBox
        Me.CheckBox14 = New System.Windows.Forms.CheckBox
        Me.CheckBox13 = New System.Windows.Forms.CheckBox
        Me.TextBox11 = New System.Windows.Forms.TextBox
        Me.CheckBox20 = New System.Windows.Forms.CheckBox
        Me.CheckBox19 = New System.Windows.Forms.CheckBox
        Me.CheckBox18 = New System.Windows.Forms.CheckBox
        Me.CheckBox17 = New System.Windows.Forms.CheckBox
        Me.TextBox12 = New System.Windows.Forms.TextBox
        Me.CheckBox24 = New System.Windows.Forms.CheckBox
        Me.CheckBox23 = New System.Windows.Forms.CheckBox
        Me.CheckBox22 = New System.Windows.Forms.CheckBox
        Me.CheckBox21 = New System.Windows.Forms.CheckBox
        Me.TextBox19 = New System.Windows.Forms.TextBox
        Me.CheckBox28 = New System.Windows.Forms.CheckBox
        Me.CheckBox27 = New System.Windows.Forms.CheckBox
        Me.CheckBox26 = New System.Windows.Forms.CheckBox
        Me.CheckBox25 = New System.Windows.Forms.CheckBox
        Me.TextBox18 = New System.Windows.Forms.TextBox
        Me.CheckBox32 = New System.Windows.Forms.CheckBox
        Me.CheckBox31 = New System.Windows.Forms.CheckBox
        Me.CheckBox30 = New System.Windows.Forms.CheckBox
        Me.CheckBox29 = New System.Windows.Forms.CheckBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.TextBox13 = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.TextBox14 = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.TextBox15 = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.TextBox16 = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.TextBox17 = New System.Windows.Forms.TextBox
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button5 = New System.Windows.Forms.Button
        Me.Button7 = New System.Windows.Forms.Button
        Me.EJ = New System.Windows.Forms.CheckBox
        Me.Ejno = New System.Windows.Forms.TextBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Button6 = New System.Windows.Forms.Button
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.Button9 = New System.Windows.Forms.Button
        Me.Button8 = New System.Windows.Forms.Button
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.TextBox5 = New System.Windows.Forms.TextBox
        Me.Button11 = New System.Windows.Forms.Button
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.TextBox4 = New System.Windows.Forms.TextBox
        Me.Button10 = New System.Windows.Forms.Button
        Me.Label8 = New System.Windows.Forms.Label
        Me.TextBox6 = New System.Windows.Forms.TextBox
        Me.Button17 = New System.Windows.Forms.Button
        Me.Button18 = New System.Windows.Forms.Button
        Me.Button19 = New System.Windows.Forms.Button
        Me.Button22 = New System.Windows.Forms.Button
        Me.Button21 = New System.Windows.Forms.Button
        Me.Button20 = New System.Windows.Forms.Button
        Me.Button25 = New System.Windows.Forms.Button
        Me.Button24 = New System.Windows.Forms.Button
        Me.Button23 = New System.Windows.Forms.Button
        Me.Button27 = New System.Windows.Forms.Button
        Me.Button28 = New System.Windows.Forms.Button
        Me.Button26 = New System.Windows.Forms.Button
        Me.Button29 = New System.Windows.Forms.Button
        Me.Button30 = New System.Windows.Forms.Button
        Me.Button31 = New System.Windows.Forms.Button
        Me.Button32 = New System.Windows.Forms.Button
        Me.Button33 = New System.Windows.Forms.Button
        Me.Button16 = New System.Windows.Forms.Button
        Me.Button15 = New System.Windows.Forms.Button
        Me.Button12 = New System.Windows.Forms.Button
        Me.Button13 = New System.Windows.Forms.Button
        Me.Button14 = New System.Windows.Forms.Button
        Me.Button36 = New System.Windows.Forms.Button
        Me.Button37 = New System.Windows.Forms.Button
        Me.Button34 = New System.Windows.Forms.Button
        Me.Button35 = New System.Windows.Forms.Button
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.PortCMB, Me.ToolStripLabel2, Me.BaudCMB, Me.ToolStripLabel3, Me.ProductRef, Me.ToolStripLabel5, Me.Version})
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Text = "Θύρα:"
        Me.PortCMB.Name = "PortCMB"
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Text = "Baud:"
        Me.BaudCMB.Name = "BaudCMB"
        Me.ToolStripLabel3.Name = "ToolStripLabel3"
        Me.ToolStripLabel3.Text = "Μοντέλο:"
        Me.ProductRef.Name = "ProductRef"
        Me.ToolStripLabel5.Name = "ToolStripLabel5"
        Me.ToolStripLabel5.Text = "Έκδοση:"
        Me.Version.Name = "Version"
        Me.Version.Text = "---"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLbl, Me.prgbar, Me.Aprovald, Me.Serial})
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusLbl.Name = "StatusLbl"
        Me.StatusLbl.Text = ".."
        Me.prgbar.Name = "prgbar"
        Me.Aprovald.Name = "Aprovald"
        Me.Serial.Name = "Serial"
        Me.BaudCMB.Items.AddRange(New Object() {"9600", "19200", "38400", "57600", "115200"})
        Me.PortCMB.Size = New System.Drawing.Size(140, 25)
        Me.StatusLbl.Spring = True
        Me.StatusLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TabControl1
        '
        Me.TabControl1.Controls.AddRange(New System.Windows.Forms.Control() {Me.TabPage1, Me.TabPage3, Me.TabPage4})
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Name = "TabControl1"
        '
        'TabPage1
        '
        Me.TabPage1.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupBox3, Me.Button4, Me.GroupBox2, Me.GroupBox4, Me.Button2, Me.Button3, Me.Button5, Me.Button7, Me.EJ, Me.Ejno, Me.Button1})
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Text = "00000000000"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.AddRange(New System.Windows.Forms.Control() {Me.TextBox1, Me.Button6, Me.TextBox2, Me.Button9, Me.Button8, Me.TextBox3, Me.TextBox5, Me.Button11, Me.GroupBox6})
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Text = "Εντολές"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.AddRange(New System.Windows.Forms.Control() {Me.TextBox6, Me.Button17, Me.Button18, Me.Button19, Me.Button22, Me.Button21, Me.Button20, Me.Button25, Me.Button24, Me.Button23, Me.Button27, Me.Button28, Me.Button26, Me.Button29, Me.Button30, Me.Button31, Me.Button32, Me.Button33, Me.Button16, Me.Button15, Me.Button12, Me.Button13, Me.Button14, Me.Button36, Me.Button37, Me.Button34, Me.Button35})
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Text = "Πώληση"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.Ddate, Me.Label2, Me.Ttime})
        Me.GroupBox3.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(250, 76)
        Me.GroupBox3.Text = "Συσκευή"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Ημερομηνία:"
        '
        'Ddate
        '
        Me.Ddate.AutoSize = True
        Me.Ddate.Location = New System.Drawing.Point(110, 24)
        Me.Ddate.Name = "Ddate"
        Me.Ddate.Text = "__/__/____"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "Ώρα:"
        '
        'Ttime
        '
        Me.Ttime.AutoSize = True
        Me.Ttime.Location = New System.Drawing.Point(110, 50)
        Me.Ttime.Name = "Ttime"
        Me.Ttime.Text = "__:__:__"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(270, 20)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(130, 40)
        Me.Button4.Text = "Σύνδεση"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.AddRange(New System.Windows.Forms.Control() {Me.TextBox7, Me.CheckBox1, Me.CheckBox2, Me.CheckBox3, Me.CheckBox4, Me.TextBox8, Me.CheckBox8, Me.CheckBox7, Me.CheckBox6, Me.CheckBox5, Me.TextBox9, Me.CheckBox12, Me.CheckBox11, Me.CheckBox10, Me.CheckBox9, Me.TextBox10, Me.CheckBox16, Me.CheckBox15, Me.CheckBox14, Me.CheckBox13, Me.TextBox11, Me.CheckBox20, Me.CheckBox19, Me.CheckBox18, Me.CheckBox17, Me.TextBox12, Me.CheckBox24, Me.CheckBox23, Me.CheckBox22, Me.CheckBox21, Me.TextBox19, Me.CheckBox28, Me.CheckBox27, Me.CheckBox26, Me.CheckBox25, Me.TextBox18, Me.CheckBox32, Me.CheckBox31, Me.CheckBox30, Me.CheckBox29})
        Me.GroupBox2.Location = New System.Drawing.Point(8, 90)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(560, 290)
        Me.GroupBox2.Text = "Τίτλος"
        '
        'TextBox7
        '
        Me.TextBox7.Location = New System.Drawing.Point(10, 20)
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.Size = New System.Drawing.Size(370, 22)
        '
        'CheckBox1
        '
        Me.CheckBox1.Location = New System.Drawing.Point(395, 20)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(38, 22)
        Me.CheckBox1.Text = "1"
        '
        'CheckBox2
        '
        Me.CheckBox2.Location = New System.Drawing.Point(435, 20)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(38, 22)
        Me.CheckBox2.Text = "2"
        '
        'CheckBox3
        '
        Me.CheckBox3.Location = New System.Drawing.Point(475, 20)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(38, 22)
        Me.CheckBox3.Text = "3"
        '
        'CheckBox4
        '
        Me.CheckBox4.Location = New System.Drawing.Point(515, 20)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(38, 22)
        Me.CheckBox4.Text = "4"
        '
        'TextBox8
        '
        Me.TextBox8.Location = New System.Drawing.Point(10, 53)
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.Size = New System.Drawing.Size(370, 22)
        '
        'CheckBox8
        '
        Me.CheckBox8.Location = New System.Drawing.Point(395, 53)
        Me.CheckBox8.Name = "CheckBox8"
        Me.CheckBox8.Size = New System.Drawing.Size(38, 22)
        Me.CheckBox8.Text = "1"
        '
        'CheckBox7
        '
        Me.CheckBox7.Location = New System.Drawing.Point(435, 53)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.Size = New System.Drawing.Size(38, 22)
        Me.CheckBox7.Text = "2"
        '
        'CheckBox6
        '
        Me.CheckBox6.Location = New System.Drawing.Point(475, 53)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(38, 22)
        Me.CheckBox6.Text = "3"
        '
        'CheckBox5
        '
        Me.CheckBox5.Location = New System.Drawing.Point(515, 53)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(38, 22)
        Me.CheckBox5.Text = "4"
        '
        'TextBox9
        '
        Me.TextBox9.Location = New System.Drawing.Point(10, 86)
        Me.TextBox9.Name = "TextBox9"
        Me.TextBox9.Size = New System.Drawing.Size(370, 22)
        '
        'CheckBox12
        '
        Me.CheckBox12.Location = New System.Drawing.Point(395, 86)
        Me.CheckBox12.Name = "CheckBox12"
        Me.CheckBox12.Size = New System.Drawing.Size(38, 22)
        Me.CheckBox12.Text = "1"
        '
        'CheckBox11
        '
        Me.CheckBox11.Location = New System.Drawing.Point(435, 86)
        Me.CheckBox11.Name = "CheckBox11"
        Me.CheckBox11.Size = New System.Drawing.Size(38, 22)
        Me.CheckBox11.Text = "2"
        '
        'CheckBox10
        '
        Me.CheckBox10.Location = New System.Drawing.Point(475, 86)
        Me.CheckBox10.Name = "CheckBox10"
        Me.CheckBox10.Size = New System.Drawing.Size(38, 22)
        Me.CheckBox10.Text = "3"
        '
        'CheckBox9
        '
        Me.CheckBox9.Location = New System.Drawing.Point(515, 86)
        Me.CheckBox9.Name = "CheckBox9"
        Me.CheckBox9.Size = New System.Drawing.Size(38, 22)
        Me.CheckBox9.Text = "4"
        '
        'TextBox10
        '
        Me.TextBox10.Location = New System.Drawing.Point(10, 119)
        Me.TextBox10.Name = "TextBox10"
        Me.TextBox10.Size = New System.Drawing.Size(370, 22)
        '
        'CheckBox16
        '
        Me.CheckBox16.Location = New System.Drawing.Point(395, 119)
        Me.CheckBox16.Name = "CheckBox16"
        Me.CheckBox16.Size = New System.Drawing.Size(38, 22)
        Me.CheckBox16.Text = "1"
        '
        'CheckBox15
        '
        Me.CheckBox15.Location = New System.Drawing.Point(435, 119)
        Me.CheckBox15.Name = "CheckBox15"
        Me.CheckBox15.Size = New System.Drawing.Size(38, 22)
        Me.CheckBox15.Text = "2"
        '
        'CheckBox14
        '
        Me.CheckBox14.Location = New System.Drawing.Point(475, 119)
        Me.CheckBox14.Name = "CheckBox14"
        Me.CheckBox14.Size = New System.Drawing.Size(38, 22)
        Me.CheckBox14.Text = "3"
        '
        'CheckBox13
        '
        Me.CheckBox13.Location = New System.Drawing.Point(515, 119)
        Me.CheckBox13.Name = "CheckBox13"
        Me.CheckBox13.Size = New System.Drawing.Size(38, 22)
        Me.CheckBox13.Text = "4"
        '
        'TextBox11
        '
        Me.TextBox11.Location = New System.Drawing.Point(10, 152)
        Me.TextBox11.Name = "TextBox11"
        Me.TextBox11.Size = New System.Drawing.Size(370, 22)
        '
        'CheckBox20
        '
        Me.CheckBox20.Location = New System.Drawing.Point(395, 152)
        Me.CheckBox20.Name = "CheckBox20"
        Me.CheckBox20.Size = New System.Drawing.Size(38, 22)
        Me.CheckBox20.Text = "1"
        '
        'CheckBox19
        '
        Me.CheckBox19.Location = New System.Drawing.Point(435, 152)
        Me.CheckBox19.Name = "CheckBox19"
        Me.CheckBox19.Size = New System.Drawing.Size(38, 22)
        Me.CheckBox19.Text = "2"
        '
        'CheckBox18
        '
        Me.CheckBox18.Location = New System.Drawing.Point(475, 152)
        Me.CheckBox18.Name = "CheckBox18"
        Me.CheckBox18.Size = New System.Drawing.Size(38, 22)
        Me.CheckBox18.Text = "3"
        '
        'CheckBox17
        '
        Me.CheckBox17.Location = New System.Drawing.Point(515, 152)
        Me.CheckBox17.Name = "CheckBox17"
        Me.CheckBox17.Size = New System.Drawing.Size(38, 22)
        Me.CheckBox17.Text = "4"
        '
        'TextBox12
        '
        Me.TextBox12.Location = New System.Drawing.Point(10, 185)
        Me.TextBox12.Name = "TextBox12"
        Me.TextBox12.Size = New System.Drawing.Size(370, 22)
        '
        'CheckBox24
        '
        Me.CheckBox24.Location = New System.Drawing.Point(395, 185)
        Me.CheckBox24.Name = "CheckBox24"
        Me.CheckBox24.Size = New System.Drawing.Size(38, 22)
        Me.CheckBox24.Text = "1"
        '
        'CheckBox23
        '
        Me.CheckBox23.Location = New System.Drawing.Point(435, 185)
        Me.CheckBox23.Name = "CheckBox23"
        Me.CheckBox23.Size = New System.Drawing.Size(38, 22)
        Me.CheckBox23.Text = "2"
        '
        'CheckBox22
        '
        Me.CheckBox22.Location = New System.Drawing.Point(475, 185)
        Me.CheckBox22.Name = "CheckBox22"
        Me.CheckBox22.Size = New System.Drawing.Size(38, 22)
        Me.CheckBox22.Text = "3"
        '
        'CheckBox21
        '
        Me.CheckBox21.Location = New System.Drawing.Point(515, 185)
        Me.CheckBox21.Name = "CheckBox21"
        Me.CheckBox21.Size = New System.Drawing.Size(38, 22)
        Me.CheckBox21.Text = "4"
        '
        'TextBox19
        '
        Me.TextBox19.Location = New System.Drawing.Point(10, 218)
        Me.TextBox19.Name = "TextBox19"
        Me.TextBox19.Size = New System.Drawing.Size(370, 22)
        '
        'CheckBox28
        '
        Me.CheckBox28.Location = New System.Drawing.Point(395, 218)
        Me.CheckBox28.Name = "CheckBox28"
        Me.CheckBox28.Size = New System.Drawing.Size(38, 22)
        Me.CheckBox28.Text = "1"
        '
        'CheckBox27
        '
        Me.CheckBox27.Location = New System.Drawing.Point(435, 218)
        Me.CheckBox27.Name = "CheckBox27"
        Me.CheckBox27.Size = New System.Drawing.Size(38, 22)
        Me.CheckBox27.Text = "2"
        '
        'CheckBox26
        '
        Me.CheckBox26.Location = New System.Drawing.Point(475, 218)
        Me.CheckBox26.Name = "CheckBox26"
        Me.CheckBox26.Size = New System.Drawing.Size(38, 22)
        Me.CheckBox26.Text = "3"
        '
        'CheckBox25
        '
        Me.CheckBox25.Location = New System.Drawing.Point(515, 218)
        Me.CheckBox25.Name = "CheckBox25"
        Me.CheckBox25.Size = New System.Drawing.Size(38, 22)
        Me.CheckBox25.Text = "4"
        '
        'TextBox18
        '
        Me.TextBox18.Location = New System.Drawing.Point(10, 251)
        Me.TextBox18.Name = "TextBox18"
        Me.TextBox18.Size = New System.Drawing.Size(370, 22)
        '
        'CheckBox32
        '
        Me.CheckBox32.Location = New System.Drawing.Point(395, 251)
        Me.CheckBox32.Name = "CheckBox32"
        Me.CheckBox32.Size = New System.Drawing.Size(38, 22)
        Me.CheckBox32.Text = "1"
        '
        'CheckBox31
        '
        Me.CheckBox31.Location = New System.Drawing.Point(435, 251)
        Me.CheckBox31.Name = "CheckBox31"
        Me.CheckBox31.Size = New System.Drawing.Size(38, 22)
        Me.CheckBox31.Text = "2"
        '
        'CheckBox30
        '
        Me.CheckBox30.Location = New System.Drawing.Point(475, 251)
        Me.CheckBox30.Name = "CheckBox30"
        Me.CheckBox30.Size = New System.Drawing.Size(38, 22)
        Me.CheckBox30.Text = "3"
        '
        'CheckBox29
        '
        Me.CheckBox29.Location = New System.Drawing.Point(515, 251)
        Me.CheckBox29.Name = "CheckBox29"
        Me.CheckBox29.Size = New System.Drawing.Size(38, 22)
        Me.CheckBox29.Text = "4"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label3, Me.TextBox13, Me.Label4, Me.TextBox14, Me.Label5, Me.TextBox15, Me.Label6, Me.TextBox16, Me.Label7, Me.TextBox17})
        Me.GroupBox4.Location = New System.Drawing.Point(580, 90)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(200, 190)
        Me.GroupBox4.Text = "Φ.Π.Α."
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 28)
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "A"
        '
        'TextBox13
        '
        Me.TextBox13.Location = New System.Drawing.Point(50, 25)
        Me.TextBox13.Name = "TextBox13"
        Me.TextBox13.Size = New System.Drawing.Size(120, 22)
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(15, 58)
        Me.Label4.Name = "Label4"
        Me.Label4.Text = "B"
        '
        'TextBox14
        '
        Me.TextBox14.Location = New System.Drawing.Point(50, 55)
        Me.TextBox14.Name = "TextBox14"
        Me.TextBox14.Size = New System.Drawing.Size(120, 22)
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(15, 88)
        Me.Label5.Name = "Label5"
        Me.Label5.Text = "C"
        '
        'TextBox15
        '
        Me.TextBox15.Location = New System.Drawing.Point(50, 85)
        Me.TextBox15.Name = "TextBox15"
        Me.TextBox15.Size = New System.Drawing.Size(120, 22)
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(15, 118)
        Me.Label6.Name = "Label6"
        Me.Label6.Text = "D"
        '
        'TextBox16
        '
        Me.TextBox16.Location = New System.Drawing.Point(50, 115)
        Me.TextBox16.Name = "TextBox16"
        Me.TextBox16.Size = New System.Drawing.Size(120, 22)
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(15, 148)
        Me.Label7.Name = "Label7"
        Me.Label7.Text = "E"
        '
        'TextBox17
        '
        Me.TextBox17.Location = New System.Drawing.Point(50, 145)
        Me.TextBox17.Name = "TextBox17"
        Me.TextBox17.Size = New System.Drawing.Size(120, 22)
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(580, 290)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(200, 35)
        Me.Button2.Text = "Προγραμματισμός Φ.Π.Α."
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(8, 390)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(180, 35)
        Me.Button3.Text = "Προγραμματισμός τίτλου"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(198, 390)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(180, 35)
        Me.Button5.Text = "Φορολογική μνήμη"
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(388, 390)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(180, 35)
        Me.Button7.Text = "Αναφορά Ζ"
        '
        'EJ
        '
        Me.EJ.Location = New System.Drawing.Point(388, 432)
        Me.EJ.Name = "EJ"
        Me.EJ.Size = New System.Drawing.Size(50, 22)
        Me.EJ.Text = "EJ"
        '
        'Ejno
        '
        Me.Ejno.Location = New System.Drawing.Point(440, 432)
        Me.Ejno.Name = "Ejno"
        Me.Ejno.Size = New System.Drawing.Size(80, 22)
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(660, 460)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(120, 35)
        Me.Button1.Text = "Έξοδος"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(8, 10)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(500, 22)
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(520, 8)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(120, 26)
        Me.Button6.Text = "Αποστολή"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(8, 42)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(500, 22)
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(520, 40)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(40, 26)
        Me.Button9.Text = "..."
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(570, 40)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(120, 26)
        Me.Button8.Text = "Εκτέλεση"
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(8, 75)
        Me.TextBox3.Multiline = True
        Me.TextBox3.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(500, 330)
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(8, 412)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(500, 22)
        '
        'Button11
        '
        Me.Button11.Location = New System.Drawing.Point(520, 75)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(120, 26)
        Me.Button11.Text = "Καθαρισμός"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.AddRange(New System.Windows.Forms.Control() {Me.TextBox4, Me.Button10, Me.Label8})
        Me.GroupBox6.Location = New System.Drawing.Point(520, 110)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(260, 330)
        Me.GroupBox6.Text = "Ανάγνωση Φ.Μ."
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(10, 20)
        Me.TextBox4.Multiline = True
        Me.TextBox4.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(240, 260)
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(10, 290)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(80, 28)
        Me.Button10.Text = "Start"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(100, 296)
        Me.Label8.Name = "Label8"
        Me.Label8.Text = "Start / End"
        '
        'TextBox6
        '
        Me.TextBox6.Location = New System.Drawing.Point(8, 10)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(250, 22)
        '
        'Button17
        '
        Me.Button17.Location = New System.Drawing.Point(8, 45)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(80, 45)
        Me.Button17.Text = "7"
        '
        'Button18
        '
        Me.Button18.Location = New System.Drawing.Point(92, 45)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(80, 45)
        Me.Button18.Text = "8"
        '
        'Button19
        '
        Me.Button19.Location = New System.Drawing.Point(176, 45)
        Me.Button19.Name = "Button19"
        Me.Button19.Size = New System.Drawing.Size(80, 45)
        Me.Button19.Text = "9"
        '
        'Button22
        '
        Me.Button22.Location = New System.Drawing.Point(8, 95)
        Me.Button22.Name = "Button22"
        Me.Button22.Size = New System.Drawing.Size(80, 45)
        Me.Button22.Text = "4"
        '
        'Button21
        '
        Me.Button21.Location = New System.Drawing.Point(92, 95)
        Me.Button21.Name = "Button21"
        Me.Button21.Size = New System.Drawing.Size(80, 45)
        Me.Button21.Text = "5"
        '
        'Button20
        '
        Me.Button20.Location = New System.Drawing.Point(176, 95)
        Me.Button20.Name = "Button20"
        Me.Button20.Size = New System.Drawing.Size(80, 45)
        Me.Button20.Text = "6"
        '
        'Button25
        '
        Me.Button25.Location = New System.Drawing.Point(8, 145)
        Me.Button25.Name = "Button25"
        Me.Button25.Size = New System.Drawing.Size(80, 45)
        Me.Button25.Text = "1"
        '
        'Button24
        '
        Me.Button24.Location = New System.Drawing.Point(92, 145)
        Me.Button24.Name = "Button24"
        Me.Button24.Size = New System.Drawing.Size(80, 45)
        Me.Button24.Text = "2"
        '
        'Button23
        '
        Me.Button23.Location = New System.Drawing.Point(176, 145)
        Me.Button23.Name = "Button23"
        Me.Button23.Size = New System.Drawing.Size(80, 45)
        Me.Button23.Text = "3"
        '
        'Button27
        '
        Me.Button27.Location = New System.Drawing.Point(8, 195)
        Me.Button27.Name = "Button27"
        Me.Button27.Size = New System.Drawing.Size(80, 45)
        Me.Button27.Text = "0"
        '
        'Button28
        '
        Me.Button28.Location = New System.Drawing.Point(92, 195)
        Me.Button28.Name = "Button28"
        Me.Button28.Size = New System.Drawing.Size(80, 45)
        Me.Button28.Text = "00"
        '
        'Button26
        '
        Me.Button26.Location = New System.Drawing.Point(176, 195)
        Me.Button26.Name = "Button26"
        Me.Button26.Size = New System.Drawing.Size(80, 45)
        Me.Button26.Text = "."
        '
        'Button29
        '
        Me.Button29.Location = New System.Drawing.Point(8, 245)
        Me.Button29.Name = "Button29"
        Me.Button29.Size = New System.Drawing.Size(80, 45)
        Me.Button29.Text = "C"
        '
        'Button30
        '
        Me.Button30.Location = New System.Drawing.Point(280, 45)
        Me.Button30.Name = "Button30"
        Me.Button30.Size = New System.Drawing.Size(150, 45)
        Me.Button30.Text = "ΤΜΗΜΑ #1"
        '
        'Button31
        '
        Me.Button31.Location = New System.Drawing.Point(280, 95)
        Me.Button31.Name = "Button31"
        Me.Button31.Size = New System.Drawing.Size(150, 45)
        Me.Button31.Text = "ΤΜΗΜΑ #2"
        '
        'Button32
        '
        Me.Button32.Location = New System.Drawing.Point(280, 145)
        Me.Button32.Name = "Button32"
        Me.Button32.Size = New System.Drawing.Size(150, 45)
        Me.Button32.Text = "ΤΜΗΜΑ #3"
        '
        'Button33
        '
        Me.Button33.Location = New System.Drawing.Point(280, 195)
        Me.Button33.Name = "Button33"
        Me.Button33.Size = New System.Drawing.Size(150, 45)
        Me.Button33.Text = "ΤΜΗΜΑ #4"
        '
        'Button16
        '
        Me.Button16.Location = New System.Drawing.Point(280, 245)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(150, 45)
        Me.Button16.Text = "ΜΕΤΡΗΤΑ"
        '
        'Button15
        '
        Me.Button15.Location = New System.Drawing.Point(450, 45)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(200, 45)
        Me.Button15.Text = "L/2/"
        '
        'Button12
        '
        Me.Button12.Location = New System.Drawing.Point(450, 95)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(200, 45)
        Me.Button12.Text = "Αναφορά Ζ"
        '
        'Button13
        '
        Me.Button13.Location = New System.Drawing.Point(450, 145)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(200, 45)
        Me.Button13.Text = "TEST_SALE2"
        '
        'Button14
        '
        Me.Button14.Location = New System.Drawing.Point(450, 195)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(200, 45)
        Me.Button14.Text = "TEST_SALE_DISC_SUBTOT"
        '
        'Button36
        '
        Me.Button36.Location = New System.Drawing.Point(450, 245)
        Me.Button36.Name = "Button36"
        Me.Button36.Size = New System.Drawing.Size(200, 45)
        Me.Button36.Text = "BARCODE"
        '
        'Button37
        '
        Me.Button37.Location = New System.Drawing.Point(450, 295)
        Me.Button37.Name = "Button37"
        Me.Button37.Size = New System.Drawing.Size(200, 45)
        Me.Button37.Text = "TEST_SLIP_5_END"
        '
        'Button34
        '
        Me.Button34.Location = New System.Drawing.Point(450, 345)
        Me.Button34.Name = "Button34"
        Me.Button34.Size = New System.Drawing.Size(200, 45)
        Me.Button34.Text = "Button34"
        '
        'Button35
        '
        Me.Button35.Location = New System.Drawing.Point(450, 395)
        Me.Button35.Name = "Button35"
        Me.Button35.Size = New System.Drawing.Size(200, 45)
        Me.Button35.Text = "Button35"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Filter = "Text files|*.txt|All files|*.*"
        '
        'Form1
        '
        Me.ClientSize = New System.Drawing.Size(800, 600)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "Form1"
        Me.Text = "RALDADOR"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox

End Class
