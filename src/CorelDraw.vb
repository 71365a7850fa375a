' Finds which CorelDRAW versions (10 through X5) are registered on the machine and copies a
' matching macro (.gms) file into each found version's Draw\GMS folder. The constructor fills a
' six-entry version table and then resolves each entry's folder from the registry; DoInstall later
' walks the same table and picks the embedded resource by the selected application's type. Results
' leave the class only through its three events, so the handler does the actual logging and ini
' writing. Callers can read or replace the table through Plugins between construction and
' DoInstall.
Imports System
Imports System.IO
Public Class CorelDraw

    ''' <summary>
    ''' Raised twice per installed version: once with the component flag "1" and once with that
    ''' component's directory.
    ''' </summary>
    Public Event WriteSetupIni(ByVal Section As String, ByVal Name As String, ByVal Value As String)
    Public Event WriteLog(ByVal LogTxt As String)
    Public Event PluginInstalled(ByVal ProgName As String)

    ''' <summary>
    ''' Replaced by the argument of DoInstall, so the instance created here is only used until that
    ''' call.
    ''' </summary>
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

    ''' <summary>
    ''' InitStruct must run first, because SearchPluginPath reads the RegKey values it sets.
    ''' </summary>
    Public Sub New()

        '** Create Corel Structure **
        Call InitStruct()

        '** Search for Install Path **
        Call SearchPluginPath()

    End Sub

    Private Sub InitStruct()

        ' Six slots, indices 0 to 5; VersionNr is the number used in both the registry key and the
        ' resource file names, so X3 maps to 13 and X5 to 15.
        ReDim MyPlugins(5)

        MyPlugins(0).VersionName = "CorelDRAW 10"
        MyPlugins(0).VersionNr = "10"
        MyPlugins(0).Path = ""
        MyPlugins(0).Install = True
        MyPlugins(0).RegKey = "CorelDRAW.CMX.10\shell\Open\command"

        MyPlugins(1).VersionName = "CorelDRAW 11"
        MyPlugins(1).VersionNr = "11"
        MyPlugins(1).Path = ""
        MyPlugins(1).Install = True
        MyPlugins(1).RegKey = "CorelDRAW.CMX.11\shell\Open\command"

        MyPlugins(2).VersionName = "CorelDRAW 12"
        MyPlugins(2).VersionNr = "12"
        MyPlugins(2).Path = ""
        MyPlugins(2).Install = True
        MyPlugins(2).RegKey = "CorelDRAW.CMX.12\shell\Open\command"

        MyPlugins(3).VersionName = "CorelDRAW X3"
        MyPlugins(3).VersionNr = "13"
        MyPlugins(3).Path = ""
        MyPlugins(3).Install = True
        MyPlugins(3).RegKey = "CorelDRAW.CMX.13\shell\Open\command"

        MyPlugins(4).VersionName = "CorelDRAW X4"
        MyPlugins(4).VersionNr = "14"
        MyPlugins(4).Path = ""
        MyPlugins(4).Install = True
        MyPlugins(4).RegKey = "CorelDRAW.CMX.14\shell\Open\command"

        MyPlugins(5).VersionName = "CorelDRAW X5"
        MyPlugins(5).VersionNr = "15"
        MyPlugins(5).Path = ""
        MyPlugins(5).Install = True
        MyPlugins(5).RegKey = "CorelDRAW.CMX.15\shell\Open\command"

    End Sub

    Private Sub SearchPluginPath()
        Dim tmpStr As String = ""

        Dim i As Integer
        For i = 0 To MyPlugins.Length - 1

            ' Reads the default value of the CMX file class's open command; an empty result means
            ' that version is not registered and its Path stays empty.
            tmpStr = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, MyPlugins(i).RegKey, "", "")
            If tmpStr <> "" Then
                'Application Found
                tmpStr = tmpStr.Replace("%1", "")
                ' Example: a command of "C:\Corel\Programs\CorelDRW.exe" "%1" loses the
                ' placeholder and quotes, and GetDirectoryName then yields "C:\Corel\Programs".
                tmpStr = tmpStr.Replace(Chr(34), "")
                tmpStr = System.IO.Path.GetDirectoryName(tmpStr)

                ' A directory ending in the 9-character "\Programs" loses it, any other stays as it
                ' is. Example: "C:\Corel\Programs" becomes "C:\Corel", then "C:\Corel\Draw\GMS".
                If tmpStr.EndsWith(Path.DirectorySeparatorChar & "Programs", StringComparison.OrdinalIgnoreCase) Then
                    tmpStr = tmpStr.Substring(0, tmpStr.Length - 9) ' Remove \Programs from path
                End If
                tmpStr = tmpStr & "\Draw\GMS"

                ' Path is set only when the GMS folder exists, so an unfound version keeps an
                ' empty Path.
                If Directory.Exists(tmpStr) Then
                    MyPlugins(i).Path = tmpStr
                End If

            End If

        Next i

    End Sub

    Public Sub DoInstall(ByVal Almebex As AlmebexApp)
        curAlmebex = Almebex

        Dim curPath As String = ""
        Dim Installed As Boolean = False

        Dim i As Integer
        For i = 0 To MyPlugins.Length - 1
            curPath = MyPlugins(i).Path
            Installed = False

            ' Directory.Exists("") is False, so versions without a found folder, like those with
            ' Install cleared, skip straight to the "Not found" log.
            If Directory.Exists(curPath) And MyPlugins(i).Install Then

                ' Both Eurocut types install the same CoRun file and write CORUN keys.
                If curAlmebex.Type = HelperClass.AlmebexAppType.EUROCUT OrElse curAlmebex.Type = HelperClass.AlmebexAppType.EUROCUT_WITHOUT_AC Then
                    'Eurocut Selected

                    If File.Exists(curAlmebex.Path) Then
                        ' Set only when the selected application's file exists, so a present
                        ' CorelDRAW is still logged as "Not found" if that file is missing or the
                        ' type matches no branch.
                        Installed = True

                        ' Example: VersionNr "14" extracts resource "CorunInstall.CoRun14.gms" to
                        ' "<path>\CoRun14.gms".
                        HelperClass.ExtractRessources("CorunInstall.CoRun" & MyPlugins(i).VersionNr & ".gms", _
                                                      curPath & "\CoRun" & MyPlugins(i).VersionNr & ".gms")

                        RaiseEvent WriteLog(MyPlugins(i).VersionName & ": " & curPath & "\CoRun" & MyPlugins(i).VersionNr & ".gms")
                        RaiseEvent WriteSetupIni("COMPONENTS", "CORUN" & MyPlugins(i).VersionNr, "1")
                        RaiseEvent WriteSetupIni("COMPONENTS", "CORUN" & MyPlugins(i).VersionNr & "DIR", curPath)

                    End If

                ElseIf curAlmebex.Type = HelperClass.AlmebexAppType.COCUTPRO Then
                    'Cocut Pro Selected

                    If File.Exists(curAlmebex.Path) Then
                        Installed = True

                        HelperClass.ExtractRessources("CorunInstall.CoCut" & MyPlugins(i).VersionNr & "Prof.gms", _
                                                      curPath & "\CoCut" & MyPlugins(i).VersionNr & "Prof.gms")

                        RaiseEvent WriteLog(MyPlugins(i).VersionName & ": " & curPath & "\CoCut" & MyPlugins(i).VersionNr & "Prof.gms")
                        ' Cocut Pro writes the same COCUT keys as plain Cocut, e.g. COCUT15 and
                        ' COCUT15DIR, so the ini does not tell the two apart.
                        RaiseEvent WriteSetupIni("COMPONENTS", "COCUT" & MyPlugins(i).VersionNr, "1")
                        RaiseEvent WriteSetupIni("COMPONENTS", "COCUT" & MyPlugins(i).VersionNr & "DIR", curPath)

                    End If

                ElseIf curAlmebex.Type = HelperClass.AlmebexAppType.COCUT Then
                    'Cocut Selected

                    If File.Exists(curAlmebex.Path) Then
                        Installed = True

                        HelperClass.ExtractRessources("CorunInstall.CoCut" & MyPlugins(i).VersionNr & ".gms", _
                                                      curPath & "\CoCut" & MyPlugins(i).VersionNr & ".gms")

                        RaiseEvent WriteLog(MyPlugins(i).VersionName & ": " & curPath & "\CoCut" & MyPlugins(i).VersionNr & ".gms")
                        RaiseEvent WriteSetupIni("COMPONENTS", "COCUT" & MyPlugins(i).VersionNr, "1")
                        RaiseEvent WriteSetupIni("COMPONENTS", "COCUT" & MyPlugins(i).VersionNr & "DIR", curPath)

                    End If

                End If

            End If

            ' Each version in the table yields exactly one outcome: a "Not found" log line or a
            ' PluginInstalled event.
            If Not Installed Then
                RaiseEvent WriteLog(MyPlugins(i).VersionName & ": Not found")
            Else
                RaiseEvent PluginInstalled(MyPlugins(i).VersionName)
            End If

        Next i

    End Sub

End Class
