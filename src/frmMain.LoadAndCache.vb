' Reads the text lines of an item's decompressed dat into a form, filling price, name, description
' and the wall or floor options, and then looks for a texture dat to show its image through an
' on-disk cache. AnalyzeWallorFloor walks lstDatFileNames through the shared DatFilePos index,
' splits the first matching dat into lines in lstXOBJ, parses those lines, and then scans again
' for a name containing 6C274A1C to hand to Cache with a LoadWall, LoadFloor or LoadPaint action.
' Cache keeps image files under AppPath\Cache named by the caller and falls back to DecompressTXTR
' when no copy exists. The Handle subs pass every package resource of one type string to
' DumpResourceData. DecompressAllDats fills lstDatFileNames, and the two Recursive overloads
' collect file paths into lstRecursive.
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.Web
Imports DevIL
Imports System.Drawing.Imaging
Imports System.IO

Partial Friend Class frmMain

	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The first scan starts at whatever DatFilePos already holds, so callers set it before
    ''' calling; the sub leaves it at 0 when it ends. With Action 2, the sub returns as soon as a
    ''' texture dat is found and does not call Cache, but the form fields have already been filled
    ''' by then.
    ''' </summary>
    Public Sub AnalyzeWallorFloor(Optional ByVal Action As Long = 1)
        Dim X As Byte
        Dim TempHigh As Long
        Dim TempCount As Long
        Dim SurfaceTypeStr As String
        Dim TypeStr As String
        Dim SubsortStr As String
        Dim strCheck As String

        '1 = Format and Load Into Window
        '2 = Find Image Name and Return It ONLY
        strCheck = "25E9A8CC"
        UpdateVariables()

        ' Cleared so that lines from a previously analysed item cannot mix with this one's.
        lstXOBJ.Items.Clear()
