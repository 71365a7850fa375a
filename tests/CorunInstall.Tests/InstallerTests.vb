''' <summary>The rules that the installers rest on, and the silent install.</summary>
Public Class InstallerTests

    ''' <summary>
    ''' The silent install is run by starting the built exe under mono with name, path and type
    ''' arguments. That process uses the same registry store and temp folders that this Machine set
    ''' up. The asserts show that type 3 gets the Corel macro and the FreeHand and Paint.NET files,
    ''' but no AutoCAD corun.dll.
    ''' </summary>
    <Fact>
    Public Sub SilentInstallRunsWithoutTheWindowAndTypeThreeGetsPaintNetButNoAutoCad()
        Using m As New Machine
            ' Only the program file's path is used here; the name passed to App never reaches the
            ' installer, because the command line carries its own name "Cut Pro".
            Dim program = m.App("unused").Path
            Dim gms = m.Corel("13"), xtras = m.FreeHand("11"), effects = m.PaintNet(), acad = m.AutoCad("AUTOCAD\R17.0")
            Dim exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CorunInstall.exe")
            ' The exe path and the program path are each wrapped in quotes because App puts the
            ' program under "Cut App", a folder whose name has a space.
            Using p = Process.Start(New ProcessStartInfo("mono", $"""{exe}"" name ""Cut Pro"" path ""{program}"" type 3") With {.UseShellExecute = False})
                ' A 60-second limit makes the test fail, rather than hang, if the process shows
                ' its window and waits or never ends.
                Assert.True(p.WaitForExit(60000))
            End Using
            Assert.Equal(Machine.Embedded("CoRun13.gms"), File.ReadAllText(gms & "/CoRun13.gms"))
            Assert.Equal(Machine.Embedded("ECX.X32"), File.ReadAllText(xtras & "/Ecx.x32"))
            ' ReadAllLines checks the exact order: the section header, the program path, the
            ' product name as category, and then the fixed export name.
            Assert.Equal({"[SETTINGS]", "Path=" & program, "CATEGORY=Cut Pro", "NAME=Auto-Export"}, File.ReadAllLines(xtras & "/ecx.ini"))
            Assert.Equal(Machine.Embedded("PNCoRun.dll"), File.ReadAllText(effects & "/PNCoRun.dll"))
            Assert.Equal({"[SETTINGS]", "Path=" & program, "mnuName=Cut Pro", "UseTransparenz=0"}, File.ReadAllLines(effects & "/PnCorun.ini"))
            ' The AutoCad root already ends in a separator, so "Support/corun.dll" is appended
            ' with no slash of its own.
            Assert.False(File.Exists(acad & "Support/corun.dll"))
        End Using
    End Sub

    ''' <summary>
    ''' Each product type maps to one Corel macro, and both EUROCUT types share CoRun13.gms.
    ''' </summary>
    <Theory>
    <InlineData(HelperClass.AlmebexAppType.COCUT, "CoCut13.gms")>
    <InlineData(HelperClass.AlmebexAppType.COCUTPRO, "CoCut13Prof.gms")>
    <InlineData(HelperClass.AlmebexAppType.EUROCUT, "CoRun13.gms")>
    <InlineData(HelperClass.AlmebexAppType.EUROCUT_WITHOUT_AC, "CoRun13.gms")>
    Public Sub CorelDrawGetsTheMacroOfTheProductsType(ByVal type As HelperClass.AlmebexAppType, ByVal macro As String)
        Using m As New Machine
            ' A program outside a Programs folder sits in the install folder itself.
            Dim gms = m.Corel("13"), gms12 = m.Corel("12", "")
            Call New CorelDraw().DoInstall(m.App("Cut", type))
            ' GMS holding exactly one file shows that only the macro for this type is written, not
            ' one per type.
            Assert.Equal({macro}, Directory.GetFiles(gms).Select(AddressOf Path.GetFileName))
            Assert.Equal(Machine.Embedded(macro), File.ReadAllText(gms & "/" & macro))
            ' For version 12 the name swaps 13 for 12, so CoCut13Prof.gms is expected as
            ' CoCut12Prof.gms.
            Assert.Equal({macro.Replace("13", "12")}, Directory.GetFiles(gms12).Select(AddressOf Path.GetFileName))
        End Using
    End Sub

    <Fact>
    Public Sub NoMacroWhenTheProductsProgramFileIsMissing()
        Using m As New Machine
            Dim gms = m.Corel("13")
            Dim cd As New CorelDraw, log As New List(Of String)
            AddHandler cd.WriteLog, AddressOf log.Add
            ' This path names a file that was never written, so nothing may be copied even though
            ' Corel 13 is registered.
            cd.DoInstall(New AlmebexApp With {.Name = "Cut", .Path = m.Root & "/none.exe", .Type = HelperClass.AlmebexAppType.EUROCUT})
            Assert.Empty(Directory.GetFiles(gms))
            ' The missing program file makes X3 be logged as Not found, even though its registry
            ' key and GMS folder exist.
            Assert.Contains("CorelDRAW X3: Not found", log)
        End Using
    End Sub

    <Fact>
    Public Sub AVersionWithInstallOffIsSkippedEachIsReportedAndAReinstallReplacesTheSettings()
        Using m As New Machine
            ' A program outside Support Files\Contents\Windows sits in the install folder itself.
            Dim cs2 = m.Illustrator("12"), cs3 = m.Illustrator("13"), ai10 = m.Illustrator("10", "")
            Dim ai As New Illustrator, log As New List(Of String), setup As New List(Of String), installed As New List(Of String)
            AddHandler ai.WriteLog, AddressOf log.Add
            AddHandler ai.WriteSetupIni, Sub(section, name, value) setup.Add(section & "/" & name & "=" & value)
            AddHandler ai.PluginInstalled, AddressOf installed.Add
            Dim plugins = ai.Plugins
            ' The list order matches the log below (0 is Illustrator 8, 2 is 10, 4 is CS 2, 5 is
            ' CS 3), so index 5 turns CS 3 off even though its folder exists.
            plugins(5).Install = False
            ai.Plugins = plugins
            ' This is CS 2's plug-in folder as the list holds it; the log and setup entries must
            ' report this same path.
            Dim found = plugins(4).Path

            ai.DoInstall(m.App("First"))
            ' CS 3 is registered but switched off, so no plug-in is copied into its Tools folder.
            Assert.False(File.Exists(cs3 & "/autoexp.aip"))
            Assert.True(File.Exists(ai10 & "/autoexp.aip"))
            ' The log gets one line per list entry, in list order, giving either "Not found" or
            ' the folder plus "\autoexp.aip". CS 3 is logged as Not found because its Install flag
            ' is off.
            Assert.Equal({"Adobe Illustrator 8: Not found", "Adobe Illustrator 9: Not found", "Adobe Illustrator 10: " & plugins(2).Path & "\autoexp.aip",
                          "Adobe Illustrator CS: Not found", "Adobe Illustrator CS 2: " & found & "\autoexp.aip",
                          "Adobe Illustrator CS 3: Not found", "Adobe Illustrator CS 4: Not found"}, log)
            ' Each installed version adds a pair of entries, an AI<number> flag and its plug-in
            ' folder, in the order the versions were installed.
            Assert.Equal({"COMPONENTS/AI10=1", "COMPONENTS/AI10_PLUGIN_DIR=" & plugins(2).Path, "COMPONENTS/AI12=1", "COMPONENTS/AI12_PLUGIN_DIR=" & found}, setup)
            ' PluginInstalled is raised with the display name only for the versions that were
            ' written.
            Assert.Equal({"Adobe Illustrator 10", "Adobe Illustrator CS 2"}, installed)

            Dim second = m.App("Second")
            ai.DoInstall(second)
            ' The second install replaces the first product's Path and CATEGORY rather than adding
            ' lines after them.
            Assert.Equal({"[SETTINGS]", "Path=" & second.Path, "CATEGORY=Second", "Name=Auto-Export"}, File.ReadAllLines(cs2 & "/autoexp.ini"))
        End Using
    End Sub

    <Fact>
    Public Sub AutoCadGetsItsFilesAMenuForFullAndForLTAndTheAutoImport()
        Using m As New Machine
            Dim full = m.AutoCad("AUTOCAD\R17.0"), lt = m.AutoCad("AUTOCAD LT\R12")
            Dim app = m.App("Cut Pro")
            ' The menus expect the program folder with forward slashes, so the expected strings
            ' are built from this form.
            Dim folder = Path.GetDirectoryName(app.Path), slashed = folder.Replace("\", "/")
            Call New AutoCAD().DoInstall(app)

            For Each root In {full, lt}
                Assert.Equal(Machine.Embedded("COCUT2000.PC3"), File.ReadAllText(root & "Plotters/cocut2000.pc3"))
                Assert.Equal(Machine.Embedded("CoCUT.pmp"), File.ReadAllText(root & "Plotters/PMP Files/CoCUT.pmp"))
                Assert.Equal(Machine.Embedded("CORUN.DLL"), File.ReadAllText(root & "Support/corun.dll"))
            Next
            Dim menu = File.ReadAllText(full & "Support/corun.mnu"), menuLT = File.ReadAllText(lt & "Support/corun.mnu")
            ' The full AutoCAD menu plots through a (command ...) expression to the Cocut2000
            ' plotter.
            Assert.Contains("[Objekte an Cut Pro übergeben (Plot)...]^C^C^P(command ""_-PLOT"" ""_Y"" ""Model"" ""Cocut2000""", menu)
            Assert.Contains("""_Y"" """ & slashed & "/CoRun.plt"" ""_Y"" ""_Y"")", menu)
            Assert.Contains("[Objekte an Cut Pro übergeben (Plot)...]^C^C^P-PLOT _Y; cocut2000.pc3;User;_M;_P;;;1:1;;;;;;_Y """ & slashed & "/CoRun.plt"";_Y;_Y;;", menuLT)
            Assert.DoesNotContain("(command", menuLT)

            Dim watch = File.ReadAllLines(folder & "/watch.ini")
            ' watch.ini has exactly three sections, in this order.
            Assert.Equal({"[WatchSettings]", "[CoRun_PLT]", "[CoRun_DXF]"}, watch.Where(Function(l) l.StartsWith("[")))
            ' The DXF watch starts the product's program with folder\CoRun.dxf as its argument.
            Assert.Contains("AppStart=" & app.Path & " " & folder & "\CoRun.dxf", watch)
            Using run = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run")
                ' The Run value is named after the product and holds the quoted path to
                ' autoimp.exe in the program folder.
                Assert.Equal("""" & folder & "\autoimp.exe""", run.GetValue("Auto-Import for Cut Pro"))
            End Using
            Assert.Equal(Machine.Embedded("AUTOIMP.EXE"), File.ReadAllText(folder & "/autoimp.exe"))
        End Using
    End Sub

    <Fact>
    Public Sub NoAutoImportWhenNoAutoCadVersionIsInstalled()
        Using m As New Machine
            m.AutoCad("AUTOCAD\R17.0")
            Dim app = m.App("Cut Pro")
            Dim acad As New AutoCAD
            Dim plugins = acad.Plugins
            ' Only R17.0 is seeded, so switching off entry 3 leaves no AutoCAD version to install.
            ' As a result the program folder keeps only cut.exe.
            plugins(3).Install = False
            acad.Plugins = plugins
            acad.DoInstall(app)
            Assert.Equal({"cut.exe"}, Directory.GetFiles(Path.GetDirectoryName(app.Path)).Select(AddressOf Path.GetFileName))
            ' The whole Run key is missing, because Machine empties HKCU first and nothing writes
            ' to it.
            Assert.Null(Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run"))
        End Using
    End Sub

    <Fact>
    Public Sub RegistrySettingsStoreNumbersAsDwordsAndReadTheDefaultWhenMissing()
        Using m As New Machine
            ' "7" is stored as a DWord while "Cut Pro" stays a string, yet reading either one back
            ' returns the same text.
            HelperClass.SaveRegSetting(HelperClass.RegKeys.HKEY_LOCAL_MACHINE, "SOFTWARE\Corun", "Count", "7")
            HelperClass.SaveRegSetting(HelperClass.RegKeys.HKEY_LOCAL_MACHINE, "SOFTWARE\Corun", "Name", "Cut Pro")
            Using k = Registry.LocalMachine.OpenSubKey("SOFTWARE\Corun")
                Assert.Equal(RegistryValueKind.DWord, k.GetValueKind("Count"))
                Assert.Equal(RegistryValueKind.String, k.GetValueKind("Name"))
            End Using
            Assert.Equal("7", HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_LOCAL_MACHINE, "SOFTWARE\Corun", "Count", ""))
            Assert.Equal("Cut Pro", HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_LOCAL_MACHINE, "SOFTWARE\Corun", "Name", ""))
            ' Reading from a missing key returns the default that is passed in.
            Assert.Equal("none", HelperClass.ReadRegSetting(HelperClass.RegKeys.HKEY_LOCAL_MACHINE, "SOFTWARE\Missing", "Count", "none"))
        End Using
    End Sub
End Class
