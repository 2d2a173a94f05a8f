' Plain settings holder for one app's title, shortcut, executable launch parameters, image and
' package name.
Imports IWshRuntimeLibrary

Public Class AppConfig

    Public Property AppTitle As String
    Public Property ShortcutName As String
    Public Property ExeName As String

    Public Property ExeParams As String

    Public Property Image As Image
    Property AppPackagename As String = ""

End Class
