Module MLString

    ' high level functions

    Private RootNamespace As String = "RALDADOR"
    Private ResMgr As Resources.ResourceManager
    Public SupportedCultures() As String = {"el", "en"}

    ''' <summary>
    ''' Runs once, on the module's first use. The base name must match the embedded resource name,
    ''' here "RALDADOR.MultiLang".
    ''' </summary>
    Sub New()
        If RootNamespace.Length > 0 Then
            ResMgr = New Resources.ResourceManager(RootNamespace + ".MultiLang", Reflection.Assembly.GetExecutingAssembly())
        Else
            ResMgr = New Resources.ResourceManager("MultiLang", Reflection.Assembly.GetExecutingAssembly())
        End If
    End Sub

    Public Sub ml_UseCulture(ByVal ci As System.Globalization.CultureInfo)
        System.Threading.Thread.CurrentThread.CurrentUICulture = ci
    End Sub

    Public Function ml_string(ByVal StringID As Integer, Optional ByVal Text As String = "") As String
        Return ml_resource(StringID)
    End Function

    Public Function ml_resource(ByVal StringID As Integer) As String
        ' Resource keys are "_" plus the number, e.g. ID 12 reads key "_12", resolved for the
        ' current thread's UI culture.
        Return ResMgr.GetString("_" + StringID.ToString())
    End Function

End Module
