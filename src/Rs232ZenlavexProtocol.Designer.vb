<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Rs232ZenlavexProtocol
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Rs232ZenlavexProtocol))
        Me.m_Port = New System.IO.Ports.SerialPort(Me.components)
        Me.SuspendLayout()
        ' 
        ' $this
        ' 
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Name = "Rs232ZenlavexProtocol"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents m_Port As System.IO.Ports.SerialPort

End Class
