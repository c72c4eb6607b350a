''' <summary>Rename, delete and batch rename.</summary>
Public Class FileTests

    ''' <summary>
    ''' Thumbnails sit in the program's Cache folder under the package's file name plus ".jpg", so
    ''' "wall.package" gives AppPath\Cache\wall.package.jpg. Run empties that folder before each
    ''' run, so any thumbnail found here was made during this run.
    ''' </summary>
    Private Shared Function Cached(ByVal Name As String) As String
        Return Path.Combine(AppPath, "Cache", Name & ".jpg")
    End Function

    <Fact>
    Public Sub RenameMovesThePackageAndItsThumbnailAndCancelClosesThePanel()
        Dim Folder As String = NewFolder()
        Item(Folder, "wall.package", "wall", "Red Brick")
        Run(OptionsFor(Folder),
            Sub(Main)
                Load(Main, "wall.package")
                ' Rename only fills txtOldWTFName and shows GroupBox4; Cancel must hide it again
                ' without touching any file, which is why the files are checked only after the
                ' later commit.
                Main.cmdRenameWTF.PerformClick()
                Assert.True(Main.GroupBox4.Visible)
                Assert.Equal("wall.package", Main.txtOldWTFName.Text)
                Main.cmdCancelRenameWTF.PerformClick()
                Assert.False(Main.GroupBox4.Visible)
                Main.cmdRenameWTF.PerformClick()
                Main.txtNewWTFName.Text = "New Wall"
                Main.cmdCommitRenameWTF.PerformClick()
                Assert.False(Main.GroupBox4.Visible)
                ' Exactly one file remains, so the package was moved, not copied.
                Assert.Equal({"New Wall.package"}, Directory.GetFiles(Folder).Select(Function(Name) Path.GetFileName(Name)))
                ' Run emptied the cache, so this thumbnail was made by Load and then renamed along
                ' with the package; the next line checks that the old one is gone.
                Assert.True(File.Exists(Cached("New Wall.package")))
                Assert.False(File.Exists(Cached("wall.package")))
                Assert.Equal({"New Wall.package"}, Main.lstRecursive.Items.Cast(Of String)())
                ' The expected path joins folder and name with a backslash, however the platform
                ' separates folders.
                Assert.Equal(Folder & "\New Wall.package", Main.txtPackagePath.Text)
            End Sub)
        ' Harness records every message box, so any error or confirmation during rename would fail
        ' here.
        Assert.Empty(Messages)
    End Sub

    <Fact>
    Public Sub RenameRefusesAnEmptyNameAndATakenOne()
        Dim Folder As String = NewFolder()
        Item(Folder, "wall.package", "wall", "Red Brick")
        Item(Folder, "floor.package", "floor", "Oak Boards")
        Run(OptionsFor(Folder),
            Sub(Main)
                Load(Main, "wall.package")
                Main.cmdRenameWTF.PerformClick()
                ' The new-name box is still empty here, which gives the NoEnteredData error.
                Main.cmdCommitRenameWTF.PerformClick()
                ' "floor" has no extension, yet it counts as taken because floor.package exists,
                ' so ".package" is added before the clash check.
                Main.txtNewWTFName.Text = "floor"
                Main.cmdCommitRenameWTF.PerformClick()
                ' After both refusals the panel stays open and neither the package nor its
                ' thumbnail has moved.
                Assert.True(Main.GroupBox4.Visible)
                Assert.True(File.Exists(Path.Combine(Folder, "wall.package")))
                Assert.True(File.Exists(Cached("wall.package")))
            End Sub)
        ' The messages come in the order of the two attempts.
        Assert.Equal({"Error!: " & Language.NoEnteredData, "Error!: " & Language.FileAlreadyExists}, Messages)
    End Sub

    <Fact>
    Public Sub DeleteAnsweredYesRemovesThePackageAndThumbnailAndAnsweredNoKeepsThem()
        Dim Folder As String = NewFolder()
        Item(Folder, "wall.package", "wall", "Red Brick")
        Item(Folder, "floor.package", "floor", "Oak Boards")
        Dim Wall As String = Path.Combine(Folder, "wall.package")
        Run(OptionsFor(Folder),
            Sub(Main)
                Load(Main, "wall.package")
                ' Answer queues the button for the next message box; without it Harness would
                ' click the box's first button.
                Answer("No")
                Main.cmdDeleteWTF.PerformClick()
                Assert.True(File.Exists(Wall))
                Assert.True(File.Exists(Cached("wall.package")))
                ' Both packages are still listed after the refusal.
                Assert.Equal(2, Main.lstRecursive.Items.Count)
                Answer("Yes")
                Main.cmdDeleteWTF.PerformClick()
                Assert.False(File.Exists(Wall))
                Assert.False(File.Exists(Cached("wall.package")))
                Assert.Equal({"floor.package"}, Main.lstRecursive.Items.Cast(Of String)())
                ' After a confirmed delete the editor is emptied: no name, the wall group hidden
                ' and Save disabled.
                Assert.Equal("", Main.txtName.Text)
                Assert.False(Main.GroupBox3.Visible)
                Assert.False(Main.cmdSaveWTF.Enabled)
            End Sub)
        ' Both clicks showed the same confirmation, naming the package by its full path joined
        ' with a backslash.
        Assert.Equal(2, Messages.Count)
        Assert.All(Messages, Sub(Message) Assert.Equal("Are You Sure?: " & Language.DeleteMessage & vbCrLf & vbCrLf & Folder & "\wall.package", Message))
    End Sub

    <Fact>
    Public Sub BatchRenameNamesEachPackageAfterItsObjectAndTheThumbnailsFollow()
        Dim Folder As String = NewFolder()
        Item(Folder, "a.package", "wall", "Oak: Dark?")
        Item(Folder, "b.package", "floor", "Oak Dark")
        Item(Folder, "c.package", "wall", "Pine|Wood")
        Item(Folder, "d.package", "floor", "PineWood")
        ' Packages with no object are not listed, but hold the names that the "Oak Dark" clash
        ' would take, so that package keeps its own.
        Dim Taken As String() = {"Oak Dark-2.package", "Oak Dark-3.package", "Oak Dark-4.package"}
        For Each Name As String In Taken
            Write(Path.Combine(Folder, Name), {New Resource With {.Type = STRS, .Data = New Byte(69) {}}})
        Next
        Dim Expected As New List(Of String)
        Run(OptionsFor(Folder),
            Sub(Main)
                ' The first Batch Rename click comes before any folder is listed, so it gives the
                ' error checked as Messages(0).
                Main.cmdWTFOptions.PerformClick()
                Main.cmdBatchRename.PerformClick()
                Main.cmdLoadDir.PerformClick()
                Dim Listed As String() = Main.lstRecursive.Items.Cast(Of String)().ToArray()
                For Position As Integer = 0 To Listed.Length - 1
                    ' Each thumbnail holds its package's old name as text, so the loop at the end
                    ' can tell which thumbnail followed which package.
                    File.WriteAllText(Cached(Listed(Position)), Listed(Position))
                    ' The object names lose the characters they cannot keep in a file name, so a
                    ' and b both become "Oak Dark", and c and d both become "PineWood".
                    Dim NewName As String = If({"c.package", "d.package"}.Contains(Listed(Position)), "PineWood", "Oak Dark")
                    ' Expected is built in list order. If the list reads a, b, c, d, then a gets
                    ' "Oak Dark.package", b keeps "b.package" because Oak Dark-2 is taken, c gets
                    ' "PineWood.package" and d gets "PineWood-4.package", the suffix being its
                    ' position plus one.
                    If Not Expected.Contains(NewName & ".package") Then
                        Expected.Add(NewName & ".package")
                    ElseIf NewName = "Oak Dark" Then
                        Expected.Add(Listed(Position))
                    Else
                        Expected.Add(NewName & "-" & (Position + 1) & ".package")
                    End If
                Next
                ' This answers the confirmation (Messages(1)); the completion notice that follows
                ' gets the default button.
                Answer("Yes")
                Main.cmdBatchRename.PerformClick()
                ' The list shows the new names in the old order, so Expected(Position) pairs with
                ' Listed(Position).
                Assert.Equal(Expected, Main.lstRecursive.Items.Cast(Of String)())
                For Position As Integer = 0 To Listed.Length - 1
                    Assert.Equal(Listed(Position), File.ReadAllText(Cached(Expected(Position))))
                Next
            End Sub)
        ' Both lists are sorted because GetFiles gives no set order; the three object-less
        ' packages must still be there under their own names.
        Assert.Equal(Expected.Concat(Taken).OrderBy(Function(Name) Name), Directory.GetFiles(Folder).Select(Function(Name) Path.GetFileName(Name)).OrderBy(Function(Name) Name))
        Assert.Equal(3, Messages.Count)
        Assert.StartsWith("Error!: You have not selected a directory to rename files in!", Messages(0))
        Assert.Equal("Information: Renaming Complete!", Messages(2))
    End Sub

End Class
