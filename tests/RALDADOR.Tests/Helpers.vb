Imports System.Diagnostics
Imports System.IO
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The device stand-in on its own serial link (stubs/fiscal-link.sh device), its console lines
''' kept as they come; the tests run inside "stubs/fiscal-link.sh run".
''' </summary>
Friend Class Device
    Implements IDisposable

    Public ReadOnly Port As String
    Private ReadOnly Console As New List(Of String)
    Private ReadOnly Link As Process

    Public Sub New(ByVal ParamArray options() As String)
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        While Not File.Exists(Path.Combine(folder, "stubs", "fiscal-link.sh"))
            folder = Path.GetDirectoryName(folder.TrimEnd("/"c))
        End While
        Dim info As New ProcessStartInfo("sh", String.Format("""{0}"" device {1}", Path.Combine(folder, "stubs", "fiscal-link.sh"), String.Join(" ", options))) With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True,
            .StandardOutputEncoding = Text.Encoding.UTF8}
        Link = Process.Start(info)
        AddHandler Link.OutputDataReceived, Sub(s, e)
                                                SyncLock Console
                                                    Console.Add(e.Data)
                                                End SyncLock
                                            End Sub
        Link.BeginOutputReadLine()
        Port = Shows("/dev/tty")
        Shows("ready")
    End Sub

    ''' <summary>A line typed on the device's keypad.</summary>
    Public Sub Key(ByVal line As String)
        Link.StandardInput.WriteLine(line)
        Link.StandardInput.Flush()
    End Sub

    ''' <summary>The first console line since the start that contains text, waited for.</summary>
    Public Function Shows(ByVal text As String) As String
        For i = 1 To 100
            SyncLock Console
                Dim line As String = Console.Find(Function(l) l IsNot Nothing AndAlso l.Contains(text))
                If line IsNot Nothing Then Return line
            End SyncLock
            Threading.Thread.Sleep(50)
        Next
        Return Nothing
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Key("Q")
        Link.WaitForExit(5000)
    End Sub

End Class

''' <summary>
''' Answers the modal dialogs that a press opens, from a timer of the pressing thread: a message
''' box gets the next answer and its text is kept, FMreport is closed and its text kept.
''' </summary>
Friend Class Dialogs
    Implements IDisposable

    Public ReadOnly Said As New List(Of String)
    Public Report As String
    Private ReadOnly Answers As Queue(Of DialogResult)
    Private ReadOnly Ticker As New Timer With {.Interval = 100}

    Public Sub New(ByVal ParamArray answers() As DialogResult)
        Me.Answers = New Queue(Of DialogResult)(answers)
        AddHandler Ticker.Tick, AddressOf Answer
        Ticker.Start()
    End Sub

    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs)
        For Each open As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not open.Modal OrElse Not open.Visible Then Continue For
            If TypeOf open Is FMreport Then
                Report = DirectCast(open, FMreport).TextBox1.Text
                open.DialogResult = DialogResult.Cancel
            Else
                Dim text As FieldInfo = open.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                Said.Add(If(text Is Nothing, open.Text, CStr(text.GetValue(open))))
                open.DialogResult = If(Answers.Count > 0, Answers.Dequeue(), DialogResult.Cancel)
            End If
            Exit For
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Ticker.Dispose()
    End Sub

End Class

Friend Module Program

    ''' <summary>The program's main window, shown, on its own port.</summary>
    Public Function Open(ByVal port As String) As Form1
        Dim form As New Form1
        form.Show()
        form.PortCMB.Text = port
        Return form
    End Function

    ''' <summary>A press of a button, through its Click event as a user's click raises it.</summary>
    Public Sub Press(ByVal button As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(button, {EventArgs.Empty})
    End Sub

    ''' <summary>A keypad sale of one department line, paid in cash and closed.</summary>
    Public Sub Sell(ByVal form As Form1, ByVal amount As String)
        form.TextBox6.Text = amount
        Press(form.Button30)
        Press(form.Button16)
    End Sub

    ''' <summary>A serial number no earlier run has used, so that report files are new.</summary>
    Public Function NewSerial(ByVal prefix As String) As String
        Return prefix & Now.ToString("HHmmssff")
    End Function

    ''' <summary>The form's protocol control, which the form keeps private.</summary>
    Public Function Link(ByVal form As Form1) As Rs232ZenlavexProtocol
        Return CType(GetType(Form1).GetField("SerPort", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form), Rs232ZenlavexProtocol)
    End Function

End Module
