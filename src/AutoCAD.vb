' Installs a plot driver, a DLL and a generated menu into each desktop CAD release, full and LT,
' that it finds for the current user, then sets up an auto-import helper. The constructor fills
' two fixed release tables and then resolves each release's support root from the registry into
' Path. DoInstall stores the target application, runs Install and then InstallLT, which share
' bAutoCADFound, and calls InstallAutoImp once only if at least one release received files.
' Progress is reported only through the three events, never through return values.
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Text
Imports System.Diagnostics
Imports System.IO

Public Class AutoCAD
    ''' <summary>
    ''' Seven entries, indexed 0 to 6, one per full release; Path stays empty unless
    ''' SearchPluginPath finds an existing folder, and Install writes files only where the folders
    ''' under Path exist and the Install flag is True.
    ''' </summary>
    Private MyPlugins() As HelperClass.Plugin
    ''' <summary>
    ''' Same layout as MyPlugins but for the LT releases, filled by InitStructLT and
    ''' SearchPluginPathLT and consumed by InstallLT.
    ''' </summary>
    Private MyPluginsLT() As HelperClass.Plugin
    ''' <summary>
    ''' Replaced on each DoInstall call; the directory of its Path is where the menus send their
    ''' output files and where watch.ini and autoimp.exe are placed.
    ''' </summary>
    Private curAlmebex As New AlmebexApp
    ''' <summary>
    ''' Shared by Install and InstallLT; it is reset at the start of DoInstall, so the auto-import
    ''' step follows only a call that actually installed something.
    ''' </summary>
    Private bAutoCADFound As Boolean = False

#Region "Events"
    ''' <summary>
    ''' Raised once per release that received files, carrying its VersionName.
    ''' </summary>
    Public Event PluginInstalled(ByVal ProgName As String)
    ''' <summary>
    ''' Raised with COMPONENTS, ACAD, 1 for every installed release, so a handler may receive the
    ''' same setting several times in one run.
    ''' </summary>
    Public Event WriteSetupIni(ByVal Section As String, ByVal Name As String, ByVal Value As String)
    ''' <summary>
    ''' Raised once per release, with either the resolved root path or "Not found".
    ''' </summary>
    Public Event WriteLog(ByVal LogTxt As String)
#End Region

    ''' <summary>
    ''' Returns the array itself, so a caller can clear Install flags before DoInstall to skip
    ''' releases; an array assigned here is not searched again, so it must bring its own Path
    ''' values.
    ''' </summary>
    Public Property Plugins() As HelperClass.Plugin()
        Get
            Return MyPlugins
        End Get
        Set(ByVal Value As HelperClass.Plugin())
            MyPlugins = Value
        End Set
    End Property

    Public Property PluginsLT() As HelperClass.Plugin()
        Get
            Return MyPluginsLT
        End Get
        Set(ByVal Value As HelperClass.Plugin())
            MyPluginsLT = Value
        End Set
    End Property

    ''' <summary>
    ''' Order matters: the tables must exist before the searches, which read RegKey and write Path
    ''' into the existing elements.
    ''' </summary>
    Public Sub New()
        ' Basisklasse aufrufen
        MyBase.New()

        InitStruct()
        InitStructLT()
        SearchPluginPath()
        SearchPluginPathLT()
    End Sub

    Private Sub InitStruct()
        ' ReDim with upper bound 6 gives seven elements; the loops use Length, so adding a release
        ' means raising the bound and filling the new index.
        ReDim MyPlugins(6)
        MyPlugins(0).VersionName = "AutoCAD 2004"
        MyPlugins(0).VersionNr = ""
        MyPlugins(0).Path = ""
        MyPlugins(0).Install = True
        ' Relative to HKEY_CURRENT_USER; the release-specific subkey named by CurVer is appended
        ' to it in SearchPluginPath.
        MyPlugins(0).RegKey = "Software\Autodesk\AUTOCAD\R16.0"

        MyPlugins(1).VersionName = "AutoCAD 2005"
        MyPlugins(1).VersionNr = ""
        MyPlugins(1).Path = ""
        MyPlugins(1).Install = True
        MyPlugins(1).RegKey = "Software\Autodesk\AUTOCAD\R16.1"

        MyPlugins(2).VersionName = "AutoCAD 2006"
        MyPlugins(2).VersionNr = ""
        MyPlugins(2).Path = ""
        MyPlugins(2).Install = True
        MyPlugins(2).RegKey = "Software\Autodesk\AUTOCAD\R16.2"

        MyPlugins(3).VersionName = "AutoCAD 2007"
        MyPlugins(3).VersionNr = ""
        MyPlugins(3).Path = ""
        MyPlugins(3).Install = True
        MyPlugins(3).RegKey = "Software\Autodesk\AUTOCAD\R17.0"

        MyPlugins(4).VersionName = "AutoCAD 2008"
        MyPlugins(4).VersionNr = ""
        MyPlugins(4).Path = ""
        MyPlugins(4).Install = True
        MyPlugins(4).RegKey = "Software\Autodesk\AUTOCAD\R17.1"

        MyPlugins(5).VersionName = "AutoCAD 2009"
        MyPlugins(5).VersionNr = ""
        MyPlugins(5).Path = ""
        MyPlugins(5).Install = True
        MyPlugins(5).RegKey = "Software\Autodesk\AUTOCAD\R17.2"

        MyPlugins(6).VersionName = "AutoCAD 2010"
        MyPlugins(6).VersionNr = ""
        MyPlugins(6).Path = ""
        MyPlugins(6).Install = True
        MyPlugins(6).RegKey = "Software\Autodesk\AUTOCAD\R18.0"
    End Sub

    Private Sub InitStructLT()
        ' Seven LT entries, 0 to 6, with RegKeys under the LT branch instead of the full-product
        ' branch.
        ReDim MyPluginsLT(6)
        MyPluginsLT(0).VersionName = "AutoCAD 2004 LT"
        MyPluginsLT(0).VersionNr = ""
        MyPluginsLT(0).Path = ""
        MyPluginsLT(0).Install = True
        MyPluginsLT(0).RegKey = "Software\Autodesk\AUTOCAD LT\R9"

        MyPluginsLT(1).VersionName = "AutoCAD 2005 LT"
        MyPluginsLT(1).VersionNr = ""
        MyPluginsLT(1).Path = ""
        MyPluginsLT(1).Install = True
        MyPluginsLT(1).RegKey = "Software\Autodesk\AUTOCAD LT\R10"

        MyPluginsLT(2).VersionName = "AutoCAD 2006 LT"
        MyPluginsLT(2).VersionNr = ""
        MyPluginsLT(2).Path = ""
        MyPluginsLT(2).Install = True
        MyPluginsLT(2).RegKey = "Software\Autodesk\AUTOCAD LT\R11"

        MyPluginsLT(3).VersionName = "AutoCAD 2007 LT"
        MyPluginsLT(3).VersionNr = ""
        MyPluginsLT(3).Path = ""
        MyPluginsLT(3).Install = True
        MyPluginsLT(3).RegKey = "Software\Autodesk\AUTOCAD LT\R12"

        MyPluginsLT(4).VersionName = "AutoCAD 2008 LT"
        MyPluginsLT(4).VersionNr = ""
        MyPluginsLT(4).Path = ""
        MyPluginsLT(4).Install = True
        MyPluginsLT(4).RegKey = "Software\Autodesk\AUTOCAD LT\R13"

        MyPluginsLT(5).VersionName = "AutoCAD 2009 LT"
        MyPluginsLT(5).VersionNr = ""
        MyPluginsLT(5).Path = ""
        MyPluginsLT(5).Install = True
        MyPluginsLT(5).RegKey = "Software\Autodesk\AUTOCAD LT\R14"

        MyPluginsLT(6).VersionName = "AutoCAD 2010 LT"
        MyPluginsLT(6).VersionNr = ""
        MyPluginsLT(6).Path = ""
        MyPluginsLT(6).Install = True
        MyPluginsLT(6).RegKey = "Software\Autodesk\AUTOCAD LT\R15"
    End Sub

