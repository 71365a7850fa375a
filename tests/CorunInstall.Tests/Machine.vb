' The tests share one registry store and one display, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A temp folder and registry keys laid out the way the products and the graphics and CAD programs
''' leave them. The registry store is the tests' own (MONO_REGISTRY_PATH and HOME in the README's
''' test command) and is emptied for each test.
''' </summary>
Public Class Machine
    Implements IDisposable

    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    Public Sub New()
        For Each hive In {Registry.ClassesRoot, Registry.LocalMachine, Registry.CurrentUser}
            For Each name In hive.GetSubKeyNames()
                hive.DeleteSubKeyTree(name)
            Next
        Next
        Directory.CreateDirectory(Root)
    End Sub

    Public Function Folder(ByVal relative As String) As String
        Return Directory.CreateDirectory(Path.Combine(Root, relative)).FullName
    End Function

    Public Shared Sub Seed(ByVal hive As RegistryKey, ByVal key As String, ByVal name As String, ByVal value As String)
        Using k = hive.CreateSubKey(key)
            k.SetValue(name, value)
        End Using
    End Sub

    ''' <summary>A product under HKCR\Almebex, with its program file unless exists is False.</summary>
    Public Sub Product(ByVal key As String, Optional ByVal productName As String = Nothing, Optional ByVal exists As Boolean = True)
        Dim home = Folder("Almebex/" & key)
        Seed(Registry.ClassesRoot, "Almebex\" & key & "\home", "", home)
        Seed(Registry.ClassesRoot, "Almebex\" & key & "\app", "", "cut.exe")
        If productName IsNot Nothing Then Seed(Registry.ClassesRoot, "Almebex\" & key & "\Setup", "ProductName", productName)
        If exists Then File.WriteAllText(home & "/cut.exe", "")
    End Sub

    ''' <summary>A product as the installers take it, its program file in a folder whose name has a space.</summary>
    Public Function App(ByVal name As String, Optional ByVal type As HelperClass.AlmebexAppType = HelperClass.AlmebexAppType.EUROCUT) As AlmebexApp
        Dim program = Folder("Cut App") & "/cut.exe"
        File.WriteAllText(program, "")
        Return New AlmebexApp With {.Name = name, .Path = program, .Type = type}
    End Function

    ''' <summary>Returns the macro folder Draw\GMS.</summary>
    Public Function Corel(ByVal nr As String, Optional ByVal programFolder As String = "/Programs") As String
        Seed(Registry.ClassesRoot, "CorelDRAW.CMX." & nr & "\shell\Open\command", "", """" & Folder("Corel" & nr & programFolder) & "/CorelDRW.exe"" ""%1""")
        Return Folder("Corel" & nr & "/Draw/GMS")
    End Function

    ''' <summary>Returns the plug-in folder Plug-ins\Tools.</summary>
    Public Function Illustrator(ByVal nr As String, Optional ByVal programFolder As String = "/Support Files/Contents/Windows") As String
        Seed(Registry.ClassesRoot, "Adobe.Illustrator." & nr & "\shell\open\command", "", """" & Folder("AI" & nr & programFolder) & "/Illustrator.exe"" ""%1""")
        Return Folder("AI" & nr & "/Plug-ins/Tools")
    End Function

    ''' <summary>Returns the Xtras folder named under the language's key.</summary>
    Public Function FreeHand(ByVal nr As String) As String
        Dim key = "SOFTWARE\Macromedia\FreeHand\" & nr & "\Installation"
        Seed(Registry.LocalMachine, key, "InstallPath", Folder("FH" & nr))
        Seed(Registry.LocalMachine, key, "Language", "English")
        Seed(Registry.LocalMachine, key & "\English", "XtrasDir", "Xtras")
        Return Folder("FH" & nr & "/English/Xtras")
    End Function

    ''' <summary>key is e.g. "AUTOCAD\R17.0" or "AUTOCAD LT\R12"; returns the root folder, ending in a separator.</summary>
    Public Function AutoCad(ByVal key As String) As String
        Dim relative = key.Replace("\", "_")
        Dim rootFolder = Folder(relative) & "/"
        Folder(relative & "/Plotters/PMP Files")
        Folder(relative & "/Support")
        Seed(Registry.CurrentUser, "Software\Autodesk\" & key, "CurVer", "ACAD-5001:409")
        Seed(Registry.CurrentUser, "Software\Autodesk\" & key & "\ACAD-5001:409", "RoamableRootFolder", rootFolder)
        Return rootFolder
    End Function

    ''' <summary>Returns the Effects folder.</summary>
    Public Function PaintNet() As String
        Seed(Registry.LocalMachine, "SOFTWARE\Paint.NET", "TargetDir", Folder("PN"))
        Return Folder("PN/Effects")
    End Function

    ''' <summary>The placeholder that the program embeds under this manifest name.</summary>
    Public Shared Function Embedded(ByVal name As String) As String
        Using r As New StreamReader(GetType(Form1).Assembly.GetManifestResourceStream("CorunInstall." & name))
            Return r.ReadToEnd()
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Root, True)
    End Sub
End Class

Public Module Ui
    Public Function Open() As Form1
        Dim f As New Form1
        f.Show()
        Return f
    End Function

    Public Function Row(ByVal f As Form1, ByVal name As String) As ListViewItem
        Return f.ListView1.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = name)
    End Function

    ''' <summary>Runs click; a timer started before it hands the modal box that it opens to answer.</summary>
    Public Sub WithModal(ByVal answer As Action(Of Form), ByVal click As Action)
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               Dim box = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(o) o.Modal)
                               If box IsNot Nothing Then
                                   t.Stop()
                                   answer(box)
                               End If
                           End Sub
        t.Start()
        click()
        t.Stop()
    End Sub

    ''' <summary>Mono's message box keeps its text in a private field.</summary>
    Public Function BoxText(ByVal box As Form) As String
        Return box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)
    End Function

    ''' <summary>Clicks Install and returns the text of the message box that it shows, or "".</summary>
    Public Function Install(ByVal f As Form1) As String
        Dim text = ""
        WithModal(Sub(box)
                      text = BoxText(box)
                      box.DialogResult = DialogResult.OK
                  End Sub, AddressOf f.btnInstall.PerformClick)
        Return text
    End Function

    Public Function ChooseFolder(ByVal folder As String) As Action(Of Form)
        Return Sub(box)
                   ' Mono's dialog form holds the FolderBrowserDialog that shows it.
                   DirectCast(box.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box), FolderBrowserDialog).SelectedPath = folder
                   box.DialogResult = DialogResult.OK
               End Sub
    End Function

    Public Sub DoubleClick(ByVal f As Form1, ByVal item As ListViewItem, ByVal answer As Action(Of Form))
        item.Selected = True
        WithModal(answer, Sub() GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.ListView1, {EventArgs.Empty}))
    End Sub
End Module