NextObjectDat:

        ' When no dat name matches, control jumps to parsing with lstXOBJ empty, so the parse loop
        ' ends at once and no field changes.
        If DatFilePos = DatFileCount Then
            GoTo ObjectRead
        End If
        ' InStr returns the 1-based position of the substring or 0, so any file name containing
        ' the string anywhere counts as a match.
        If InStr(lstDatFileNames.Items(DatFilePos), strCheck) >= 1 Then
            ' In Binary mode, FileGet into a Byte reads the single byte at the 1-based position
            ' TempCount.
            FileOpen(1, AppPath & "\" & lstDatFileNames.Items(DatFilePos), OpenMode.Binary)
            TempHigh = FileLen(AppPath & "\" & lstDatFileNames.Items(DatFilePos))
            TempCount = 1
            ' The loop stops when TempCount reaches the file length, so position TempHigh itself
            ' is never read; a 5-byte file yields bytes 1 to 4.
            Do Until TempCount = TempHigh
                FileGet(1, X, TempCount)

                ' Byte 10 is a line feed and ends a line. txtName serves as a scratch buffer that
                ' gathers the line's characters before they are added as one item, and its real
                ' value is set later by the name field.
                If X = 10 Then
                    lstXOBJ.Items.Add(txtName.Text)
                    txtName.Text = ""

                    TempCount = TempCount + 1
                Else
                    ' Each byte becomes one character through Chr, so the line text is built byte
                    ' by byte, with no multi-byte decoding.
                    txtName.Text = txtName.Text & Chr(X)
                    TempCount = TempCount + 1
                End If
            Loop
            ' Text after the last line feed becomes a final item, which is empty when the bytes
            ' read end in a line feed.
            lstXOBJ.Items.Add(txtName.Text)
            txtName.Text = ""
            ' Only the first matching dat is read; the jump skips all later names.
            GoTo ObjectRead
        End If

        ' The same line splitting is used for names containing 7EDBCA4D, which are tested only
        ' after 25E9A8CC fails at the same position.
        If InStr(lstDatFileNames.Items(DatFilePos), "7EDBCA4D") >= 1 Then
            FileOpen(1, AppPath & "\" & lstDatFileNames.Items(DatFilePos), OpenMode.Binary)
            TempHigh = FileLen(AppPath & "\" & lstDatFileNames.Items(DatFilePos))
            TempCount = 1
            Do Until TempCount = TempHigh
                FileGet(1, X, TempCount)

                If X = 10 Then
                    lstXOBJ.Items.Add(txtName.Text)
                    txtName.Text = ""

                    TempCount = TempCount + 1
                Else
                    txtName.Text = txtName.Text & Chr(X)
                    TempCount = TempCount + 1
                End If
            Loop
            lstXOBJ.Items.Add(txtName.Text)
            txtName.Text = ""
            GoTo ObjectRead
        End If
        DatFilePos += 1
        GoTo NextObjectDat


ObjectRead:
        Dim TempForward As Long
        Dim TempForward2 As Long
        Dim TempCheck As String
        ' Closes file number 1, which was opened by whichever branch matched.
        FileClose(1)

        ' TempForward2 starts at 0 as a fresh local, so parsing covers lstXOBJ from its first line
        ' to the count taken here.
        TempForward = lstXOBJ.Items.Count

        Do Until TempForward2 = TempForward
            TempCheck = lstXOBJ.Items(TempForward2)
            ' Field values are cut by fixed offsets, so the tag must start the line with no
            ' indentation. Here the first 42 characters and the 12-character closing tag are
            ' dropped: a 60-character line keeps characters 43 to 48, six characters in all.
            If InStr(TempCheck, "<AnyUint32 key=""cost""") >= 1 Then
                TempCheck = Strings.Right(TempCheck, Len(TempCheck) - 42)
                TempCheck = Microsoft.VisualBasic.Left(TempCheck, Len(TempCheck) - 12)
                txtPrice.Text = TempCheck
                TempForward2 = TempForward2 + 1

            ElseIf InStr(TempCheck, "<AnyString key=""description""") >= 1 Then
                ' The description prefix is 49 characters. If what remains is just the closing
                ' tag, the description is empty and txtDesc keeps its previous text.
                TempCheck = Strings.Right(TempCheck, Len(TempCheck) - 49)
                If TempCheck = "</AnyString>" Then
                    TempForward2 += 1
                ElseIf Microsoft.VisualBasic.Right(TempCheck, 12) = "</AnyString>" Then
                    TempCheck = Microsoft.VisualBasic.Left(TempCheck, Len(TempCheck) - 12)
                    txtDesc.Text = TempCheck
                    ' RemoveAmpStuff leaves its result in the shared TempStr rather than returning
                    ' it, so TempStr is copied back only after the call.
                    RemoveAmpStuff(txtDesc.Text)
                    txtDesc.Text = TempStr
                    TempForward2 = TempForward2 + 1
                Else
                    txtDesc.Text = TempCheck

                    RemoveAmpStuff(txtDesc.Text)
                    txtDesc.Text = TempStr
                    TempForward2 = TempForward2 + 1

                    ' The loop ends on the line that closes the description, whether that line is
                    ' the closing tag alone or text before it. The filename and guid checks below
                    ' also stop it at the next known field and skip that line.
                    Do Until TempCheck = "</AnyString>"
                        ' Each pass reads the next raw line of the description, which ends at the
                        ' closing tag or at a following filename or guid line.
                        TempCheck = lstXOBJ.Items(TempForward2)
                        If InStr(TempCheck, "<AnyString key=""filename""") >= 1 Then
                            TempForward2 = TempForward2 + 1
                            Exit Do
                        End If
                        If InStr(TempCheck, "<AnyUint32 key=""guid""") >= 1 Then
                            TempForward2 = TempForward2 + 1
                            Exit Do
                        End If
                        If TempCheck = "</AnyString>" Then
                            TempForward2 = TempForward2 + 1
                        ElseIf Microsoft.VisualBasic.Right(TempCheck, 12) = "</AnyString>" Then
                            TempCheck = Microsoft.VisualBasic.Left(TempCheck, Len(TempCheck) - 12)
                            ' Continuation lines are joined with CRLF so the text box shows the
                            ' original line breaks, and RemoveAmpStuff is rerun over the whole
                            ' joined text each time.
                            txtDesc.Text = txtDesc.Text & vbCrLf & TempCheck
                            RemoveAmpStuff(txtDesc.Text)
                            txtDesc.Text = TempStr
                            TempForward2 = TempForward2 + 1
                            Exit Do
                        Else
                            txtDesc.Text = txtDesc.Text & vbCrLf & TempCheck

                            RemoveAmpStuff(txtDesc.Text)
                            txtDesc.Text = TempStr
                            TempForward2 = TempForward2 + 1
                        End If
                    Loop
                End If
            ElseIf InStr(TempCheck, "<AnyString key=""name""") >= 1 Then

                ' The name uses the same 42-character prefix as cost, and its closing tag,
                ' </AnyString>, is also 12 characters long.
                TempCheck = Strings.Right(TempCheck, Len(TempCheck) - 42)
                TempCheck = Microsoft.VisualBasic.Left(TempCheck, Len(TempCheck) - 12)
                txtName.Text = TempCheck
                RemoveAmpStuff(txtName.Text)
                txtName.Text = TempStr
                TempForward2 = TempForward2 + 1
            ElseIf InStr(TempCheck, "<AnyString key=""subsort""") >= 1 Then
                ' The subsort value is only stored here; it is used when the type line is reached.
                TempCheck = Strings.Right(TempCheck, Len(TempCheck) - 45)
                TempCheck = Microsoft.VisualBasic.Left(TempCheck, Len(TempCheck) - 12)
                SubsortStr = TempCheck
                TempForward2 = TempForward2 + 1
            ElseIf InStr(TempCheck, "<AnyString key=""surfacetype""") >= 1 Then
                ' The surfacetype prefix is 49 characters, like the description's.
                TempCheck = Strings.Right(TempCheck, Len(TempCheck) - 49)
                ' An empty surface type leaves SurfaceTypeStr unset, so no floor sound is chosen.
                If TempCheck = "</AnyString>" Then
                    TempForward2 = TempForward2 + 1
                Else
                    TempCheck = Microsoft.VisualBasic.Left(TempCheck, Len(TempCheck) - 12)
                    SurfaceTypeStr = TempCheck
                    TempForward2 = TempForward2 + 1
                End If
            ElseIf InStr(TempCheck, "<AnyString key=""type""") >= 1 Then
                TempCheck = Strings.Right(TempCheck, Len(TempCheck) - 42)
                TempCheck = Microsoft.VisualBasic.Left(TempCheck, Len(TempCheck) - 12)
                ' TypeStr is also read in the texture pass to choose the Cache action.
                TypeStr = TempCheck

                If TempCheck = "wall" Then
                    GroupBox3.Visible = True
                    txtPrice.Enabled = True
                    cmbFloorSound.Visible = False
                    lblFloorSound.Visible = False
                    GroupBox2.Visible = False
                    ' SubsortStr and SurfaceTypeStr are only set by subsort and surfacetype lines
                    ' met earlier in lstXOBJ, so those lines must come before the type line. A value
                    ' with no matching case leaves the previous radio button or sound text
                    ' unchanged.
                    Select Case SubsortStr
                        Case "masonry"
                            rdoMasonWall.Checked = True
                        Case "brick"
                            rdoBrickWall.Checked = True
                        Case "siding"
                            rdoSidingWall.Checked = True
                        Case "wallpaper"
                            rdoWallPaper.Checked = True
                        Case "paint"
                            rdoPaintWall.Checked = True
                        Case "poured"
                            rdoPouredWall.Checked = True
                        Case "tile"
                            rdoTileWall.Checked = True
                        Case "paneling"
                            rdoPanelWall.Checked = True
                    End Select
                ElseIf TempCheck = "floor" Then
                    GroupBox2.Visible = True
                    txtPrice.Enabled = True
                    GroupBox3.Visible = False
                    cmbFloorSound.Visible = True
                    lblFloorSound.Visible = True
                    Select Case SubsortStr
                        Case "carpet"
                            rdoCarpet.Checked = True
                        Case "brick"
                            rdoBrick.Checked = True
                        Case "lino"
                            rdoLino.Checked = True
                        Case "stone"
                            rdoStone.Checked = True
                        Case "other"
                            rdoMisc.Checked = True
                        Case "poured"
                            rdoPoured.Checked = True
                        Case "tile"
                            rdoTile.Checked = True
                        Case "wood"
                            rdoWood.Checked = True
                    End Select
                    ' Maps the short surface codes to the display text in cmbFloorSound; an
                    ' unknown code leaves the combo text unchanged.
                    Select Case SurfaceTypeStr
                        Case "cment"
                            cmbFloorSound.Text = "Cement"
                        Case "cpet"
                            cmbFloorSound.Text = "Carpet"
                        Case "marble"
                            cmbFloorSound.Text = "Marble"
                        Case "wood"
                            cmbFloorSound.Text = "Wood"
                        Case "gravel"
                            cmbFloorSound.Text = "Gravel"
                        Case "deck"
                            cmbFloorSound.Text = "Wood Deck"
                        Case "lino"
                            cmbFloorSound.Text = "Linoleum"
                    End Select
                Else
                    ' Any other type, for example terrainPaint, hides both option groups and the
                    ' floor sound controls and disables price editing.
                    GroupBox3.Visible = False
                    cmbFloorSound.Visible = False
                    lblFloorSound.Visible = False
                    GroupBox2.Visible = False
                    txtPrice.Enabled = False
                End If

                ' Every branch advances TempForward2 by at least one, and the description branch
                ' moves past every line it consumed, so the outer loop always reaches TempForward.
                TempForward2 = TempForward2 + 1
            Else
                TempForward2 = TempForward2 + 1
            End If

        Loop
        '*******************************************************
        '*******************************************************
        '*******************************************************
        '*******************************************************

        DatFilePos = 0
        ' The texture pass restarts the scan from the first dat name. Any Image.dds left by an
        ' earlier item is deleted first, because Cache's Add step loads that file.
        strCheck = "6C274A1C"

        If System.IO.File.Exists(AppPath & "\Image.dds") = True Then
            Kill(AppPath & "\Image.dds")
        End If


NextTextureDat:

        ' If no texture dat exists, the sub returns without changing the picture.
        If DatFilePos = DatFileCount Then
            DatFilePos = 0
            Exit Sub
        End If
        ' Only the first dat whose name contains the texture string is used.
        If InStr(lstDatFileNames.Items(DatFilePos), strCheck) >= 1 Then
            If Action = 2 Then
                Exit Sub
            End If

            If TypeStr = "wall" Then
                ' The cache key is the selected lstRecursive entry plus .jpg, so SelectedIndex
                ' must be a valid index here. A TypeStr other than these three loads no image.
                Cache(lstRecursive.Items(lstRecursive.SelectedIndex) & ".jpg", "LoadWall", , lstDatFileNames.Items(DatFilePos))
            ElseIf TypeStr = "floor" Then
                Cache(lstRecursive.Items(lstRecursive.SelectedIndex) & ".jpg", "LoadFloor", , lstDatFileNames.Items(DatFilePos))
            ElseIf TypeStr = "terrainPaint" Then

                Cache(lstRecursive.Items(lstRecursive.SelectedIndex) & ".jpg", "LoadPaint", , lstDatFileNames.Items(DatFilePos))

            End If

            Exit Sub
        End If

        DatFilePos += 1
        GoTo NextTextureDat

    End Sub
    ''' <summary>
    ''' Each click creates and shows a new About form without blocking the main form.
    ''' </summary>
    Private Sub cmdAboutWTF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAboutWTF.Click
        Dim frmAbout As New frmAbout
        frmAbout.Visible = True
    End Sub
    ''' <summary>
    ''' Dumps every resource whose entry in lstResources equals "6C274A1C", not just the first.
    ''' lstOffset and lstSize are read at the same index, so they must be at least as long as
    ''' lstResources. ResourceNumber is the 1-based list position, so the third entry gives 3.
    ''' </summary>
    Public Sub HandleTXTR(ByVal PackagePath As String, Optional ByVal Action As Long = -1)
        Dim Count As Integer
        Dim Total As Integer
        Dim ResourceNumber As Long
        Dim Offset As Long
        Dim Size As Long
        Dim strSearch As String

        strSearch = "6C274A1C"
        Total = lstResources.Items.Count
        While Not Count = Total

            If strSearch = lstResources.Items(Count) Then
                Offset = lstOffset.Items(Count)
                Size = lstSize.Items(Count)
                ResourceNumber = Count + 1

                DumpResourceData(PackagePath, Offset, ResourceNumber, Size, strSearch)
                Count = Count + 1
            Else
                Count = Count + 1
            End If
        End While
    End Sub
    ''' <summary>
    ''' Uses the same scan as HandleTXTR for entries equal to 78695949, with the same requirement
    ''' that lstOffset and lstSize be index-aligned with lstResources.
    ''' </summary>
    Public Sub HandleMATD(ByVal PackagePath As String, Optional ByVal Action As Long = -1)
        Dim Count As Integer
        Dim Total As Integer
        Dim ResourceNumber As Long
        Dim Offset As Long
        Dim Size As Long
        Dim strSearch As String

        strSearch = "78695949"
        Total = lstResources.Items.Count
        While Not Count = Total

            If strSearch = lstResources.Items(Count) Then
                Offset = lstOffset.Items(Count)
                Size = lstSize.Items(Count)
                ResourceNumber = Count + 1

                DumpResourceData(PackagePath, Offset, ResourceNumber, Size, strSearch)
                Count = Count + 1
            Else
                Count = Count + 1
            End If
        End While

    End Sub
    ''' <summary>
    ''' Uses the same scan for 23525453 and dumps every matching resource, numbering each by its
    ''' 1-based list position.
    ''' </summary>
    Public Sub HandleSTRFile(ByVal PackagePath As String)
        Dim Count As Integer
        Dim Total As Integer
        Dim ResourceNumber As Long
        Dim Offset As Long
        Dim Size As Long
        Dim strSearch As String

        strSearch = "23525453"
        Total = lstResources.Items.Count
        While Not Count = Total

            If strSearch = lstResources.Items(Count) Then
                Offset = lstOffset.Items(Count)
                Size = lstSize.Items(Count)
                ResourceNumber = Count + 1

                DumpResourceData(PackagePath, Offset, ResourceNumber, Size, strSearch)
                Count = Count + 1
            Else
                Count = Count + 1
            End If
        End While
    End Sub
    ''' <summary>
    ''' The type string here is the same one AnalyzeWallorFloor looks for first in dat file names.
    ''' </summary>
    Public Sub HandleXOBJ(ByVal PackagePath As String, Optional ByVal Action As Long = -1)
        Dim Count As Integer
        Dim Total As Integer
        Dim ResourceNumber As Long
        Dim Offset As Long
        Dim Size As Long
        Dim strSearch As String

        strSearch = "25E9A8CC"
        Total = lstResources.Items.Count
        While Not Count = Total

            If strSearch = lstResources.Items(Count) Then
                Offset = lstOffset.Items(Count)
                Size = lstSize.Items(Count)
                ResourceNumber = Count + 1

                DumpResourceData(PackagePath, Offset, ResourceNumber, Size, strSearch)
                Count = Count + 1
            Else
                Count = Count + 1
            End If
        End While
    End Sub
    ''' <summary>
    ''' Rebuilds lstDatFileNames from the .dat files in AppPath and decompresses every one except
    ''' texture dats. Those are later passed by name through Cache to DecompressTXTR, and only when
    ''' an image is needed.
    ''' </summary>
    Public Sub DecompressAllDats()
        Dim TotalItems, NextItem As Long
        Dim DatName As String

        lstDatFileNames.Items.Clear()
        ' Dir with a pattern starts a new enumeration and each Dir() call returns the next match,
        ' ending with an empty string.
        DatName = Dir(AppPath & "\*.dat", FileAttribute.Normal)
        While DatName <> System.String.Empty
            lstDatFileNames.Items.Add(DatName)
            DatName = Dir() ' Next File
        End While
        ''''''''''''''''''''''''''''''''''''
        ''TOTAL NUMBER OF DAT'S!!!!!!!!!!!!!
        TotalItems = lstDatFileNames.Items.Count
        '----------------------------------------------
DeCompressAnother:
        Dim strSearch As String
        If NextItem = TotalItems Then
            NextItem = 0
            Exit Sub
        End If
        strSearch = "6C274A1C"
        ' A name containing the texture string is skipped without decompressing.
        If InStr(lstDatFileNames.Items(NextItem), strSearch) >= 1 Then
            NextItem += 1
            GoTo DeCompressAnother
        End If


        ' Decompress receives both the dat name and its index in lstDatFileNames.
        Decompress(lstDatFileNames.Items(NextItem), NextItem)
        NextItem += 1
        GoTo DeCompressAnother

    End Sub
    ''' <summary>
    ''' The top directory adds every file whatever its extension, while each subdirectory, handled
    ''' by the other overload, adds only .package files.
    ''' </summary>
    Private Function Recursive(ByVal strPath As String)
        Dim X As Integer

        Dim di As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(strPath)
        ' Obtain a reference to the current directory information
        Dim DirOps As System.IO.FileInfo() = di.GetFiles
        ' Obtain the list of files in the current directory
        For X = 0 To DirOps.Length - 1
            lstRecursive.Items.Add(strPath & "\" & DirOps(X).Name.ToString)
            ' Add the current file to the list of files in the current directory
        Next X
        Dim dirs As System.IO.DirectoryInfo() = di.GetDirectories
        ' Obtain the list of subdirectories in the current directory
        For X = 0 To dirs.Length - 1
            ' Each subdirectory's full path is built by joining it to strPath, and the starting
            ' level is 1.
            Recursive(dirs(X), 1, strPath & "\" & dirs(X).Name.ToString)
            ' Recursively call this subroutine for each subdirectory
        Next X
    End Function
    Private Function Recursive(ByVal oDir As System.IO.DirectoryInfo, ByVal intLevel As Integer, ByVal SubDirName As String)
        Dim X As Integer

        Dim fname As String

        ' Dir keeps one shared enumeration, so all .package names in this folder are read before
        ' recursing; a nested Dir call inside the loop would restart it.
        fname = Dir(SubDirName & "\*.package", FileAttribute.Normal) ' Get the first file
        While fname <> System.String.Empty ' Loop until no more files are found
            lstRecursive.Items.Add(SubDirName & "\" & fname) ' Add file name to listbox
            fname = Dir() ' Get the next file
        End While

        Dim dirs As System.IO.DirectoryInfo() = oDir.GetDirectories

        For X = 0 To dirs.Length - 1
            ' The level grows by one per nesting and the path is extended with each subdirectory
            ' name.
            Recursive(dirs(X), intLevel + 1, SubDirName & "\" & dirs(X).Name.ToString)
            ' Recursively call this subroutine for each subdirectory
        Next X
    End Function
    Private Sub DriveListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DriveListBox1.SelectedIndexChanged
        ' Any error while setting the directory list's path jumps to DriveError, which shows the
        ' message and leaves the previous path in place.
        On Error GoTo DriveError

        DirListBox1.Path = DriveListBox1.Drive
        Exit Sub
DriveError:
        MsgBox("This drive is not available!", Microsoft.VisualBasic.MsgBoxStyle.ApplicationModal + _
          Microsoft.VisualBasic.MsgBoxStyle.OkOnly + Microsoft.VisualBasic.MsgBoxStyle.Exclamation, Language.GenericError)

    End Sub
    '****************************************************
    '**Available Actions
    '** "Add" (Adds Image To Cache)
    '** "Delete" (Deletes Image From Cache)
    '** "Rename" (Renames Image In Cache)
    '** "LoadWall" (Decompresses Image From Dat If Not Cached)
    '** "LoadFloor" (Same As Above)
    '**
    '****************************************************
    '***************************************************

    Public Sub Cache(ByVal ImageName As String, ByVal Action As String, Optional ByVal NewImageName As String = "", Optional ByVal DatName As String = "")
        ' An error in any action jumps to CacheError, which shows a message and returns, so
        ' callers never see the exception. An Action with no matching Case does nothing.
        On Error GoTo CacheError
        'Action: "Add", "Delete", "Rename", "Check", "LoadWall", "LoadFloor"
        'If the NewImageName is nothing, this code is skipped to allow it to be used as an optional parameter for the above
        Dim bmp As Bitmap
        Select Case Action
            Case "Add"
                'Add Image To Cache
                If System.IO.File.Exists(AppPath & "\Cache\" & ImageName) = True Then
                    Exit Sub
                End If
                '******************************************************************
                'Loads The Image To Be Added To Cache
                '******************************************************************
                bmp = DevIL.DevIL.LoadBitmap(AppPath & "\Image.dds")

                ' A load that returns Nothing is treated as a failure. The error placeholder is
                ' then copied into the cache under this item's name, so later loads show the
                ' placeholder instead of decompressing again.
                If bmp Is Nothing Then
                    FileCopy(AppPath & "\ImageError.jpg", AppPath & "\Cache\" & ImageName)
                    bmp = DevIL.DevIL.LoadBitmap(AppPath & "\ImageError.jpg")
                    PictureBox1.Image = bmp
                Else
                    ' On success the image is only saved to the cache; PictureBox1 is not updated
                    ' in this branch.
                    DevIL.DevIL.SaveBitmap(AppPath & "\Cache\" & ImageName, bmp)
                End If


            Case "Delete"

                If System.IO.File.Exists(AppPath & "\Cache\" & ImageName) = True Then
                    Kill(AppPath & "\Cache\" & ImageName)
                End If

            Case "Rename"
                If System.IO.File.Exists(AppPath & "\Cache\" & ImageName) = True Then
                    ' File.Move raises an error when NewImageName already exists, which sends
                    ' control to CacheError.
                    System.IO.File.Move(AppPath & "\Cache\" & ImageName, AppPath & "\Cache\" & NewImageName)
                End If

            Case "LoadWall"

                ' A cached copy is shown directly; otherwise DecompressTXTR gets the dat name, the
                ' kind and the cache name so the image can be produced.
                If System.IO.File.Exists(AppPath & "\Cache\" & ImageName) = True Then
                    bmp = DevIL.DevIL.LoadBitmap(AppPath & "\Cache\" & ImageName)
                    PictureBox1.Image = bmp
                Else
                    DecompressTXTR(DatName, "Wall", ImageName)
                End If


            Case "LoadFloor"

                If System.IO.File.Exists(AppPath & "\Cache\" & ImageName) = True Then
                    bmp = DevIL.DevIL.LoadBitmap(AppPath & "\Cache\" & ImageName)
                    PictureBox1.Image = bmp
                Else
                    DecompressTXTR(DatName, "Floor", ImageName)
                End If

            Case "LoadPaint"

                If System.IO.File.Exists(AppPath & "\Cache\" & ImageName) = True Then
                    bmp = DevIL.DevIL.LoadBitmap(AppPath & "\Cache\" & ImageName)
                    PictureBox1.Image = bmp
                Else
                    DecompressTXTR(DatName, "Paint", ImageName)
                End If
        End Select
        Exit Sub

CacheError:
        MsgBox("Whoa... Far out... It's like, this image from this wall and floor you're trying to load is just way too groovy for me, I can't even touch it with a 10 foot pole, or else my hand might fall off or something... Psychadellic..." & vbCrLf & vbCrLf & "In other words, for some reason, we cannot display the image of this wall/floor/terrain paint for you. Sorry about that! There's likely nothing wrong with this item, it's just that we can't show you the image of it for some reason. Likely a problem with the decompression... Anyhow, you can still edit this item and all the image data will be preserved properly.", MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly + MsgBoxStyle.Information, Language.GenericError)

    End Sub

    ''' <summary>
    ''' After confirmation, deletes the package file and its cached image, resets the editing
    ''' controls and removes the list entry.
    ''' </summary>
    Private Sub cmdDeleteWTF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteWTF.Click
        Dim Answer As Long
        Answer = MsgBox(Language.DeleteMessage & vbCrLf & vbCrLf & txtPackagePath.Text, MsgBoxStyle.ApplicationModal + _
        MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation, "Are You Sure?")

        If Answer = MsgBoxResult.Yes Then
            Kill(txtPackagePath.Text)
            ' The cached image name is the shared FileName plus .jpg, so FileName must still hold
            ' the current item here.
            Cache(FileName & ".jpg", "Delete")
            cmdDeleteWTF.Enabled = False
            cmdRenameWTF.Enabled = False
            cmdSaveWTF.Enabled = False
            GroupBox2.Visible = False
            GroupBox3.Visible = False
            cmbFloorSound.Visible = False
            lblFloorSound.Visible = False
            txtPrice.Text = ""
            txtName.Text = ""
            txtDesc.Text = ""
            ' FileIndex must still point at this package's entry in lstRecursive. The shared
            ' fields are then cleared so that no current file remains selected.
            lstRecursive.Items.RemoveAt(FileIndex)
            FileIndex = 0
            FilePath = ""
            FileName = ""
        End If
    End Sub

    Private Sub cmdFindThumbDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
Handles cmdFindThumbDir.Click
        ' Cancel leaves the field as it was.
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            txtThumbDir.Text = FolderBrowserDialog1.SelectedPath
        End If
    End Sub


End Class
