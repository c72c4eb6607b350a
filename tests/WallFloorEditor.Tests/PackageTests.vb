''' <summary>Loading, saving and making the cache, and the rules they rest on.</summary>
Public Class PackageTests

    ''' <summary>
    ''' This gives the red channel of the pixel at column 10, row Y, as a rough brightness: above
    ''' 200 counts as light, below 50 as dark. It assumes the shown image is a Bitmap.
    ''' </summary>
    Private Shared Function Shade(ByVal Picture As Image, ByVal Y As Integer) As Integer
        Return CType(Picture, Bitmap).GetPixel(10, Y).R
    End Function

    ''' <summary>
    ''' This turns the list's items into strings so they can be compared with string arrays.
    ''' </summary>
    Private Shared Function Texts(ByVal List As ListBox) As String()
        Return List.Items.Cast(Of Object)().Select(Function(Item) CStr(Item)).ToArray()
    End Function

    <Fact>
    Public Sub DoubleClickLoadsAWallShowsItsTextureAndKeepsTheThumbnail()
        Dim Folder As String = NewFolder()
        Item(Folder, "wall.package", "wall", "Red Brick", Subsort:="siding")
        Dim Thumbnail As String = Path.Combine(AppPath, "Cache", "wall.package.jpg")
        Run(OptionsFor(Folder),
            Sub(Main)
                ' The program may be started from another folder than its own.
                Directory.SetCurrentDirectory(Folder)
                ' The original folder is restored even if Load throws, since the tests share one
                ' process and run one after another.
                Try
                    Load(Main, "wall.package")
                Finally
                    Directory.SetCurrentDirectory(AppPath)
                End Try
                Assert.Equal("Red Brick", Main.txtName.Text)
                Assert.Equal("A test item", Main.txtDesc.Text)
                Assert.Equal("15", Main.txtPrice.Text)
                Assert.True(Main.GroupBox3.Visible)
                Assert.True(Main.rdoSidingWall.Checked)
                Assert.True(Main.cmdSaveWTF.Enabled)
                ' The texture is light at the top and dark at row 500, so the loaded picture is at
                ' least 501 rows high and keeps the top row first.
                Assert.True(Shade(Main.PictureBox1.Image, 10) > 200)
                Assert.True(Shade(Main.PictureBox1.Image, 500) < 50)
                Assert.True(File.Exists(Thumbnail))
                ' A second load shows the cached thumbnail, here painted black.
                Using Black As New Bitmap(256, 512)
                    Black.Save(Thumbnail, Imaging.ImageFormat.Jpeg)
                End Using
                DoubleClick(Main.lstRecursive)
                Assert.True(Shade(Main.PictureBox1.Image, 10) < 50)
            End Sub)
        Assert.Empty(Messages)
    End Sub

    ''' <summary>
    ''' The floor's Subsort "wood" selects rdoWood, and its Surface "deck" shows as "Wood Deck"
    ''' among the floor sounds.
    ''' </summary>
    <Fact>
    Public Sub EditLoadsAFloorWithItsCategoryAndFloorSound()
        Dim Folder As String = NewFolder()
        Item(Folder, "floor.package", "floor", "Oak Boards", Subsort:="wood", Surface:="deck")
        Run(OptionsFor(Folder),
            Sub(Main)
                Main.cmdLoadDir.PerformClick()
                Main.lstRecursive.SelectedIndex = 0
                Main.cmdEditWTF.PerformClick()
                Assert.Equal("Oak Boards", Main.txtName.Text)
                Assert.True(Main.GroupBox2.Visible)
                Assert.False(Main.GroupBox3.Visible)
                Assert.True(Main.rdoWood.Checked)
                Assert.True(Main.cmbFloorSound.Visible)
                Assert.Equal("Wood Deck", Main.cmbFloorSound.Text)
                ' Floors show as 256 by 256; row 250 is near the bottom and is expected to be
                ' dark.
                Assert.Equal(New Size(256, 256), Main.PictureBox1.Image.Size)
                Assert.True(Shade(Main.PictureBox1.Image, 250) < 50)
                Assert.True(File.Exists(Path.Combine(AppPath, "Cache", "floor.package.jpg")))
            End Sub)
    End Sub

    <Fact>
    Public Sub SaveWritesTheNewValuesAndKeepsTheTexture()
        Dim Folder As String = NewFolder()
        Dim Package As String = Item(Folder, "wall.package", "wall", "Red Brick", Subsort:="siding")
        ' The texture bytes are read before the run, so the check after saving proves that Save
        ' writes them back unchanged.
        Dim Texture As Byte() = Read(Package).Single(Function(R) R.Key = TXTR).Value
        Run(OptionsFor(Folder),
            Sub(Main)
                Load(Main, "wall.package")
                Main.txtName.Text = "Blue Brick"
                Main.txtDesc.Text = "Painted blue"
                Main.txtPrice.Text = "20"
                Main.rdoBrickWall.Checked = True
                Main.cmdSaveWTF.PerformClick()
                Dim Saved As List(Of KeyValuePair(Of UInteger, Byte())) = Read(Package)
                Dim Xml As String = Encoding.ASCII.GetString(Saved.Single(Function(R) R.Key = XOBJ).Value)
                Assert.Contains(">Blue Brick</AnyString>", Xml)
                Assert.Contains(">Painted blue</AnyString>", Xml)
                Assert.Contains(">20</AnyUint32>", Xml)
                ' The brick radio button becomes the subsort value "brick" in the object XML.
                Assert.Contains("""subsort"" type=""0x0b8bea18"">brick</AnyString>", Xml)
                Assert.EndsWith("</cGZPropertySetString>", Xml)
                Dim Strings As Byte() = Saved.Single(Function(R) R.Key = STRS).Value
                ' The STR# resource is the template header followed by name, description and
                ' price, each ending in two NULs and separated by a byte of value 1; for example,
                ' price "20" ends as '2', '0', 0, 0.
                Assert.Equal(File.ReadAllBytes(Path.Combine(AppPath, "Templates", "WTFSTRHeader.dat")).Concat(Encoding.ASCII.GetBytes("Blue Brick" & vbNullChar & vbNullChar & ChrW(1) & "Painted blue" & vbNullChar & vbNullChar & ChrW(1) & "20" & vbNullChar & vbNullChar)), Strings)
                Assert.Equal(Texture, Saved.Single(Function(R) R.Key = TXTR).Value)
                Dim Directory As Byte() = Saved.Single(Function(R) R.Key = DIRS).Value
                ' Twenty bytes hold exactly one entry of five little-endian UInt32 values, read at
                ' offsets 0, 4, 8, 12 and 16. Its last value equals the length of
                ' Packages.Texture(512), so only the texture is listed, with that size.
                Assert.Equal(20, Directory.Length)
                Assert.Equal({TXTR, &H1C050000UI, 3UI, 0UI, CUInt(Packages.Texture(512).Length)}, Enumerable.Range(0, 5).Select(Function(Field) BitConverter.ToUInt32(Directory, Field * 4)))
                ' A reload from the same list item shows that every edited value survives a round
                ' trip through the file.
                DoubleClick(Main.lstRecursive)
                Assert.Equal("Blue Brick", Main.txtName.Text)
                Assert.Equal("Painted blue", Main.txtDesc.Text)
                Assert.Equal("20", Main.txtPrice.Text)
                Assert.True(Main.rdoBrickWall.Checked)
                ' A package deleted meanwhile is written anew, and a name escaped for the XML is
                ' escaped once however often it is saved, and kept plain in the STR# and the field.
                File.Delete(Package)
                ' Saving twice checks that the apostrophe becomes &apos; only once and does not
                ' turn into &amp;apos; on the second save.
                Main.txtName.Text = "Bob's Brick"
                Main.cmdSaveWTF.PerformClick()
                Main.cmdSaveWTF.PerformClick()
                Assert.Equal("Bob's Brick", Main.txtName.Text)
                Saved = Read(Package)
                Assert.Contains(">Bob&apos;s Brick</AnyString>", Encoding.ASCII.GetString(Saved.Single(Function(R) R.Key = XOBJ).Value))
                ' The first 69 bytes are skipped, where the test takes the header to end, so the
                ' name must be plain text right after it.
                Assert.StartsWith("Bob's Brick" & vbNullChar, Encoding.ASCII.GetString(Saved.Single(Function(R) R.Key = STRS).Value.Skip(69).ToArray()))
            End Sub)
        ' The three saves each show exactly one success box, and no other message appears.
        Assert.Equal(Enumerable.Repeat("Success!: " & WallFloorEditor.Language.SaveSuccess, 3), Messages)
        ' Ten or more resources: each keeps its own data, entry 14 as well as entry 4.
        Dim Big As String = Path.Combine(Folder, "big.package")
        ' Resource 1 is the object with instance 1; resources 2 to 14 are MATD entries with
        ' instances 2 to 14, each holding distinct text.
        Write(Big, Enumerable.Range(1, 14).Select(Function(Number) New Resource With {.Type = If(Number = 1, XOBJ, MATD), .Instance = CUInt(Number), .Data = If(Number = 1, ObjectXml("wall", "Big", "Many", "5", "brick", ""), Encoding.ASCII.GetBytes("material number " & Number))}))
        Run(OptionsFor(Folder),
            Sub(Main)
                Load(Main, "big.package")
                Main.cmdSaveWTF.PerformClick()
            End Sub)
        ' Skip(1) drops the object resource, leaving the 13 materials, which must appear in order
        ' with their own data.
        Assert.Equal(Enumerable.Range(2, 13).Select(Function(Number) "material number " & Number), Read(Big).Skip(1).Select(Function(R) Encoding.ASCII.GetString(R.Value)))
    End Sub

    <Fact>
    Public Sub MakeCacheGivesEachListedPackageItsThumbnail()
        Dim Folder As String = NewFolder()
        Item(Folder, "wall.package", "wall", "Red Brick")
        Item(Folder, "floor.package", "floor", "Oak Boards", Subsort:="wood", Surface:="wood")
        Run(OptionsFor(Folder),
            Sub(Main)
                Main.cmdWTFOptions.PerformClick()
                ' Before a folder is listed, Make Cache gives an error (Messages(0)) and writes no
                ' thumbnail.
                Main.cmdMakeCache.PerformClick()
                Assert.Empty(Directory.GetFiles(Path.Combine(AppPath, "Cache")))
                Main.cmdLoadDir.PerformClick()
                ' This answers the confirmation (Messages(1)); the completion notice is
                ' Messages(2).
                Answer("Yes")
                Main.cmdMakeCache.PerformClick()
                Assert.True(File.Exists(Path.Combine(AppPath, "Cache", "wall.package.jpg")))
                Assert.True(File.Exists(Path.Combine(AppPath, "Cache", "floor.package.jpg")))
            End Sub)
        Assert.Equal(3, Messages.Count)
        Assert.StartsWith("Error!: You have not selected a directory to generate cache for!", Messages(0))
        Assert.Equal("Information: Cache generation complete!", Messages(2))
    End Sub

    <Fact>
    Public Sub DecompressReadsEveryKindOfControlByteAndOverlappingCopies()
        ' A literal run, then copies of two, three and four control bytes with 1, 2 and 3
        ' literals; the first copies four bytes from two back, over what it writes.
        Dim Commands As Byte() = {&HE0, 65, 66, 67, 68, &H5, &H1, 69, &H81, &H80, &HA, 70, 71, &HC3, &H0, &H12, &H1, 72, 73, 74, &HFC}
        ' The header is a 4-byte little-endian file length (21 command bytes + 9 = 30), the QFS
        ' signature &H10 &HFB, and a 3-byte big-endian unpacked size of 25, which matches the 25
        ' characters expected at the end.
        Dim Dat As Byte() = New Byte() {CByte(Commands.Length + 9), 0, 0, 0, &H10, &HFB, 0, 0, 25}.Concat(Commands).ToArray()
        File.WriteAllBytes(Path.Combine(AppPath, "QfsResourceData1.dat"), Dat)
        File.WriteAllBytes(Path.Combine(AppPath, "PlainResourceData2.dat"), Encoding.ASCII.GetBytes("not compressed"))
        Run(OptionsFor(NewFolder()),
            Sub(Main)
                Main.lstDatFileNames.Items.Clear()
                Main.lstDatFileNames.Items.AddRange({"QfsResourceData1.dat", "PlainResourceData2.dat"})
                ' Decompress takes the file name and its index in lstDatFileNames. The compressed
                ' file's entry is replaced by its "Decompressed" name, while the plain file keeps
                ' its entry and gets no decompressed copy.
                Main.Decompress("QfsResourceData1.dat", 0)
                Main.Decompress("PlainResourceData2.dat", 1)
                Assert.Equal({"DecompressedQfsResourceData1.dat", "PlainResourceData2.dat"}, Texts(Main.lstDatFileNames))
            End Sub)
        Assert.Equal("ABCDEDEDEFGABCDEHIJABCDED", File.ReadAllText(Path.Combine(AppPath, "DecompressedQfsResourceData1.dat")))
        Assert.False(File.Exists(Path.Combine(AppPath, "DecompressedPlainResourceData2.dat")))
    End Sub

    <Fact>
    Public Sub FindResourceReadsTwentyAndTwentyFourByteEntriesAndAHeaderOnlyPackage()
        Dim Folder As String = NewFolder()
        Dim Resources As Resource() = {
            New Resource With {.Type = XOBJ, .Instance = 5, .InstanceHigh = 7, .Data = New Byte(9) {}},
            New Resource With {.Type = STRS, .Instance = &H1234UI, .InstanceHigh = 8, .Data = New Byte(299) {}}}
        ' The same two resources are written with the default index entry size and then with
        ' 20-byte entries; the empty array gives a package that is only its header.
        Write(Path.Combine(Folder, "24.package"), Resources)
        Write(Path.Combine(Folder, "20.package"), Resources, 20)
        Write(Path.Combine(Folder, "96.package"), {})
        Run(OptionsFor(Folder),
            Sub(Main)
                Main.FindResource(Path.Combine(Folder, "24.package"))
                Assert.Equal({"25E9A8CC", "23525453"}, Texts(Main.lstResources))
                Assert.Equal({"0000051C", "0000051C"}, Texts(Main.lstGroups))
                ' Instances are shown as their bytes in file order, so 5 reads 05000000 and &H1234
                ' reads 34120000.
                Assert.Equal({"05000000", "34120000"}, Texts(Main.lstInstance))
                Assert.Equal({"07000000", "08000000"}, Texts(Main.lstInstance2))
                ' The data starts right after the 96-byte header, at 96, and the second resource
                ' follows 10 bytes later, at 106. The index size 48 is two entries of 24 bytes.
                Assert.Equal({"96", "106"}, Texts(Main.lstOffset))
                Assert.Equal({"10", "300"}, Texts(Main.lstSize))
                Assert.Equal("48", Main.txtIndexSize.Text)
                Main.FindResource(Path.Combine(Folder, "20.package"))
                Assert.Equal({"25E9A8CC", "23525453"}, Texts(Main.lstResources))
                ' Twenty-byte entries carry no second instance, so that list stays empty while
                ' offsets and sizes match the 24-byte case.
                Assert.Empty(Texts(Main.lstInstance2))
                Assert.Equal({"96", "106"}, Texts(Main.lstOffset))
                Assert.Equal({"10", "300"}, Texts(Main.lstSize))
                ' A package with no resources leaves every list empty instead of failing.
                Main.FindResource(Path.Combine(Folder, "96.package"))
                Assert.Empty(Texts(Main.lstResources))
                Assert.Empty(Texts(Main.lstOffset))
            End Sub)
    End Sub

    <Fact>
    Public Sub ATextureThatCannotBeReadShowsAndCachesImageError()
        Dim Folder As String = NewFolder()
        ' The texture is 500 bytes of text marked as compressed, so it cannot be decoded into a
        ' picture.
        Write(Path.Combine(Folder, "bad.package"), {
            New Resource With {.Type = XOBJ, .Data = ObjectXml("wall", "Broken", "No picture", "5", "brick", "")},
            New Resource With {.Type = TXTR, .Instance = 1, .Data = Encoding.ASCII.GetBytes(String.Concat(Enumerable.Repeat("no pixels ", 50))), .Compressed = True}})
        Run(OptionsFor(Folder),
            Sub(Main)
                Load(Main, "bad.package")
                Assert.Equal("Broken", Main.txtName.Text)
                Assert.Equal(New Size(256, 256), Main.PictureBox1.Image.Size)
            End Sub)
        ' The cached thumbnail is ImageError.jpg copied byte for byte, and no message box reports
        ' the failure.
        Assert.Equal(File.ReadAllBytes(Path.Combine(AppPath, "ImageError.jpg")), File.ReadAllBytes(Path.Combine(AppPath, "Cache", "bad.package.jpg")))
        Assert.Empty(Messages)
    End Sub

    <Fact>
    Public Sub ATerrainPaintLoadsWithAMultiLineDescriptionAndEscapesUndone()
        Dim Folder As String = NewFolder()
        ' The name and description are stored already escaped, as XML text would be.
        Item(Folder, "paint.package", "terrainPaint", "Bob&apos;s Sand", Description:="First line" & vbLf & "Second &amp; &quot;last&quot;")
        ' The XML lines are split on LF, and every line mentioning filename or guid is dropped, so
        ' the description is the last field before the closing tags.
        Dim Pine As String() = Encoding.ASCII.GetString(ObjectXml("wall", "Pine", "Top" & vbLf & "Bottom", "5", "brick", "")).Split(CChar(vbLf))
        Write(Path.Combine(Folder, "pine.package"), {New Resource With {.Type = XOBJ, .Data = Encoding.ASCII.GetBytes(String.Join(vbLf, Pine.Where(Function(Line) Not Line.Contains("filename") AndAlso Not Line.Contains("guid"))))}})
        Run(OptionsFor(Folder),
            Sub(Main)
                Load(Main, "paint.package")
                Assert.Equal("Bob's Sand", Main.txtName.Text)
                ' The line feed shows as CRLF in the text box, and &amp; and &quot; are turned
                ' back into & and ".
                Assert.Equal("First line" & vbCrLf & "Second & ""last""", Main.txtDesc.Text)
                ' A terrain paint shows neither the floor nor the wall options and keeps the price
                ' box disabled.
                Assert.False(Main.GroupBox2.Visible)
                Assert.False(Main.GroupBox3.Visible)
                Assert.False(Main.txtPrice.Enabled)
                Assert.Equal(New Size(256, 256), Main.PictureBox1.Image.Size)
                Assert.True(Shade(Main.PictureBox1.Image, 250) < 50)
                ' A description whose last line carries text ends there, though no filename or
                ' guid line follows it.
                Load(Main, "pine.package")
                Assert.Equal("Top" & vbCrLf & "Bottom", Main.txtDesc.Text)
                Assert.Equal("Pine", Main.txtName.Text)
            End Sub)
    End Sub

End Class
