''' <summary>Start, options, choosing a folder, listing packages and About.</summary>
Public Class StartTests

    <Fact>
    Public Sub StartWithoutOptionsShowsTheMessageAndOpensTheOptionsPanel()
        ' Passing Nothing gives the start no options text, and the options panel is expected to
        ' open.
        Run(Nothing,
            Sub(Main)
                Assert.True(Main.GroupBox1.Visible)
            End Sub)
        ' Exactly one message is expected: the no-config text with the "Error!: " prefix.
        Assert.Equal({"Error!: " & WallFloorEditor.Language.NoConfig}, Messages)
        ' A second line that is not a number is the same mistake, and OK still writes the options.
        Dim Folder As String = NewFolder()
        ' The options text is three lines: the downloads folder, a number for the warning box and
        ' the thumbnail folder.
        Run(Folder & vbCrLf & "no" & vbCrLf,
            Sub(Main)
                Assert.True(Main.GroupBox1.Visible)
                Main.cmdCloseWTFOptions.PerformClick()
            End Sub)
        Assert.Equal({"Error!: " & WallFloorEditor.Language.NoConfig}, Messages)
        ' OK writes the folder, the unchecked warning box as " 0 " and an empty thumbnail line,
        ' each ending in CRLF.
        Assert.Equal(Folder & vbCrLf & " 0 " & vbCrLf & vbCrLf, File.ReadAllText(Path.Combine(AppPath, "Options.txt")))
    End Sub

    <Fact>
    Public Sub StartDeletesImgFilesAndOpensTheDownloadsFolderOfOptions()
        Dim Folder As String = NewFolder()
        ' A .img file left in AppPath checks that start deletes it.
        Dim Leftover As String = Path.Combine(AppPath, "leftover.img")
        File.WriteAllText(Leftover, "")
        ' A second line of "1" checks chkWarningOff, and the third line fills txtThumbDir.
        Run(Folder & vbCrLf & "1" & vbCrLf & "/thumbnails" & vbCrLf,
            Sub(Main)
                Assert.Equal(Folder, Main.DirListBox1.Path)
                Assert.True(Main.chkWarningOff.Checked)
                Assert.Equal("/thumbnails", Main.txtThumbDir.Text)
                Assert.False(Main.GroupBox1.Visible)
            End Sub)
        Assert.False(File.Exists(Leftover))
        Assert.Empty(Messages)
    End Sub

    <Fact>
    Public Sub OptionsOkWritesOptionsThatTheNextStartReadsBack()
        Dim Folder As String = NewFolder()
        ' The start uses a different fresh folder, so reading back Folder shows it came from the
        ' options the test wrote.
        Run(OptionsFor(NewFolder()),
            Sub(Main)
                Main.cmdWTFOptions.PerformClick()
                Assert.True(Main.GroupBox1.Visible)
                Main.txtDownloadsDir.Text = Folder
                Main.chkWarningOff.Checked = True
                Main.txtThumbDir.Text = "/thumbnails"
                Main.cmdCloseWTFOptions.PerformClick()
                Assert.False(Main.GroupBox1.Visible)
            End Sub)
        ' The second start reads the file the first run wrote, completing a round trip.
        Run(File.ReadAllText(Path.Combine(AppPath, "Options.txt")),
            Sub(Main)
                Assert.Equal(Folder, Main.DirListBox1.Path)
                Assert.True(Main.chkWarningOff.Checked)
                Assert.Equal("/thumbnails", Main.txtThumbDir.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub AFolderOpensAndADriveSetsTheFolderListUnlessItIsUnavailable()
        Dim Folder As String = NewFolder()
        Dim Child As String = Directory.CreateDirectory(Path.Combine(Folder, "child")).FullName
        Item(Child, "wall.package", "wall", "Red Brick")
        Run(OptionsFor(Folder),
            Sub(Main)
                ' The child is expected to be the last item in the folder list, and
                ' double-clicking it opens that folder.
                Main.DirListBox1.SelectedIndex = Main.DirListBox1.Items.Count - 1
                DoubleClick(Main.DirListBox1)
                Assert.Equal(Child, Main.DirListBox1.Path)
                Main.cmdLoadDir.PerformClick()
                ' Loading lists the wall package by its file name.
                Assert.Equal({"wall.package"}, Main.lstRecursive.Items.Cast(Of String)())
                ' Choosing a missing drive leaves the folder unchanged and gives the single "not
                ' available" message checked at the end.
                Main.DriveListBox1.SelectedIndex = Main.DriveListBox1.Items.Add("/no-such-drive/")
                Assert.Equal(Child, Main.DirListBox1.Path)
                Main.DriveListBox1.SelectedItem = "/"
                Assert.Equal("/", Main.DirListBox1.Path)
            End Sub)
        Assert.Equal({"Error!: This drive is not available!"}, Messages)
    End Sub

    <Fact>
    Public Sub LoadDirKeepsOnlyPackagesHoldingAnObject()
        Dim Folder As String = NewFolder()
        Item(Folder, "wall.package", "wall", "Red Brick")
        Item(Folder, "floor.package", "floor", "Oak")
        ' A package with only strings, an empty package and a text file must all be left out of
        ' the list.
        Write(Path.Combine(Folder, "strings.package"), {New Resource With {.Type = STRS, .Data = New Byte(69) {}}})
        Write(Path.Combine(Folder, "empty.package"), {})
        File.WriteAllText(Path.Combine(Folder, "notes.txt"), "not a package")
        Run(OptionsFor(Folder),
            Sub(Main)
                Main.cmdLoadDir.PerformClick()
                ' The order of the list is not checked, so it is sorted before comparing.
                Assert.Equal({"floor.package", "wall.package"}, Main.lstRecursive.Items.Cast(Of String)().OrderBy(Function(Name) Name))
                Main.lstRecursive.SelectedIndex = 1
                ' The tooltip shows the selected item's text.
                Assert.Equal(Main.lstRecursive.Items(1), Main.ToolTip1.GetToolTip(Main.lstRecursive))
            End Sub)
    End Sub

    <Fact>
    Public Sub AboutShowsTheNameAndVersionAndCloses()
        Run(OptionsFor(NewFolder()),
            Sub(Main)
                Main.cmdAboutWTF.PerformClick()
                ' Exactly one About form is expected to be open.
                Dim About As WallFloorEditor.frmAbout = Application.OpenForms.OfType(Of WallFloorEditor.frmAbout)().Single()
                Assert.True(About.Visible)
                Assert.Contains("WallFloorEditor", About.lblAbout.Text)
                Assert.Contains("1.0.0.0", About.lblAbout.Text)
                About.cmdCloseAbout.PerformClick()
                Assert.Empty(Application.OpenForms.OfType(Of WallFloorEditor.frmAbout)())
            End Sub)
    End Sub

End Class
