''' <summary>
''' Entry point for a setup wizard. main loads three assemblies embedded as resources and hooks
''' AssemblyResolve so the runtime finds them by name without separate files. It fills
''' G_APP_CONFIG_R4 through InitAppInfo, and then creates the setupwizard form, stores it in
''' G_WIZARD and runs it, showing any exception in a message box. With "/dbinstall" on the command
''' line it switches to database-only mode and sets G_TARGETDIR to the parent of the startup folder,
''' so C:\A\B gives C:\A. The public fields hold settings shared by all wizard pages, and Log needs
''' G_WIZARD to exist first.
''' </summary>
Module regdbstart
    Public Const CG_INSTSERVER = "https://install.talmeria.de"
    Public Const CG_INSTUSERNAME = ""
    Public Const CG_INSTPASSWD = ""
    Public Const CG_INSTVERSIONFILE = "config_v213.txt"

    Public Const G_CONNS_LOCALDB = "Data Source=(LocalDB)\MSSQLLocalDB;Integrated Security=True;Connection Timeout=30;language=Deutsch;"
    Public G_REGMODULES As Hashtable
    Public G_WIZARD As setupwizard = Nothing

    Public G_APP_CONFIG_R4 As AppConfig

    Public Sub Log(msg As String)
        G_WIZARD.WriteLog(msg, False)
    End Sub

    Sub main(cmdArgs() As String)
        Try
            Dim assDat As Byte() = My.Resources.Ionic_Zip_Reduced
            EmbeddedAssembly.Load(assDat)
            assDat = My.Resources.Interop_IWshRuntimeLibrary
            EmbeddedAssembly.Load(assDat)
            assDat = My.Resources.Interop_Shell32
            EmbeddedAssembly.Load(assDat)
            AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf CurrentDomain_AssemblyResolve
            Application.EnableVisualStyles()
            InitAppInfo()
            If Environment.CommandLine.IndexOf("/dbinstall") >= 0 Then
                G_INSTALLMODE_DBONLY = True
                Dim dirname = IO.Path.GetFileName(Application.StartupPath)
                G_TARGETDIR = Application.StartupPath.Substring(0, Application.StartupPath.Length - dirname.Length - 1)
            End If

            G_WIZARD = New setupwizard
            Application.Run(G_WIZARD)
        Catch e As Exception
            MsgBox(e.ToString)
        End Try

    End Sub

    Public G_TARGETDIR As String = "C:\Program Files (x86)\Kontor_R4"
    Public G_SQLSERVERNAME As String = My.Computer.Name
    Public G_SQLINTEGRATEDSECURITY As Boolean = True
    Public G_SQLUSERNAME As String = ""
    Public G_SQLPWD As String = ""
    Public G_ZIPFILE As String = ""
    Public G_COMPANYGUID As Guid = Guid.NewGuid
    Public G_CO_Firma As String = ""
    Public G_CO_Name2 As String = ""
    Public G_CO_Email As String = ""
    Public G_CO_Phone As String = ""
    Public G_CO_Street As String = ""
    Public G_CO_Zipcode As String = ""
    Public G_CO_City As String = ""
    Public G_CO_Web As String = ""
    Public G_REGDATA As String = ""
    Public G_INSTALLMODE_DBONLY As Boolean = False

    Private Function CurrentDomain_AssemblyResolve(sender As Object, args As ResolveEventArgs) As Reflection.Assembly
        Return EmbeddedAssembly.Get(args.Name)
    End Function


    Private Sub InitAppInfo()
        Dim exename As String = IO.Path.GetFileName(Process.GetCurrentProcess().MainModule.FileName).ToLower()

        Dim itype = "setup"
        If exename.Split("_"c).Length = 3 Then
            itype = exename.Split("_"c)(2).Split("."c)(0)
        End If
        itype = "pos"

        G_APP_CONFIG_R4 = New AppConfig
        With G_APP_CONFIG_R4
            .ShortcutName = "Kontor R4 ERP"
            .AppTitle = "Kontor R4"
            .Image = My.Resources.R4_Logo
            .ExeName = "prog20\kontor_r4.exe"
            .ExeParams = ""
            .AppPackagename = ""
        End With
    End Sub


End Module
