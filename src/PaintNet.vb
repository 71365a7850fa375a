' Installs one embedded plug-in DLL and its INI into the effects folder of a single host program,
' whose install directory is read from the registry. It follows the same pattern as the other
' installer classes (build the table, discover folders in the constructor, then DoInstall) with a
' one-entry table, and it reports through the same three events.
Imports System.IO

Public Class PaintNet
    Public Event WriteSetupIni(ByVal Section As String, ByVal Name As String, ByVal Value As String)
    Public Event WriteLog(ByVal LogTxt As String)
    Public Event PluginInstalled(ByVal ProgName As String)
    Private curAlmebex As New AlmebexApp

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
        ' An upper bound of 0 gives a single entry. Its VersionNr of 3 produces setup keys
        ' PaintNet3 and PaintNet3_PLUGIN_DIR.
        ReDim MyPlugins(0)

        MyPlugins(0).VersionName = "Paint.Net"
        MyPlugins(0).VersionNr = "3"
        MyPlugins(0).Path = ""
        MyPlugins(0).Install = True

        MyPlugins(0).RegKey = "SOFTWARE\Paint.NET"
    End Sub

    Public Sub DoInstall(ByVal Almebex As AlmebexApp)
        curAlmebex = Almebex
        Install()
    End Sub

    Private Sub SearchPluginPath()
        Dim buf As String = ""
        Dim i As Integer

        For i = 0 To MyPlugins.Length - 1
            ' TargetDir is read under HKEY_LOCAL_MACHINE. For a value of X:\app the candidate
            ' folder is X:\app\Effects, which is kept only if it exists.
            buf = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_LOCAL_MACHINE, MyPlugins(i).RegKey, "TargetDir", "")
            If Not buf = "" Then
                buf &= "\Effects"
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
            ' An empty Path, caused by a missing TargetDir or a missing folder, fails
            ' Directory.Exists and is logged as Not found.
            If System.IO.Directory.Exists(Path) And MyPlugins(i).Install Then
                HelperClass.ExtractRessources("CorunInstall.PNCoRun.dll", Path & "\PNCoRun.dll")
                WriteIni(Path)
                RaiseEvent WriteLog(MyPlugins(i).VersionName & ": " & Path & "\PNCoRun.dll")
                RaiseEvent WriteSetupIni("COMPONENTS", "PaintNet" & MyPlugins(i).VersionNr, "1")
                RaiseEvent WriteSetupIni("COMPONENTS", "PaintNet" & MyPlugins(i).VersionNr & "_PLUGIN_DIR", Path)
                RaiseEvent PluginInstalled(MyPlugins(i).VersionName)
            Else
                RaiseEvent WriteLog(MyPlugins(i).VersionName & ": Not found")
            End If
        Next
    End Sub

    Private Sub WriteIni(ByVal Path As String)
        ' Besides the app Path, the menu text comes from the app Name, and UseTransparenz is
        ' written as 0 on every install, replacing any earlier value.
        HelperClass.WritePrivateProfileString("SETTINGS", "Path", curAlmebex.Path, Path & "\PnCorun.ini")
        HelperClass.WritePrivateProfileString("SETTINGS", "mnuName", curAlmebex.Name, Path & "\PnCorun.ini")
        HelperClass.WritePrivateProfileString("SETTINGS", "UseTransparenz", "0", Path & "\PnCorun.ini")
    End Sub

End Class
