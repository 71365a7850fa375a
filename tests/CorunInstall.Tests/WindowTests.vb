''' <summary>The window's jobs, through Form1 as the program shows it.</summary>
Public Class WindowTests
    ''' <summary>
    ''' The expected texts come from the installed UI culture, so the start-up test holds whatever
    ''' language the machine uses.
    ''' </summary>
    Private ReadOnly Texts As New ResStrings(CultureInfo.InstalledUICulture)

    <Fact>
    Public Sub WindowStartsInTheInstalledLanguageWithNothingFound()
        Using m As New Machine, f = Open()
            Assert.Equal(Texts.GetString("INSTALL", ""), f.btnInstall.Text)
            Assert.Equal(Texts.GetString("CLOSE", ""), f.btnClose.Text)
            Assert.Equal(Texts.GetString("NAMECOL", ""), f.ColumnHeader1.Text)
            Assert.Equal(Texts.GetString("PLUGINCOL", ""), f.ColumnHeader2.Text)
            Assert.Equal(Texts.GetString("HINWEIS", ""), f.Label1.Text)
            ' All 32 rows are listed even when nothing is found; compare the 17 rows when CoCut is
            ' the only product.
            Assert.Equal(32, f.ListView1.Items.Count)
            Assert.Empty(f.ListView1.CheckedItems)
            Assert.False(f.btnInstall.Enabled)
            Assert.Empty(f.ComboBox1.Items)
        End Using
    End Sub

    <Theory>
    <InlineData("de-AT", "Installieren")>
    <InlineData("nl-BE", "Installeren")>
    <InlineData("fr-FR", "Install")>
    Public Sub TextsFollowTheLanguageAlone(ByVal culture As String, ByVal install As String)
        ' Only the language matters: de-AT and nl-BE give the German and Dutch texts.
        Dim res As New ResStrings(New CultureInfo(culture))
        Assert.Equal(install, res.GetString("INSTALL", "?"))
        Assert.Equal("?", res.GetString("UNKNOWN", "?"))
    End Sub

    <Fact>
    Public Sub ProductsWithTheirProgramFileAreListedSortedAndTheChosenOneIsInstalledFor()
        Using m As New Machine
            ' A Setup ProductName replaces the key as the shown name. Sorting by shown name then
            ' puts "A-Cut Basic" before "CoCut Professional".
            m.Product("EuroCUT 6 Basic", "A-Cut Basic")
            m.Product("CoCut Professional")
            ' This product's program file is not written, so it is left out of the list.
            m.Product("OptiSCOUT Laser", exists:=False)
            Dim gms = m.Corel("13")
            Using f = Open()
                Assert.Equal({"A-Cut Basic", "CoCut Professional"}, f.ComboBox1.Items.Cast(Of Object).Select(Function(o) o.ToString()))
                Assert.Equal(0, f.ComboBox1.SelectedIndex)
                f.ComboBox1.SelectedIndex = 1
                Assert.Contains(Texts.GetString("MSGINSTALL", "").Replace("%progname%", "CoCut Professional"), Install(f))
                ' Choosing index 1 makes the install use CoCut Professional's type, which gets
                ' CoCut13Prof.gms.
                Assert.Equal({"CoCut13Prof.gms"}, Directory.GetFiles(gms).Select(AddressOf Path.GetFileName))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub EachFoundProgramIsListedCheckedWithItsFolder()
        Using m As New Machine
            Dim found As New Dictionary(Of String, String) From {
                {"CorelDRAW X3", m.Corel("13")}, {"Adobe Illustrator CS 2", m.Illustrator("12")},
                {"Macromedia FreeHand MX", m.FreeHand("11")}, {"AutoCAD 2007", m.AutoCad("AUTOCAD\R17.0")},
                {"AutoCAD 2007 LT", m.AutoCad("AUTOCAD LT\R12")}, {"Paint.Net", m.PaintNet()}}
            Using f = Open()
                For Each item As ListViewItem In f.ListView1.Items
                    If found.ContainsKey(item.Text) Then
                        Assert.True(item.Checked, item.Text)
                        ' Backslashes are turned into slashes and trailing separators are dropped,
                        ' because AutoCad roots end in "/" and the listed folder may not.
                        Assert.Equal(found(item.Text).TrimEnd("/"c), item.SubItems(1).Text.Replace("\", "/").TrimEnd("/"c))
                    Else
                        Assert.False(item.Checked, item.Text)
                        Assert.Equal("", item.SubItems(1).Text)
                    End If
                Next
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub DoubleClickPutsTheChosenFolderIntoTheRowAndCancelUnchecksAStaleOne()
        Using m As New Machine
            m.Product("EuroCUT 6 Professional")
            Dim effects = m.PaintNet(), chosen = m.Folder("Chosen")
            Using f = Open()
                ' CorelDRAW 10 is not found, so its row starts unchecked. Picking a folder in the
                ' dialog both fills in the row and checks it.
                Dim corel = Row(f, "CorelDRAW 10")
                DoubleClick(f, corel, ChooseFolder(chosen))
                Assert.Equal(chosen, corel.SubItems(1).Text)
                Assert.True(corel.Checked)

                ' Deleting Effects makes Paint.Net's listed folder stale, and cancelling the
                ' dialog unchecks the row.
                Directory.Delete(effects)
                Dim paint = Row(f, "Paint.Net")
                DoubleClick(f, paint, Sub(box) box.DialogResult = DialogResult.Cancel)
                Assert.False(paint.Checked)

                Install(f)
                ' The chosen folder is used directly as Corel 10's macro folder.
                Assert.Equal(Machine.Embedded("CoRun10.gms"), File.ReadAllText(chosen & "/CoRun10.gms"))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub InstallIsEnabledOnlyWhileARowIsChecked()
        Using m As New Machine, f = Open()
            Dim first = f.ListView1.Items(0), second = f.ListView1.Items(1)
            ' Install stays enabled as long as any row is checked, and turns off only when the
            ' last one is cleared.
            first.Checked = True
            Assert.True(f.btnInstall.Enabled)
            second.Checked = True
            first.Checked = False
            Assert.True(f.btnInstall.Enabled)
            second.Checked = False
            Assert.False(f.btnInstall.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub InstallInstallsTheCheckedPluginsAndListsThemUnderTheProductsName()
        Using m As New Machine
            m.Product("EuroCUT 6 Professional", "Cut Pro")
            Dim gms = m.Corel("13"), tools = m.Illustrator("12"), effects = m.PaintNet()
            Using f = Open()
                ' Unchecking the Paint.Net row keeps its dll from being written, even though
                ' Paint.NET is found.
                Row(f, "Paint.Net").Checked = False
                Dim message = Install(f)
                Assert.Equal(Machine.Embedded("CoRun13.gms"), File.ReadAllText(gms & "/CoRun13.gms"))
                Assert.Equal(Machine.Embedded("autoexp12.aip"), File.ReadAllText(tools & "/autoexp.aip"))
                Assert.False(File.Exists(effects & "/PNCoRun.dll"))
                ' The message is MSGINSTALL with the product name, followed by one "- " line per
                ' installed program, each ending in CRLF.
                Assert.Equal(Texts.GetString("MSGINSTALL", "").Replace("%progname%", "Cut Pro") & vbCrLf &
                             "- CorelDRAW X3" & vbCrLf & "- Adobe Illustrator CS 2" & vbCrLf, message)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub InstallWithNoProductRemovesTheProductsSettingsFromAnEarlierInstall()
        Using m As New Machine
            Dim tools = m.Illustrator("12")
            ' This ini is left from an earlier install, with LF line endings and the old product's
            ' Path and CATEGORY.
            File.WriteAllText(tools & "/autoexp.ini", "[SETTINGS]" & vbLf & "Path=C:\old\cut.exe" & vbLf & "CATEGORY=Old" & vbLf)
            Using f = Open()
                Assert.Contains("- Adobe Illustrator CS 2" & vbCrLf, Install(f))
                Assert.Equal(Machine.Embedded("autoexp12.aip"), File.ReadAllText(tools & "/autoexp.aip"))
                ' With no product, an install strips Path and CATEGORY and keeps only the section
                ' header and the Name line.
                Assert.Equal({"[SETTINGS]", "Name=Auto-Export"}, File.ReadAllLines(tools & "/autoexp.ini"))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub CoCutGetsNoAutoCadAndNoPaintNet()
        Using m As New Machine
            m.Product("CoCut Std")
            Dim acad = m.AutoCad("AUTOCAD\R17.0"), effects = m.PaintNet()
            ' CoCut as the only product hides the rows.
            Using f = Open()
                ' With CoCut as the only product there are 17 rows instead of 32.
                Assert.Equal(17, f.ListView1.Items.Count)
            End Using
            m.Product("EuroCUT 6 Basic")
            Using f = Open()
                ' The key "CoCut Std" is shown as "CoCut Standard", and it sorts before the
                ' EuroCUT product, so it is the selected product.
                Assert.Equal("CoCut Standard", f.ComboBox1.Text)
                ' With EuroCUT present the Paint.Net row is listed and checked, but installing for
                ' CoCut still writes neither the Paint.NET nor the AutoCAD files.
                Assert.True(Row(f, "Paint.Net").Checked)
                Install(f)
                Assert.False(File.Exists(effects & "/PNCoRun.dll"))
                Assert.False(File.Exists(acad & "Support/corun.dll"))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub CloseClosesTheWindow()
        Using m As New Machine, f = Open()
            f.btnClose.PerformClick()
            ' Closing disposes the form, not just hides it.
            Assert.True(f.IsDisposed)
        End Using
    End Sub
End Class
