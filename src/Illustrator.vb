' Finds the plug-in tools folder of each listed version of one host program, starting from the
' command line registered to open its documents, and installs a version-specific embedded plug-in
' and a settings INI there. As in the other installer classes, the constructor fills the version
' table and resolves folders at once. The caller may then adjust entries through Plugins, and
' DoInstall supplies the AlmebexApp written into each INI. Outcomes are reported only through the
' WriteLog, WriteSetupIni and PluginInstalled events.
Imports System.IO

Public Class Illustrator
    Public Event WriteSetupIni(ByVal Section As String, ByVal Name As String, ByVal Value As String)
    Public Event WriteLog(ByVal LogTxt As String)
    Public Event PluginInstalled(ByVal ProgName As String)
    ''' <summary>
    ''' DoInstall replaces this, and WriteAutoExp reads its Path and Name.
    ''' </summary>
    Private curAlmebex As New AlmebexApp

    ''' <summary>
    ''' Plugins returns this array itself, so edits to an element's Install or Path through the
    ''' getter are what Install sees.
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
        ' This creates seven entries, indexes 0 to 6. Each VersionNr also picks the embedded
        ' resource in Install, so a new entry needs a matching resource.
        ReDim MyPlugins(6)

        MyPlugins(0).VersionName = "Adobe Illustrator 8"
        MyPlugins(0).VersionNr = "8"
        MyPlugins(0).Path = ""
        MyPlugins(0).Install = True

        ' This key lives under HKEY_CLASSES_ROOT, and its default value is the open command line
        ' rather than an install-path value.
        MyPlugins(0).RegKey = "Adobe.Illustrator.8\shell\open\command"

        MyPlugins(1).VersionName = "Adobe Illustrator 9"
        MyPlugins(1).VersionNr = "9"
        MyPlugins(1).Path = ""
        MyPlugins(1).Install = True

        MyPlugins(1).RegKey = "Adobe.Illustrator.9\shell\open\command"

        MyPlugins(2).VersionName = "Adobe Illustrator 10"
        MyPlugins(2).VersionNr = "10"
        MyPlugins(2).Path = ""
        MyPlugins(2).Install = True

        MyPlugins(2).RegKey = "Adobe.Illustrator.10\shell\open\command"

        MyPlugins(3).VersionName = "Adobe Illustrator CS"
        MyPlugins(3).VersionNr = "11"
        MyPlugins(3).Path = ""
        MyPlugins(3).Install = True

        MyPlugins(3).RegKey = "Adobe.Illustrator.11\shell\open\command"

        MyPlugins(4).VersionName = "Adobe Illustrator CS 2"
        MyPlugins(4).VersionNr = "12"
        MyPlugins(4).Path = ""
        MyPlugins(4).Install = True

        MyPlugins(4).RegKey = "Adobe.Illustrator.12\shell\open\command"

        MyPlugins(5).VersionName = "Adobe Illustrator CS 3"
        MyPlugins(5).VersionNr = "13"
        MyPlugins(5).Path = ""
        MyPlugins(5).Install = True

        MyPlugins(5).RegKey = "Adobe.Illustrator.13\shell\open\command"

        MyPlugins(6).VersionName = "Adobe Illustrator CS 4"
        MyPlugins(6).VersionNr = "14"
        MyPlugins(6).Path = ""
        MyPlugins(6).Install = True

        MyPlugins(6).RegKey = "Adobe.Illustrator.14\shell\open\command"

    End Sub

    Public Sub DoInstall(ByVal Almebex As AlmebexApp)
        ' This is set before Install so the INI gets this app's Path and Name; passing Nothing
        ' fails in WriteAutoExp.
        curAlmebex = Almebex
        Install()
    End Sub

    Private Sub SearchPluginPath()
        Dim buf As String = ""
        Dim i As Integer

        For i = 0 To MyPlugins.Length - 1
            ' The empty value name reads the key's default value, which is the command line.
            buf = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, MyPlugins(i).RegKey, "", "")
            If Not buf = "" Then
                ' Example: "X:\dir\app.exe" "%1" loses the placeholder and quotes, leaving
                ' X:\dir\app.exe plus a trailing space, whose directory is X:\dir. A program in
                ' "\Support Files\Contents\Windows" (31 characters) has the install folder above it;
                ' one anywhere else sits in the install folder itself.
                buf = buf.Replace("%1", "")
                buf = buf.Replace("""", "")
                buf = Path.GetDirectoryName(buf)
                If buf.EndsWith(Path.DirectorySeparatorChar & Path.Combine("Support Files", "Contents", "Windows"), StringComparison.OrdinalIgnoreCase) Then
                    ' Keep 31 equal to the length of the suffix tested above, or the wrong number
                    ' of characters is cut off.
                    buf = buf.Substring(0, buf.Length - 31)
                End If
                If System.IO.Directory.Exists(buf) Then
                    ' Subfolders are tried in this order and the first one that exists wins. If
                    ' none exists, buf becomes empty and the entry's Path keeps its empty value.
                    If System.IO.Directory.Exists(buf & "\Zusatzmodule\Werkzeuge") Then
                        buf &= "\Zusatzmodule\Werkzeuge"
                    ElseIf System.IO.Directory.Exists(buf & "\Modules\Outils") Then
                        buf &= "\Modules\Outils"
                    ElseIf System.IO.Directory.Exists(buf & "\Modules externes\Outils") Then
                        buf &= "\Modules externes\Outils"
                    ElseIf System.IO.Directory.Exists(buf & "\Insteekmodules\Gereedschappen") Then
                        buf &= "\Insteekmodules\Gereedschappen"
                    ElseIf System.IO.Directory.Exists(buf & "\Plug-ins\Tools") Then
                        buf &= "\Plug-ins\Tools"
                    ElseIf System.IO.Directory.Exists(buf & "\增效模組\工具") Then
                        buf &= "\增效模組\工具"
                    Else
                        buf = ""
                    End If
                    ' This passes after a match. For the emptied buf, Directory.Exists returns
                    ' False, so Path is left empty.
                    If System.IO.Directory.Exists(buf) Then
                        MyPlugins(i).Path = buf
                    End If
                End If
            End If
        Next

    End Sub

    Private Sub Install()
        ' This local shadows System.IO.Path inside Install, so members of that class need full
        ' qualification here.
        Dim Path As String = ""
        Dim i As Integer
        For i = 0 To MyPlugins.Length - 1
            Path = MyPlugins(i).Path
            If System.IO.Directory.Exists(Path) And MyPlugins(i).Install Then
                ' The resource name includes VersionNr, so version 12 extracts
                ' CorunInstall.autoexp12.aip, and every version is saved as autoexp.aip in the
                ' tools folder.
                HelperClass.ExtractRessources("CorunInstall.autoexp" & MyPlugins(i).VersionNr & ".aip", Path & "\autoexp.aip")
                WriteAutoExp(Path)
                RaiseEvent WriteLog(MyPlugins(i).VersionName & ": " & Path & "\autoexp.aip")
                ' Setup keys follow the same pattern, giving AI12 and AI12_PLUGIN_DIR for that
                ' entry.
                RaiseEvent WriteSetupIni("COMPONENTS", "AI" & MyPlugins(i).VersionNr, "1")
                RaiseEvent WriteSetupIni("COMPONENTS", "AI" & MyPlugins(i).VersionNr & "_PLUGIN_DIR", Path)
                RaiseEvent PluginInstalled(MyPlugins(i).VersionName)
            Else
                RaiseEvent WriteLog(MyPlugins(i).VersionName & ": Not found")
            End If
        Next
    End Sub

    Private Sub WriteAutoExp(ByVal Path As String)
        ' Writes section SETTINGS of autoexp.ini beside the copied plug-in, using the same three
        ' keys as ecx.ini in the Freehand installer.
        HelperClass.WritePrivateProfileString("SETTINGS", "Path", curAlmebex.Path, Path & "\autoexp.ini")
        HelperClass.WritePrivateProfileString("SETTINGS", "CATEGORY", curAlmebex.Name, Path & "\autoexp.ini")
        HelperClass.WritePrivateProfileString("SETTINGS", "Name", "Auto-Export", Path & "\autoexp.ini")
    End Sub

End Class
