' Stand-in for the multi-language runtime library that Form1 and Rs232ZenlavexProtocol hook,
' which no package registry serves: only the event they subscribe to and its delegate type.
' Nothing in the program switches the language, so nothing raises the event.
Public Class MLRuntime

    Public Delegate Sub LanguageChangedEventHandler()

    Public Shared Event LanguageChanged As LanguageChangedEventHandler

End Class
