''' <summary>
''' Finds per-version plug-in folders of one host program through the registry, then copies an
''' embedded binary and a settings INI into each folder it found. The constructor builds the fixed
''' version table and resolves each entry's folder right away, so Plugins already holds the
''' discovered paths when a caller first reads it. A caller can then change entries through Plugins
''' and call DoInstall, which records the AlmebexApp whose Path and Name go into every INI. Results
''' leave only through the three events; the class writes no log or setup file itself.
''' </summary>
Public Class Freehand
    ''' <summary>
    ''' Handlers decide where setup entries, log text and success notices go. Each found entry
    ''' raises WriteSetupIni twice, WriteLog once and PluginInstalled once, and each other entry
    ''' raises one WriteLog.
    ''' </summary>
    Public Event WriteSetupIni(ByVal Section As String, ByVal Name As String, ByVal Value As String)
    Public Event WriteLog(ByVal LogTxt As String)
    Public Event PluginInstalled(ByVal ProgName As String)
    ''' <summary>
    ''' DoInstall replaces this before Install runs, and WriteEcx reads its Path and Name.
    ''' </summary>
    Private curAlmebex As New AlmebexApp

    ''' <summary>
    ''' This is an array of structures that Plugins returns as the same array, so setting
    ''' Plugins(i).Install or .Path through the getter changes what Install uses.
    ''' </summary>
    Private MyPlugins() As HelperClass.Plugin

    Public Property Plugins() As HelperClass.Plugin()
        Get
            Return MyPlugins
        End Get
        Set(ByVal Value As HelperClass.Plugin())
            MyPlugins = Value
        End Set
    End Property

    Public Sub New()
        InitStruct()
        SearchPluginPath()
    End Sub

    Private Sub InitStruct()
        ' An upper bound of 3 gives four entries. VersionNr feeds setup keys, for example FH11 and
        ' FH11_PLUGIN_DIR for the last entry.
        ReDim MyPlugins(3)

        MyPlugins(0).VersionName = "Macromedia FreeHand 8"
        MyPlugins(0).VersionNr = "8"
        MyPlugins(0).Path = ""
        MyPlugins(0).Install = True

        MyPlugins(0).RegKey = "SOFTWARE\Macromedia\FreeHand\8\Installation"

        MyPlugins(1).VersionName = "Macromedia FreeHand 9"
        MyPlugins(1).VersionNr = "9"
        MyPlugins(1).Path = ""
        MyPlugins(1).Install = True

        MyPlugins(1).RegKey = "SOFTWARE\Macromedia\FreeHand\9\Installation"

        MyPlugins(2).VersionName = "Macromedia FreeHand 10"
        MyPlugins(2).VersionNr = "10"
        MyPlugins(2).Path = ""
        MyPlugins(2).Install = True

        MyPlugins(2).RegKey = "SOFTWARE\Macromedia\FreeHand\10\Installation"

        MyPlugins(3).VersionName = "Macromedia FreeHand MX"
        MyPlugins(3).VersionNr = "11"
        MyPlugins(3).Path = ""
        MyPlugins(3).Install = True

        MyPlugins(3).RegKey = "SOFTWARE\Macromedia\FreeHand\11\Installation"

    End Sub

    Public Sub DoInstall(ByVal Almebex As AlmebexApp)
        ' This must be set before Install, because WriteEcx dereferences it; a Nothing argument
        ' throws there at the first found folder.
        curAlmebex = Almebex
        Install()
    End Sub

    Private Sub SearchPluginPath()
        Dim buf As String = ""
        Dim Language As String = ""
        Dim XtrasDir As String = ""
        Dim i As Integer

        For i = 0 To MyPlugins.Length - 1
            ' An empty InstallPath, or a missing key that ReadRegSetting turns into the default,
            ' leaves this entry's Path empty, so Install reports it as not found.
            buf = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_LOCAL_MACHINE, MyPlugins(i).RegKey, "InstallPath", "")
            If Not buf = "" Then
                Language = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_LOCAL_MACHINE, MyPlugins(i).RegKey, "Language", "")
                ' XtrasDir is read from a subkey named after the Language value. With InstallPath
                ' X:\app, Language lang and no XtrasDir, the result is X:\app\lang\Xtras.
                XtrasDir = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_LOCAL_MACHINE, MyPlugins(i).RegKey & "\" & Language, "XtrasDir", "")
                If XtrasDir = "" Then
                    XtrasDir = "Xtras"
                End If
                buf &= "\" & Language & "\" & XtrasDir
                ' Path is set only when the folder exists; otherwise it keeps the empty string
                ' from InitStruct.
                If System.IO.Directory.Exists(buf) Then
                    MyPlugins(i).Path = buf
                End If
            End If
        Next

    End Sub

    Private Sub Install()
        Dim Path As String = ""
        Dim i As Integer
        For i = 0 To MyPlugins.Length - 1
            Path = MyPlugins(i).Path
            ' Directory.Exists is False for an empty Path, so undiscovered entries fall to the Not
            ' found branch even when Install is True.
            If System.IO.Directory.Exists(Path) And MyPlugins(i).Install Then
                ' The binary is copied before the INI is written. ExtractRessources shows its own
                ' errors in a message box and returns, so the steps below still run.
                HelperClass.ExtractRessources("CorunInstall.ECX.X32", Path & "\Ecx.x32")
                WriteEcx(Path)
                RaiseEvent WriteLog(MyPlugins(i).VersionName & ": " & Path & "\Ecx.x32")
                RaiseEvent WriteSetupIni("COMPONENTS", "FH" & MyPlugins(i).VersionNr, "1")
                RaiseEvent WriteSetupIni("COMPONENTS", "FH" & MyPlugins(i).VersionNr & "_PLUGIN_DIR", Path)
                RaiseEvent PluginInstalled(MyPlugins(i).VersionName)
            Else
                RaiseEvent WriteLog(MyPlugins(i).VersionName & ": Not found")
            End If
        Next

    End Sub

    Private Sub WriteEcx(ByVal Path As String)
        ' All three values go to section SETTINGS of ecx.ini in the plug-in folder, and
        ' WritePrivateProfileString creates the file if it does not exist.
        HelperClass.WritePrivateProfileString("SETTINGS", "Path", curAlmebex.Path, Path & "\ecx.ini")
        HelperClass.WritePrivateProfileString("SETTINGS", "CATEGORY", curAlmebex.Name, Path & "\ecx.ini")
        HelperClass.WritePrivateProfileString("SETTINGS", "NAME", "Auto-Export", Path & "\ecx.ini")
    End Sub

End Class