#Region "Subs und Funktionen"
    ''' <summary>
    ''' Full releases are processed before LT releases; both loops may install into several releases
    ''' in one call.
    ''' </summary>
    Public Sub DoInstall(ByVal Almebex As AlmebexApp)
        curAlmebex = Almebex
        bAutoCADFound = False
        Install()
        InstallLT()

        ' Runs only once per call, however many releases were installed.
        If bAutoCADFound Then
            'Auto-Import installieren
            InstallAutoImp()
        End If
    End Sub

    Private Sub SearchPluginPath()
        Dim strAutoCADPaths As String = ""
        Dim curVer As String = ""
        Dim i As Integer
        For i = 0 To MyPlugins.Length - 1
            ' Two-step lookup: CurVer names a subkey, so with RegKey "...\R17.0" and CurVer "X"
            ' the root is read from RoamableRootFolder under "...\R17.0\X"; an empty CurVer leaves
            ' only a trailing backslash.
            curVer = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CURRENT_USER, MyPlugins(i).RegKey, "CurVer", "")
            strAutoCADPaths = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CURRENT_USER, MyPlugins(i).RegKey & "\" & curVer, "RoamableRootFolder", "")

            ' Directory.Exists is False for an empty string, so a release without these registry
            ' values keeps Path "".
            If Directory.Exists(strAutoCADPaths) Then
                MyPlugins(i).Path = strAutoCADPaths
            End If
        Next
    End Sub

    Private Sub Install()
        Dim strPlotVerz As String = ""
        Dim strCorunVerz As String = ""

        Dim i As Integer
        For i = 0 To MyPlugins.Length - 1
            ' Path is joined without a separator, so the stored root is expected to end in a
            ' backslash, e.g. "C:\Root\" gives "C:\Root\Plotters" and "C:\Root\Support".
            strPlotVerz = MyPlugins(i).Path & "Plotters"
            strCorunVerz = MyPlugins(i).Path & "Support"

            ' VB's And evaluates all three operands; files are written only when both folders
            ' exist and the release is flagged for installation.
            If Directory.Exists(strPlotVerz) And Directory.Exists(strCorunVerz) And MyPlugins(i).Install = True Then
                ' The plot configuration and the PMP file, which goes into the "PMP Files"
                ' subfolder, belong in Plotters, while the DLL and the generated menu belong in
                ' Support.
                HelperClass.ExtractRessources("CorunInstall.COCUT2000.PC3", strPlotVerz & "\" & "cocut2000.pc3")
                HelperClass.ExtractRessources("CorunInstall.CoCUT.pmp", strPlotVerz & "\" & "PMP Files" & "\" & "CoCUT.pmp")
                HelperClass.ExtractRessources("CorunInstall.CORUN.DLL", strCorunVerz & "\" & "corun.dll")
                WriteMnu(strCorunVerz & "\" & "corun.mnu")
                bAutoCADFound = True

                RaiseEvent WriteLog(MyPlugins(i).VersionName & ": " & MyPlugins(i).Path)
                RaiseEvent WriteSetupIni("COMPONENTS", "ACAD", "1")
                RaiseEvent PluginInstalled(MyPlugins(i).VersionName)
            Else
                RaiseEvent WriteLog(MyPlugins(i).VersionName & ": " & "Not found")
            End If
        Next
    End Sub

    ''' <summary>
    ''' The writer below opens the file in append mode, so the delete is what keeps a rerun from
    ''' stacking a second menu onto the old one.
    ''' </summary>
    Private Sub WriteMnu(ByVal MnuPath As String)
        If File.Exists(MnuPath) Then
            File.Delete(MnuPath)
        End If
        ' Menu macros use forward slashes; the plot and DXF files land in the target application's
        ' directory, the same place WriteWatchIni tells the watcher to look.
        Dim strPluginPath As String = System.IO.Path.GetDirectoryName(curAlmebex.Path).Replace("\", "/")

        ' Create an instance of StreamWriter to write text to a file.
        Dim sw As StreamWriter = New StreamWriter(MnuPath, True, Encoding.Default)
        sw.WriteLine("***MENUGROUP=CoRunPlot")
        sw.WriteLine("***POP1")
        sw.WriteLine("ID_CoRunPlotMnu [CoRun]")
        ' The plot entry is a (command ...) call with each prompt answer quoted via Chr(34); the
        ' two pause tokens stop for user input mid-sequence, and output goes to CoRun.plt in the
        ' application folder.
        sw.WriteLine("ID_CoRunPlot    [Objekte an " & curAlmebex.Name & " übergeben (Plot)...]^C^C^P(command " & Chr(34) & "_-PLOT" & Chr(34) & " " & Chr(34) & "_Y" & Chr(34) & " " & Chr(34) & "Model" & Chr(34) & " " & Chr(34) & "Cocut2000" & Chr(34) & " " & Chr(34) & "User" & Chr(34) & " " & Chr(34) & "M" & Chr(34) & " " & Chr(34) & "_P" & Chr(34) & " " & Chr(34) & Chr(34) & " " & Chr(34) & "_W" & Chr(34) & " pause pause " & Chr(34) & "1=1" & Chr(34) & " " & Chr(34) & "0,0" & Chr(34) & " " & Chr(34) & "_N" & Chr(34) & " " & Chr(34) & "." & Chr(34) & " " & Chr(34) & "_N" & Chr(34) & " " & Chr(34) & "_N" & Chr(34) & " " & Chr(34) & "_Y" & Chr(34) & " " & Chr(34) & strPluginPath & "/CoRun.plt" & Chr(34) & " " & Chr(34) & "_Y" & Chr(34) & " " & Chr(34) & "_Y" & Chr(34) & ")")
        ' The DXF entry exports to CoRun.dxf with version 2000; the backslash waits for the user's
        ' object selection and the semicolons finish the command.
        sw.WriteLine("ID_CoRunDxf     [Objekte an " & curAlmebex.Name & " übergeben (DXF)...]^C^C^P_DXFOUT " & Chr(34) & strPluginPath & "/CoRun.dxf" & Chr(34) & " _V 2000 _O \;;")
        sw.WriteLine("***HELPSTRINGS")
        sw.WriteLine("ID_CoRunPlot    [Alle Objekte werden mit Hilfe einer Plotdatei übergeben.]")
        sw.WriteLine("ID_CoRunDxf     [Selektierte Objekte werden über eine DXF-Datei übergeben, dabei werden Texte und Bemaßungen nicht beachtet.]")
        sw.WriteLine("***ACCELERATORS")
        ' The plot and DXF entries get Ctrl+Shift+1 and Ctrl+Shift+2 respectively.
        sw.WriteLine("ID_CoRunPlot    [CONTROL+SHIFT+" & Chr(34) & "1" & Chr(34) & "]")
        sw.WriteLine("ID_CoRunDxf    [CONTROL+SHIFT+" & Chr(34) & "2" & Chr(34) & "]")
        sw.WriteLine("***TOOLBARS")
        sw.WriteLine("**TB_CoRun")
        sw.WriteLine("ID_CoRunBAR [_Toolbar(" & Chr(34) & "CoRun" & Chr(34) & ", _Top, _Show, 100, 100, 1)]")
        ' The toolbar button repeats the menu's plot macro exactly, so a change to one must be
        ' copied to the other.
        sw.WriteLine("ID_CoRunPlot [_Button(" & Chr(34) & "CoRun (Plot)" & Chr(34) & ", ICON_16_CoRun, ICON_24_CoRun)]^C^C^P(command " & Chr(34) & "_-PLOT" & Chr(34) & " " & Chr(34) & "_Y" & Chr(34) & " " & Chr(34) & "Model" & Chr(34) & " " & Chr(34) & "Cocut2000" & Chr(34) & " " & Chr(34) & "User" & Chr(34) & " " & Chr(34) & "M" & Chr(34) & " " & Chr(34) & "_P" & Chr(34) & " " & Chr(34) & Chr(34) & " " & Chr(34) & "_W" & Chr(34) & " pause pause " & Chr(34) & "1=1" & Chr(34) & " " & Chr(34) & "0,0" & Chr(34) & " " & Chr(34) & "_N" & Chr(34) & " " & Chr(34) & "." & Chr(34) & " " & Chr(34) & "_N" & Chr(34) & " " & Chr(34) & "_N" & Chr(34) & " " & Chr(34) & "_Y" & Chr(34) & " " & Chr(34) & strPluginPath & "/CoRun.plt" & Chr(34) & " " & Chr(34) & "_Y" & Chr(34) & " " & Chr(34) & "_Y" & Chr(34) & ")")
        sw.WriteLine("ID_CoRunDxf [_Button(" & Chr(34) & "CoRun (DXF)" & Chr(34) & ", ICON_16_CoRunDXF, ICON_24_CoRunDXF)]^C^C^P_DXFOUT " & Chr(34) & strPluginPath & "/CoRun.dxf" & Chr(34) & " _V 2000 _O \;;")

        ' Flush and close the StreamWriter.
        sw.Flush()
        sw.Close()
        sw = Nothing
    End Sub

    ''' <summary>
    ''' Same two-step registry lookup as SearchPluginPath, applied to the LT table.
    ''' </summary>
    Private Sub SearchPluginPathLT()
        Dim strAutoCADPaths As String = ""
        Dim curVer As String = ""

        Dim i As Integer
        For i = 0 To MyPluginsLT.Length - 1
            curVer = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CURRENT_USER, MyPluginsLT(i).RegKey, "CurVer", "")
            strAutoCADPaths = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CURRENT_USER, MyPluginsLT(i).RegKey & "\" & curVer, "RoamableRootFolder", "")

            If Directory.Exists(strAutoCADPaths) Then
                MyPluginsLT(i).Path = strAutoCADPaths
            End If
        Next
    End Sub

    ''' <summary>
    ''' Mirrors Install with the same resource files and the same ACAD component setting; only the
    ''' menu writer differs.
    ''' </summary>
    Private Sub InstallLT()
        Dim strPlotVerz As String = ""
        Dim strCorunVerz As String = ""

        Dim i As Integer
        For i = 0 To MyPluginsLT.Length - 1
            strPlotVerz = MyPluginsLT(i).Path & "Plotters"
            strCorunVerz = MyPluginsLT(i).Path & "Support"

            If Directory.Exists(strPlotVerz) And Directory.Exists(strCorunVerz) And MyPluginsLT(i).Install = True Then
                HelperClass.ExtractRessources("CorunInstall.COCUT2000.PC3", strPlotVerz & "\" & "cocut2000.pc3")
                HelperClass.ExtractRessources("CorunInstall.CoCUT.pmp", strPlotVerz & "\" & "PMP Files" & "\" & "CoCUT.pmp")
                HelperClass.ExtractRessources("CorunInstall.CORUN.DLL", strCorunVerz & "\" & "corun.dll")
                WriteMnuLT(strCorunVerz & "\" & "corun.mnu")
                bAutoCADFound = True

                RaiseEvent WriteLog(MyPluginsLT(i).VersionName & ": " & MyPluginsLT(i).Path)
                RaiseEvent WriteSetupIni("COMPONENTS", "ACAD", "1")
                RaiseEvent PluginInstalled(MyPluginsLT(i).VersionName)
            Else
                RaiseEvent WriteLog(MyPluginsLT(i).VersionName & ": " & "Not found")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Differs from WriteMnu only in the plot macros, which use a semicolon-separated command-line
    ''' answer sequence instead of a (command ...) call; the DXF, help, accelerator and toolbar
    ''' lines match.
    ''' </summary>
    Private Sub WriteMnuLT(ByVal MnuPath As String)
        If File.Exists(MnuPath) Then
            File.Delete(MnuPath)
        End If
        Dim strPluginPath As String = System.IO.Path.GetDirectoryName(curAlmebex.Path).Replace("\", "/")

        ' Create an instance of StreamWriter to write text to a file.
        Dim sw As StreamWriter = New StreamWriter(MnuPath, True, Encoding.Default)
        sw.WriteLine("***MENUGROUP=CoRunPlot")
        sw.WriteLine("***POP1")
        sw.WriteLine("ID_CoRunPlotMnu [CoRun]")
        sw.WriteLine("ID_CoRunPlot    [Objekte an " & curAlmebex.Name & " übergeben (Plot)...]^C^C^P-PLOT _Y; cocut2000.pc3;User;_M;_P;;;1:1;;;;;;_Y " & Chr(34) & strPluginPath & "/CoRun.plt" & Chr(34) & ";_Y;_Y;;")
        sw.WriteLine("ID_CoRunDxf     [Objekte an " & curAlmebex.Name & " übergeben (DXF)...]^C^C^P_DXFOUT " & Chr(34) & strPluginPath & "/CoRun.dxf" & Chr(34) & " _V 2000 _O \;;")
        sw.WriteLine("***HELPSTRINGS")
        sw.WriteLine("ID_CoRunPlot    [Alle Objekte werden mit Hilfe einer Plotdatei übergeben.]")
        sw.WriteLine("ID_CoRunDxf     [Selektierte Objekte werden über eine DXF-Datei übergeben, dabei werden Texte und Bemaßungen nicht beachtet.]")
        sw.WriteLine("***ACCELERATORS")
        sw.WriteLine("ID_CoRunPlot    [CONTROL+SHIFT+" & Chr(34) & "1" & Chr(34) & "]")
        sw.WriteLine("ID_CoRunDxf    [CONTROL+SHIFT+" & Chr(34) & "2" & Chr(34) & "]")
        sw.WriteLine("***TOOLBARS")
        sw.WriteLine("**TB_CoRun")
        sw.WriteLine("ID_CoRunBAR [_Toolbar(" & Chr(34) & "CoRun" & Chr(34) & ", _Top, _Show, 100, 100, 1)]")
        ' Unlike the menu line above, this macro ends with a trailing space after the final
        ' semicolons.
        sw.WriteLine("ID_CoRunPlot [_Button(" & Chr(34) & "CoRun (Plot)" & Chr(34) & ", ICON_16_CoRun, ICON_24_CoRun)]^C^C^P-PLOT _Y; cocut2000.pc3;User;_M;_P;;;1:1;;;;;;_Y " & Chr(34) & strPluginPath & "/CoRun.plt" & Chr(34) & ";_Y;_Y;; ")
        sw.WriteLine("ID_CoRunDxf [_Button(" & Chr(34) & "CoRun (DXF)" & Chr(34) & ", ICON_16_CoRunDXF, ICON_24_CoRunDXF)]^C^C^P_DXFOUT " & Chr(34) & strPluginPath & "/CoRun.dxf" & Chr(34) & " _V 2000 _O \;;")

        ' Flush and close the StreamWriter.
        sw.Flush()
        sw.Close()
        sw = Nothing
    End Sub

    ''' <summary>
    ''' watch.ini is written and the autostart registered before the executable exists; only
    ''' extraction and launch are inside the Try, so their failures are swallowed while errors from
    ''' the first two steps reach DoInstall's caller.
    ''' </summary>
    Private Sub InstallAutoImp()
        WriteWatchIni()
        ' The autostart entry points at autoimp.exe in the application directory, the same path
        ' the extraction below writes to.
        HelperClass.SetAutoStart("Auto-Import for " & curAlmebex.Name, System.IO.Path.GetDirectoryName(curAlmebex.Path) & "\autoimp.exe")

        Try
            HelperClass.ExtractRessources("CorunInstall.AUTOIMP.EXE", Path.GetDirectoryName(curAlmebex.Path) & "\autoimp.exe")
            Process.Start(Path.GetDirectoryName(curAlmebex.Path) & "\autoimp.exe")
        Catch exWrite As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Each section pairs a watched output file with the command line that opens it: for Path
    ''' "C:\App\app.exe" this gives FileToWatch "C:\App\CoRun.plt" and AppStart "C:\App\app.exe
    ''' C:\App\CoRun.plt".
    ''' </summary>
    Private Sub WriteWatchIni()
        Dim strPluginPath As String = Path.GetDirectoryName(curAlmebex.Path)
        Dim strWatchIni As String = strPluginPath & "\watch.ini"
        HelperClass.WritePrivateProfileString("WatchSettings", "CutDirect", "0", strWatchIni)
        HelperClass.WritePrivateProfileString("WatchSettings", "FrameClass", "COCUT_Frame", strWatchIni)
        ' CheckBoxCount is 2, but only the pair with suffix 1 is written here.
        HelperClass.WritePrivateProfileString("WatchSettings", "CheckBoxCount", "2", strWatchIni)
        HelperClass.WritePrivateProfileString("WatchSettings", "CB_ID_1", "38", strWatchIni)
        HelperClass.WritePrivateProfileString("WatchSettings", "CB_Val_1", "0", strWatchIni)
        HelperClass.WritePrivateProfileString("WatchSettings", "Time", "1000", strWatchIni)
        HelperClass.WritePrivateProfileString("CoRun_PLT", "AppStart", curAlmebex.Path & " " & strPluginPath & "\CoRun.plt", strWatchIni)
        HelperClass.WritePrivateProfileString("CoRun_PLT", "FileToWatch", strPluginPath & "\CoRun.plt", strWatchIni)
        HelperClass.WritePrivateProfileString("CoRun_PLT", "CODE", "eurocut.ini", strWatchIni)
        HelperClass.WritePrivateProfileString("CoRun_DXF", "AppStart", curAlmebex.Path & " " & strPluginPath & "\CoRun.dxf", strWatchIni)
        HelperClass.WritePrivateProfileString("CoRun_DXF", "FileToWatch", strPluginPath & "\CoRun.dxf", strWatchIni)
        HelperClass.WritePrivateProfileString("CoRun_DXF", "CODE", "eurocut.ini", strWatchIni)
        ' DeleteFile is set only for the DXF section; the PLT section carries no such key.
        HelperClass.WritePrivateProfileString("CoRun_DXF", "DeleteFile", "1", strWatchIni)
    End Sub
#End Region
End Class
