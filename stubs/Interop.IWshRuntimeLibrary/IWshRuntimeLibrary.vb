' Stand-in for the Windows Script Host COM interop assembly (Interop.IWshRuntimeLibrary). There is
' no COM on this machine: CreateShortcut hands out a shortcut whose Save writes a plain text link
' file holding its target, arguments, working folder and description.
Namespace IWshRuntimeLibrary

    Public Interface IWshShortcut
        Property TargetPath As String
        Property Arguments As String
        Property WorkingDirectory As String
        Property Description As String
        Sub Save()
    End Interface

    Public Class WshShellClass
        Public Function CreateShortcut(PathLink As String) As Object
            Return New WshShortcut(PathLink)
        End Function
    End Class

    Friend Class WshShortcut
        Implements IWshShortcut

        Private ReadOnly m_path As String

        Public Sub New(pathLink As String)
            m_path = pathLink
        End Sub

        Public Property TargetPath As String = "" Implements IWshShortcut.TargetPath
        Public Property Arguments As String = "" Implements IWshShortcut.Arguments
        Public Property WorkingDirectory As String = "" Implements IWshShortcut.WorkingDirectory
        Public Property Description As String = "" Implements IWshShortcut.Description

        Public Sub Save() Implements IWshShortcut.Save
            IO.File.WriteAllLines(m_path, {"[Shortcut]",
                                           "TargetPath=" & TargetPath,
                                           "Arguments=" & Arguments,
                                           "WorkingDirectory=" & WorkingDirectory,
                                           "Description=" & Description})
        End Sub
    End Class

End Namespace
