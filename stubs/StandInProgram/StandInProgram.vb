' Plain stand-in for the programs that the setup installs and starts (prog20\kontor_r4.exe,
' prog20\kontor_backup.exe) and for the LocalDB installer (sqllocaldb_*bit.msi): stubs/services
' copies this one program under those names. It records each start with its arguments in
' "<its file name>.started.txt" beside it.
Module StandInProgram
    Sub Main(args() As String)
        Dim exe As String = Reflection.Assembly.GetEntryAssembly().Location
        IO.File.AppendAllText(exe & ".started.txt", String.Join(" ", args) & vbLf)
    End Sub
End Module
