' Installs plugins for a set of host programs on behalf of one product registered under
' HKEY_CLASSES_ROOT, either through this form or silently from command-line arguments. In
' interactive mode, InitStruct reads the product table from the registry. The combo box lists the
' products whose program file exists, and the list view shows every installer's plugin entries as
' checkable rows whose Tag points back into local plugin arrays. Double-clicking a row edits its
' folder. Install copies the check marks into those arrays, hands them back to the installers and
' calls DoInstall on each one for selAlmebex. The installers report back through events, and
' PluginInstalled collects the names shown after an interactive install.
Imports Microsoft.Win32
Imports System.IO
Public Class Form1
    ''' <summary>
    ''' One installer object per host program. Form1_Load subscribes to the same three events on
    ''' each, and both install paths call DoInstall on them in the same fixed order.
    ''' </summary>
    Dim CD As New CorelDraw
    Dim AI As New Illustrator
    Dim FH As New Freehand
    Dim ACAD As New AutoCAD
    Dim PAINTNET As New PaintNet

    ''' <summary>
    ''' Taken from the installers in FillListView. Row Tags such as "AI_3" index into these arrays:
    ''' double-click edits Path, and UpdatePlugins sets Install and writes them back. They stay
    ''' Nothing in silent mode, which never calls FillListView.
    ''' </summary>
    Dim CDPlugins() As HelperClass.Plugin
    Dim AIPlugins() As HelperClass.Plugin
    Dim FHPlugins() As HelperClass.Plugin
    Dim ACADPlugins() As HelperClass.Plugin
    Dim ACADLTPlugins() As HelperClass.Plugin
    Dim PaintNetPlugins() As HelperClass.Plugin
    ''' <summary>
    ''' Filled only by PluginInstalled and shown only by btnInstall_Click. In silent mode it grows
    ''' but is never displayed.
    ''' </summary>
    Dim strInstalledPlugins As String = ""
    ''' <summary>
    ''' Holds 33 entries, indices 0 to 32, rebuilt by InitStruct on each FillComboBox call.
    ''' </summary>
    Dim Almebex() As AlmebexApp
    ''' <summary>
    ''' The product the plugins are installed for. It is set from the combo box selection in
    ''' interactive mode, or built from the command-line arguments in silent mode.
    ''' </summary>
    Dim selAlmebex As New AlmebexApp
    ''' <summary>
    ''' Caption texts are chosen by the culture the OS was installed with, not by the current user's
    ''' UI culture.
    ''' </summary>
    Dim MyRes As New CorunInstall.ResStrings(System.Globalization.CultureInfo.InstalledUICulture)
    ''' <summary>
    ''' Windows Forms and the folder dialog need a single-threaded apartment on the UI thread.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(New Form1)
    End Sub
    Public Sub New()
        MyBase.New()
        ' Visual styles are enabled only where the OS supports themes, and before
        ' InitializeComponent so the controls are created with them.
        If Windows.Forms.OSFeature.Feature.IsPresent(Windows.Forms.OSFeature.Themes) Then
            Application.EnableVisualStyles()
            Application.DoEvents()
        End If
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' Reads the arguments and wires the installer events, then either fills the form or runs every
    ''' applicable install silently and closes.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Element 0 is the program path. The keywords name, path and type are matched
        ' case-insensitively, and each takes the following argument as its value; for example:
        ' setup.exe name Demo path C:\App\app.exe type 2. In interactive mode these values are
        ' replaced as soon as the combo box selects a product.
        Dim strCommand() As String = System.Environment.GetCommandLineArgs
        For intCount As Integer = 0 To strCommand.Length - 1
            If strCommand(intCount).ToLower = "name" Then
                selAlmebex.Name = strCommand(intCount + 1)
            ElseIf strCommand(intCount).ToLower = "path" Then
                selAlmebex.Path = strCommand(intCount + 1)
            ElseIf strCommand(intCount).ToLower = "type" Then
                ' CInt throws on a non-numeric value, which ends Form1_Load before any events are
                ' wired.
                selAlmebex.Type = CInt(strCommand(intCount + 1))
            End If
        Next

        ' Register Events
        AddHandler CD.WriteLog, AddressOf WriteLog
        AddHandler CD.WriteSetupIni, AddressOf WriteSetupIni
        AddHandler CD.PluginInstalled, AddressOf PluginInstalled

        AddHandler AI.WriteLog, AddressOf WriteLog
        AddHandler AI.WriteSetupIni, AddressOf WriteSetupIni
        AddHandler AI.PluginInstalled, AddressOf PluginInstalled

        AddHandler FH.WriteLog, AddressOf WriteLog
        AddHandler FH.WriteSetupIni, AddressOf WriteSetupIni
        AddHandler FH.PluginInstalled, AddressOf PluginInstalled

        AddHandler ACAD.WriteLog, AddressOf WriteLog
        AddHandler ACAD.WriteSetupIni, AddressOf WriteSetupIni
        AddHandler ACAD.PluginInstalled, AddressOf PluginInstalled

        AddHandler PAINTNET.WriteLog, AddressOf WriteLog
        AddHandler PAINTNET.WriteSetupIni, AddressOf WriteSetupIni
        AddHandler PAINTNET.PluginInstalled, AddressOf PluginInstalled

        ' Seven or more elements, meaning the program path plus three name/value pairs, select
        ' silent mode: no captions, no registry scan, no lists, just the installs and Close. Any
        ' shorter argument list shows the form.
        If strCommand.Length < 7 Then
            'Language Support
            ColumnHeader1.Text = MyRes.GetString("NAMECOL", "Name")
            ColumnHeader2.Text = MyRes.GetString("PLUGINCOL", "Plugin Verzeichnis")
            btnInstall.Text = MyRes.GetString("INSTALL", "Installieren")
            btnClose.Text = MyRes.GetString("CLOSE", "Beenden")

            Label1.Text = MyRes.GetString("HINWEIS", "Auf der linken Seite finden Sie die verschiedenen Programme für die Plugins verfügbar sind. Programme die automatisch gefunden wurden sind in der Liste bereits ausgewählt. Sollte eines Ihrer Programme nicht ausgewählt sein, so können Sie das Installationsverzeichnis auch manuell durch einen Doppelklick auf das entsprechende Programm auswählen.")

            ' FillComboBox must run first, because FillListView reads the combo box items to
            ' decide whether the AutoCAD and PaintNet rows appear.
            FillComboBox()
            FillListView()
        Else
            ' Silent mode never calls UpdatePlugins, so each installer keeps the Install flags and
            ' paths it holds itself. selAlmebex comes only from the arguments; InitStruct and the
            ' File.Exists check are not run.
            CD.DoInstall(selAlmebex)
            AI.DoInstall(selAlmebex)
            FH.DoInstall(selAlmebex)
            ' Same host filter as btnInstall_Click: the AutoCAD installer is skipped for COCUT and
            ' EUROCUT_WITHOUT_AC, and the PaintNet installer is skipped only for COCUT.
            If selAlmebex.Type <> HelperClass.AlmebexAppType.COCUT Then
                If selAlmebex.Type <> HelperClass.AlmebexAppType.EUROCUT_WITHOUT_AC Then
                    ACAD.DoInstall(selAlmebex)
                End If
                PAINTNET.DoInstall(selAlmebex)
            End If
            Close()
        End If
    End Sub
    ''' <summary>
    ''' For each product, Name comes from ProductName under its Setup key, with the literal as the
    ''' last argument, and Path joins the default values of its home and app keys with a backslash.
    ''' Example: home C:\Prog and app run.exe give C:\Prog\run.exe; if both reads are empty, Path is
    ''' just "\", which File.Exists in FillComboBox rejects.
    ''' </summary>
    Private Sub InitStruct()
        ' The bound 32 gives 33 slots. Adding a product means raising it and filling the new slot,
        ' because FillComboBox reads Path on every element and an unfilled slot would be Nothing.
        ReDim Almebex(32)
        Almebex(0) = New AlmebexApp
        Almebex(0).Name = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\CoCut Std\Setup", "ProductName", "CoCut Standard")
        Almebex(0).Path = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\CoCut Std\home", "", "") + "\" + HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\CoCut Std\app", "", "")
        ' The only COCUT entry. It hides the AutoCAD and PaintNet rows when it is the sole product
        ' found, and it skips both of those installers when it is selected.
        Almebex(0).Type = HelperClass.AlmebexAppType.COCUT

        Almebex(1) = New AlmebexApp
        Almebex(1).Name = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\CoCut Professional\Setup", "ProductName", "CoCut Professional")
        Almebex(1).Path = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\CoCut Professional\home", "", "") + "\" + HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\CoCut Professional\app", "", "")
        ' COCUTPRO passes both host filters in the install code, so every installer runs for it.
        Almebex(1).Type = HelperClass.AlmebexAppType.COCUTPRO

        Almebex(2) = New AlmebexApp
        Almebex(2).Name = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\EuroCUT 6 Basic\Setup", "ProductName", "EuroCUT Basic 6")
        Almebex(2).Path = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\EuroCUT 6 Basic\home", "", "") + "\" + HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\EuroCUT 6 Basic\app", "", "")
        Almebex(2).Type = HelperClass.AlmebexAppType.EUROCUT

        Almebex(3) = New AlmebexApp
        Almebex(3).Name = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\EuroCUT 6 Demo\Setup", "ProductName", "EuroCUT Demo 6")
        Almebex(3).Path = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\EuroCUT 6 Demo\home", "", "") + "\" + HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\EuroCUT 6 Demo\app", "", "")
        Almebex(3).Type = HelperClass.AlmebexAppType.EUROCUT

        Almebex(4) = New AlmebexApp
        Almebex(4).Name = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\EuroCUT 6 Design\Setup", "ProductName", "EuroCUT Design 6")
        Almebex(4).Path = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\EuroCUT 6 Design\home", "", "") + "\" + HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\EuroCUT 6 Design\app", "", "")
        Almebex(4).Type = HelperClass.AlmebexAppType.EUROCUT

        Almebex(5) = New AlmebexApp
        Almebex(5).Name = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\EuroCUT 6 Multi-User\Setup", "ProductName", "EuroCUT Multi-User 6")
        Almebex(5).Path = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\EuroCUT 6 Multi-User\home", "", "") + "\" + HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\EuroCUT 6 Multi-User\app", "", "")
        Almebex(5).Type = HelperClass.AlmebexAppType.EUROCUT

        Almebex(6) = New AlmebexApp
        Almebex(6).Name = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\EuroCUT 6 Professional\Setup", "ProductName", "EuroCUT Professional 6")
        Almebex(6).Path = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\EuroCUT 6 Professional\home", "", "") + "\" + HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\EuroCUT 6 Professional\app", "", "")
        Almebex(6).Type = HelperClass.AlmebexAppType.EUROCUT

        Almebex(7) = New AlmebexApp
        Almebex(7).Name = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT Production & Design\Setup", "ProductName", "OptiSCOUT Production & Design")
        Almebex(7).Path = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT Production & Design\home", "", "") + "\" + HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT Production & Design\app", "", "")
        Almebex(7).Type = HelperClass.AlmebexAppType.EUROCUT

        Almebex(8) = New AlmebexApp
        Almebex(8).Name = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT Frontend & Design\Setup", "ProductName", "OptiSCOUT Frontend & Design")
        Almebex(8).Path = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT Frontend & Design\home", "", "") + "\" + HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT Frontend & Design\app", "", "")
        Almebex(8).Type = HelperClass.AlmebexAppType.EUROCUT

        Almebex(9) = New AlmebexApp
        Almebex(9).Name = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT Production\Setup", "ProductName", "OptiSCOUT Production")
        Almebex(9).Path = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT Production\home", "", "") + "\" + HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT Production\app", "", "")
        Almebex(9).Type = HelperClass.AlmebexAppType.EUROCUT

        Almebex(10) = New AlmebexApp
        Almebex(10).Name = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT Laser\Setup", "ProductName", "OptiSCOUT Laser")
        Almebex(10).Path = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT Laser\home", "", "") + "\" + HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT Laser\app", "", "")
        Almebex(10).Type = HelperClass.AlmebexAppType.EUROCUT

        Almebex(11) = New AlmebexApp
        Almebex(11).Name = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT Frontend\Setup", "ProductName", "OptiSCOUT Frontend")
        Almebex(11).Path = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT Frontend\home", "", "") + "\" + HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT Frontend\app", "", "")
        Almebex(11).Type = HelperClass.AlmebexAppType.EUROCUT

        Almebex(12) = New AlmebexApp
        Almebex(12).Name = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT Design\Setup", "ProductName", "OptiSCOUT Design")
        Almebex(12).Path = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT Design\home", "", "") + "\" + HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT Design\app", "", "")
        Almebex(12).Type = HelperClass.AlmebexAppType.EUROCUT

        Almebex(13) = New AlmebexApp
        Almebex(13).Name = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\EuroCUT 7 Professional\Setup", "ProductName", "EuroCUT Professional 7")
        Almebex(13).Path = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\EuroCUT 7 Professional\home", "", "") + "\" + HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\EuroCUT 7 Professional\app", "", "")
        Almebex(13).Type = HelperClass.AlmebexAppType.EUROCUT

        Almebex(14) = New AlmebexApp
        Almebex(14).Name = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\EuroCUT 7 Basic\Setup", "ProductName", "EuroCUT Basic 7")
        Almebex(14).Path = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\EuroCUT 7 Basic\home", "", "") + "\" + HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\EuroCUT 7 Basic\app", "", "")
        Almebex(14).Type = HelperClass.AlmebexAppType.EUROCUT

        Almebex(15) = New AlmebexApp
        Almebex(15).Name = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\EuroCUT 7 Demo\Setup", "ProductName", "EuroCUT Demo 7")
        Almebex(15).Path = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\EuroCUT 7 Demo\home", "", "") + "\" + HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\EuroCUT 7 Demo\app", "", "")
        Almebex(15).Type = HelperClass.AlmebexAppType.EUROCUT

        Almebex(16) = New AlmebexApp
        Almebex(16).Name = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\EuroCUT 7 Design\Setup", "ProductName", "EuroCUT Design 7")
        Almebex(16).Path = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\EuroCUT 7 Design\home", "", "") + "\" + HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\EuroCUT 7 Design\app", "", "")
        Almebex(16).Type = HelperClass.AlmebexAppType.EUROCUT

        Almebex(17) = New AlmebexApp
        Almebex(17).Name = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\SmartStone Demo\Setup", "ProductName", "SmartStone Demo")
        Almebex(17).Path = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\SmartStone Demo\home", "", "") + "\" + HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\SmartStone Demo\app", "", "")
        Almebex(17).Type = HelperClass.AlmebexAppType.EUROCUT

        Almebex(18) = New AlmebexApp
        Almebex(18).Name = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\SmartStone\Setup", "ProductName", "SmartStone")
        Almebex(18).Path = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\SmartStone\home", "", "") + "\" + HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\SmartStone\app", "", "")
        Almebex(18).Type = HelperClass.AlmebexAppType.EUROCUT

        Almebex(19) = New AlmebexApp
        Almebex(19).Name = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\SmartCut Pro 3\Setup", "ProductName", "SmartCut Pro 3")
        Almebex(19).Path = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\SmartCut Pro 3\home", "", "") + "\" + HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\SmartCut Pro 3\app", "", "")
        Almebex(19).Type = HelperClass.AlmebexAppType.EUROCUT

        Almebex(20) = New AlmebexApp
        Almebex(20).Name = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\SmartCut Pro 3 Demo\Setup", "ProductName", "SmartCut Pro 3 Demo")
        Almebex(20).Path = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\SmartCut Pro 3 Demo\home", "", "") + "\" + HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\SmartCut Pro 3 Demo\app", "", "")
        Almebex(20).Type = HelperClass.AlmebexAppType.EUROCUT

        Almebex(21) = New AlmebexApp
        Almebex(21).Name = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\SmartVector Pro 3\Setup", "ProductName", "SmartVector Pro 3")
        Almebex(21).Path = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\SmartVector Pro 3\home", "", "") + "\" + HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\SmartVector Pro 3\app", "", "")
        Almebex(21).Type = HelperClass.AlmebexAppType.EUROCUT

        Almebex(22) = New AlmebexApp
        Almebex(22).Name = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\CoStone\Setup", "ProductName", "CoStone")
        Almebex(22).Path = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\CoStone\home", "", "") + "\" + HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\CoStone\app", "", "")
        ' The only EUROCUT_WITHOUT_AC entry: the AutoCAD installer is skipped for it, but PaintNet
        ' still runs.
        Almebex(22).Type = HelperClass.AlmebexAppType.EUROCUT_WITHOUT_AC

        Almebex(23) = New AlmebexApp
        Almebex(23).Name = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT RollCutterEdition\Setup", "ProductName", "OptiSCOUT Roll Cutter Edition")
        Almebex(23).Path = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT RollCutterEdition\home", "", "") + "\" + HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT RollCutterEdition\app", "", "")
        Almebex(23).Type = HelperClass.AlmebexAppType.EUROCUT

        Almebex(24) = New AlmebexApp
        Almebex(24).Name = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT WildEdition\Setup", "ProductName", "OptiSCOUT Wild Edition")
        Almebex(24).Path = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT WildEdition\home", "", "") + "\" + HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT WildEdition\app", "", "")
        Almebex(24).Type = HelperClass.AlmebexAppType.EUROCUT

        Almebex(25) = New AlmebexApp
        Almebex(25).Name = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT Production & Design 7\Setup", "ProductName", "OptiSCOUT Production & Design 7")
        Almebex(25).Path = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT Production & Design 7\home", "", "") + "\" + HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT Production & Design 7\app", "", "")
        Almebex(25).Type = HelperClass.AlmebexAppType.EUROCUT

        Almebex(26) = New AlmebexApp
        Almebex(26).Name = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT Frontend & Design 7\Setup", "ProductName", "OptiSCOUT Frontend & Design 7")
        Almebex(26).Path = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT Frontend & Design 7\home", "", "") + "\" + HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT Frontend & Design 7\app", "", "")
        Almebex(26).Type = HelperClass.AlmebexAppType.EUROCUT

        Almebex(27) = New AlmebexApp
        Almebex(27).Name = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT Production 7\Setup", "ProductName", "OptiSCOUT Production 7")
        Almebex(27).Path = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT Production 7\home", "", "") + "\" + HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT Production 7\app", "", "")
        Almebex(27).Type = HelperClass.AlmebexAppType.EUROCUT

        Almebex(28) = New AlmebexApp
        Almebex(28).Name = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT Laser 7\Setup", "ProductName", "OptiSCOUT Laser 7")
        Almebex(28).Path = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT Laser 7\home", "", "") + "\" + HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT Laser 7\app", "", "")
        Almebex(28).Type = HelperClass.AlmebexAppType.EUROCUT

        Almebex(29) = New AlmebexApp
        Almebex(29).Name = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT Frontend 7\Setup", "ProductName", "OptiSCOUT Frontend 7")
        Almebex(29).Path = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT Frontend 7\home", "", "") + "\" + HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT Frontend 7\app", "", "")
        Almebex(29).Type = HelperClass.AlmebexAppType.EUROCUT

        Almebex(30) = New AlmebexApp
        Almebex(30).Name = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT Design 7\Setup", "ProductName", "OptiSCOUT Design 7")
        Almebex(30).Path = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT Design 7\home", "", "") + "\" + HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT Design 7\app", "", "")
        Almebex(30).Type = HelperClass.AlmebexAppType.EUROCUT

        Almebex(31) = New AlmebexApp
        Almebex(31).Name = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT RollCutterEdition 7\Setup", "ProductName", "OptiSCOUT Roll Cutter Edition 7")
        Almebex(31).Path = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT RollCutterEdition 7\home", "", "") + "\" + HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT RollCutterEdition 7\app", "", "")
        Almebex(31).Type = HelperClass.AlmebexAppType.EUROCUT

        Almebex(32) = New AlmebexApp
        Almebex(32).Name = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT WildEdition 7\Setup", "ProductName", "OptiSCOUT Wild Edition 7")
        Almebex(32).Path = HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT WildEdition 7\home", "", "") + "\" + HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_CLASSES_ROOT, "Almebex\OptiSCOUT WildEdition 7\app", "", "")
        Almebex(32).Type = HelperClass.AlmebexAppType.EUROCUT
    End Sub
    ''' <summary>
    ''' Rebuilds the product table, then lists only products whose composed Path names an existing
    ''' file. The AlmebexApp objects themselves become the items, so the selection hands back the
    ''' full record.
    ''' </summary>
    Private Sub FillComboBox()
        Dim eSys As AlmebexApp
        InitStruct()
        ComboBox1.Items.Clear()
        For Each eSys In Almebex
            ' Path is the program file rather than its folder, so a product whose registry keys
            ' exist but whose program file is gone is not listed.
            If IO.File.Exists(eSys.Path) Then
                ComboBox1.Items.Add(eSys)
            End If
        Next
        ' Setting Sorted to True while it is already True does not re-sort, so it is cleared first
        ' to force sorting of the items by their displayed text.
        ComboBox1.Sorted = False
        ComboBox1.Sorted = True
        ' Selecting index 0 raises SelectedIndexChanged, which sets selAlmebex. With no products
        ' found nothing is selected and selAlmebex stays the empty instance created with the
        ' form.
        If ComboBox1.Items.Count > 0 Then
            ComboBox1.SelectedIndex = 0
        End If
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' SelectedItem is Nothing after Items.Clear, and selAlmebex must keep its last value
        ' then.
        If ComboBox1.SelectedItem Is Nothing Then
            Exit Sub
        End If
        ' This is the same object held in the Almebex array, not a new one.
        selAlmebex = CType(ComboBox1.SelectedItem, AlmebexApp)
    End Sub

    ''' <summary>
    ''' Builds one checkable row per plugin entry of every installer. Each row shows VersionName and
    ''' Path and carries a Tag made of a prefix and its array index, for example "FH_2" for
    ''' FHPlugins(2). A row starts checked when its Path is non-empty. The arrays are re-read from
    ''' the installers on each call.
    ''' </summary>
    Private Sub FillListView()
        Dim lvItem As ListViewItem
        Dim i As Integer
        ListView1.Items.Clear()
        CDPlugins = CD.Plugins
        AIPlugins = AI.Plugins
        FHPlugins = FH.Plugins
        ACADPlugins = ACAD.Plugins
        ACADLTPlugins = ACAD.PluginsLT
        PaintNetPlugins = PAINTNET.Plugins
        ' The loop index becomes the Tag suffix. DoubleClick and UpdatePlugins strip the prefix
        ' and use the rest as the index, so rows must map to the array order they were built from.
        For i = 0 To CDPlugins.Length - 1
            lvItem = New ListViewItem(CDPlugins(i).VersionName)
            lvItem.Tag = "CD_" + CStr(i)
            lvItem.SubItems.Add(CDPlugins(i).Path)
            If CDPlugins(i).Path <> "" Then
                lvItem.Checked = True
            End If
            ListView1.Items.Add(lvItem)
        Next
        For i = 0 To AIPlugins.Length - 1
            lvItem = New ListViewItem(AIPlugins(i).VersionName)
            lvItem.Tag = "AI_" + CStr(i)
            lvItem.SubItems.Add(AIPlugins(i).Path)
            If AIPlugins(i).Path <> "" Then
                lvItem.Checked = True
            End If
            ListView1.Items.Add(lvItem)
        Next
        For i = 0 To FHPlugins.Length - 1
            lvItem = New ListViewItem(FHPlugins(i).VersionName)
            lvItem.Tag = "FH_" + CStr(i)
            lvItem.SubItems.Add(FHPlugins(i).Path)
            If FHPlugins(i).Path <> "" Then
                lvItem.Checked = True
            End If
            ListView1.Items.Add(lvItem)
        Next
        ' ======================================================
        ' CoCut will have no AutoCAD support
        ' ======================================================
        If ComboBox1.Items.Count <> 1 OrElse DirectCast(ComboBox1.Items.Item(0), AlmebexApp).Type <> HelperClass.AlmebexAppType.COCUT Then
            For i = 0 To ACADPlugins.Length - 1
                lvItem = New ListViewItem(ACADPlugins(i).VersionName)
                lvItem.Tag = "ACAD_" + CStr(i)
                lvItem.SubItems.Add(ACADPlugins(i).Path)
                If ACADPlugins(i).Path <> "" Then
                    lvItem.Checked = True
                End If
                ListView1.Items.Add(lvItem)
            Next
            For i = 0 To ACADLTPlugins.Length - 1
                lvItem = New ListViewItem(ACADLTPlugins(i).VersionName)
                lvItem.Tag = "ACADLT_" + CStr(i)
                lvItem.SubItems.Add(ACADLTPlugins(i).Path)
                If ACADLTPlugins(i).Path <> "" Then
                    lvItem.Checked = True
                End If
                ListView1.Items.Add(lvItem)
            Next
            For i = 0 To PaintNetPlugins.Length - 1
                lvItem = New ListViewItem(PaintNetPlugins(i).VersionName)
                lvItem.Tag = "PAINTNET_" + CStr(i)
                lvItem.SubItems.Add(PaintNetPlugins(i).Path)
                If PaintNetPlugins(i).Path <> "" Then
                    lvItem.Checked = True
                End If
                ListView1.Items.Add(lvItem)
            Next
        End If
        ' Only disables the button; otherwise it is left as it is. Later changes come from
        ' ItemCheck and DoubleClick.
        If ListView1.CheckedItems.Count = 0 Then
            btnInstall.Enabled = False
        End If
    End Sub
    Private Sub WriteLog(ByVal txt As String)
    End Sub
    Private Sub WriteSetupIni(ByVal Section As String, ByVal Name As String, ByVal Value As String)
    End Sub
    ''' <summary>
    ''' Handler for every installer's PluginInstalled event. Each call appends one dash-prefixed
    ''' line; for example, calls with A then B give "- A" and "- B" on separate lines.
    ''' </summary>
    Private Sub PluginInstalled(ByVal Prog As String)
        strInstalledPlugins = strInstalledPlugins & "- " & Prog & ControlChars.NewLine
    End Sub

    ''' <summary>
    ''' UpdatePlugins must run first, so the installers hold this click's check marks and edited
    ''' folders before DoInstall reads them. If no product was found, selAlmebex is whatever
    ''' Form1_Load left there.
    ''' </summary>
    Private Sub btnInstall_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInstall.Click
        UpdatePlugins()
        ' Cleared after UpdatePlugins and before the installs, so the summary lists only names
        ' reported during this click.
        strInstalledPlugins = ""

        CD.DoInstall(selAlmebex)
        AI.DoInstall(selAlmebex)
        FH.DoInstall(selAlmebex)
        If selAlmebex.Type <> HelperClass.AlmebexAppType.COCUT Then
            If selAlmebex.Type <> HelperClass.AlmebexAppType.EUROCUT_WITHOUT_AC Then
                ACAD.DoInstall(selAlmebex)
            End If
            PAINTNET.DoInstall(selAlmebex)
        End If
        ' The message appears only when at least one installer raised PluginInstalled during this
        ' click. The placeholder %progname% in the localised text is replaced with the selected
        ' product's Name.
        If strInstalledPlugins <> "" Then
            MsgBox(MyRes.GetString("MSGINSTALL", "Folgende Plugins für %progname% wurden installiert:").Replace("%progname%", selAlmebex.Name) + ControlChars.NewLine + strInstalledPlugins, MsgBoxStyle.Information)

        End If
    End Sub

    ''' <summary>
    ''' ItemCheck fires before the state changes, so CheckedItems still holds the old set. Example:
    ''' if one row is checked and is being cleared, Count is 1 with NewValue Unchecked, so the
    ''' button is disabled; clearing one of two leaves it enabled, and any new check enables it.
    ''' </summary>
    Private Sub ListView1_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles ListView1.ItemCheck
        If ListView1.CheckedItems.Count = 1 And e.NewValue = CheckState.Unchecked Then
            btnInstall.Enabled = False
        Else
            btnInstall.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Lets the user pick the plugin folder for the selected row. The dialog starts at the row's
    ''' current path. On OK, the new path goes into the row's second column and into the array entry
    ''' named by its Tag.
    ''' </summary>
    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        If ListView1.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        Dim lvItem As ListViewItem = ListView1.SelectedItems.Item(0)
        If lvItem Is Nothing Then
            Exit Sub
        End If
        Dim FolderDlg As New FolderBrowserDialog
        FolderDlg.ShowNewFolderButton = False
        FolderDlg.SelectedPath = lvItem.SubItems.Item(1).Text
        If FolderDlg.ShowDialog = DialogResult.OK Then
            lvItem.SubItems.Item(1).Text = FolderDlg.SelectedPath
            ' Tag is Object, so IndexOf is a late-bound call on the stored string, and the text
            ' left after Replace converts implicitly to the index: "CD_4" becomes "4" and then
            ' CDPlugins(4). None of the six prefixes occurs inside another, so each Tag reaches
            ' only its own branch.
            If lvItem.Tag.indexof("CD_") >= 0 Then
                CDPlugins(CStr(lvItem.Tag).Replace("CD_", "")).Path = FolderDlg.SelectedPath
            ElseIf lvItem.Tag.indexof("AI_") >= 0 Then
                AIPlugins(CStr(lvItem.Tag).Replace("AI_", "")).Path = FolderDlg.SelectedPath
            ElseIf lvItem.Tag.indexof("FH_") >= 0 Then
                FHPlugins(CStr(lvItem.Tag).Replace("FH_", "")).Path = FolderDlg.SelectedPath
            ElseIf lvItem.Tag.indexof("ACAD_") >= 0 Then
                ACADPlugins(CStr(lvItem.Tag).Replace("ACAD_", "")).Path = FolderDlg.SelectedPath
            ElseIf lvItem.Tag.indexof("ACADLT_") >= 0 Then
                ACADLTPlugins(CStr(lvItem.Tag).Replace("ACADLT_", "")).Path = FolderDlg.SelectedPath
            ElseIf lvItem.Tag.indexof("PAINTNET_") >= 0 Then
                PaintNetPlugins(CStr(lvItem.Tag).Replace("PAINTNET_", "")).Path = FolderDlg.SelectedPath
            End If
        End If
        ' Runs after both OK and Cancel: a row ends up checked exactly when its shown folder
        ' exists, so an empty or vanished path unchecks it. Changing Checked raises ItemCheck, and
        ' the recount below then sets the button from the final state.
        If IO.Directory.Exists(lvItem.SubItems.Item(1).Text) Then
            lvItem.Checked = True
        Else
            lvItem.Checked = False
        End If
        If ListView1.CheckedItems.Count = 0 Then
            btnInstall.Enabled = False
        Else
            btnInstall.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Copies each row's check mark into the Install flag of its array entry, then assigns the
    ''' arrays back through the installers' properties so DoInstall works on the edited entries,
    ''' including folders changed by double-click. Entries without a row, such as the AutoCAD and
    ''' PaintNet ones when hidden, keep the Install value the installers returned.
    ''' </summary>
    Private Sub UpdatePlugins()
        Dim lvItem As ListViewItem
        For Each lvItem In ListView1.Items
            ' Every row built by FillListView has a Tag; this check only skips rows without one.
            If Not (lvItem.Tag Is Nothing) Then
                If lvItem.Tag.indexof("CD_") >= 0 Then
                    CDPlugins(CStr(lvItem.Tag).Replace("CD_", "")).Install = lvItem.Checked
                ElseIf lvItem.Tag.indexof("AI_") >= 0 Then
                    AIPlugins(CStr(lvItem.Tag).Replace("AI_", "")).Install = lvItem.Checked
                ElseIf lvItem.Tag.indexof("FH_") >= 0 Then
                    FHPlugins(CStr(lvItem.Tag).Replace("FH_", "")).Install = lvItem.Checked
                ElseIf lvItem.Tag.indexof("ACAD_") >= 0 Then
                    ACADPlugins(CStr(lvItem.Tag).Replace("ACAD_", "")).Install = lvItem.Checked
                ElseIf lvItem.Tag.indexof("ACADLT_") >= 0 Then
                    ACADLTPlugins(CStr(lvItem.Tag).Replace("ACADLT_", "")).Install = lvItem.Checked
                ElseIf lvItem.Tag.indexof("PAINTNET_") >= 0 Then
                    PaintNetPlugins(CStr(lvItem.Tag).Replace("PAINTNET_", "")).Install = lvItem.Checked
                End If
            End If
        Next
        CD.Plugins = CDPlugins
        AI.Plugins = AIPlugins
        FH.Plugins = FHPlugins
        ACAD.Plugins = ACADPlugins
        ACAD.PluginsLT = ACADLTPlugins
        PAINTNET.Plugins = PaintNetPlugins
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Close()
    End Sub

    Private Sub Form1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The folder column keeps a fixed 252-pixel offset from the form width; for example, a
        ' 700-pixel form gives it 448.
        ListView1.Columns.Item(1).Width = Me.Width - 252
    End Sub

End Class
