' Caches assemblies loaded from raw bytes under their full names for later lookup by Get, which
' returns Nothing before any Load or for unknown names.
Imports System.Reflection

Public Class EmbeddedAssembly

    Shared dic As Dictionary(Of String, [Assembly]) = Nothing

    Shared Sub Load(ByVal ba As Byte())

        If dic Is Nothing Then
            dic = New Dictionary(Of String, [Assembly])()
        End If

        Dim a As [Assembly] = Nothing

        a = System.Reflection.[Assembly].Load(ba)
        ' Loading the same assembly twice makes Add throw on the duplicate key.
        dic.Add(a.FullName, a)

    End Sub

    Shared Function [Get](ByVal assemblyFullName As String) As [Assembly]

        If dic Is Nothing OrElse dic.Count = 0 Then
            Return Nothing
        End If

        If dic.ContainsKey(assemblyFullName) Then
            Return dic(assemblyFullName)
        End If

        Return Nothing

    End Function

End Class
