' Renames the selected package file and rebuilds data files in the application folder: it appends
' strings to a string resource file, rewrites an XOBJ text file from lstXOBJ with values from the
' form, writes index entries into CompressionIndex.dat, recomputes resource offsets, filters the
' package list and dumps resources of one type. The methods share parallel list boxes indexed by
' resource position (lstResources, lstGroups, lstInstance, lstInstance2, lstOffset, lstSize), so
' one index must mean the same resource in each. Fill and AddAmpStuff hand back results through
' the shared TempStr, which is copied out before the next call. File numbers 1 and 2 are reused
' and are closed again on the normal path before each method returns.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports DevIL
Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only an OK result copies the chosen folder into the text box; cancelling leaves the previous
    ''' path as it was.
    ''' </summary>
    Private Sub cmdFindDownloadsDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFindDownloadsDir.Click
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            txtDownloadsDir.Text = FolderBrowserDialog1.SelectedPath
        End If
	End Sub

	''' <summary>
	''' DatFileCount is taken from lstDatFileNames as it stands at the time of the call, so items
	''' added later are not counted; the position and the collected string start again from zero and
	''' empty.
	''' </summary>
	Public Sub UpdateVariables()
        DatFileCount = lstDatFileNames.Items.Count()
        DatFilePos = 0
        DatFileString = ""
	End Sub

    Private Sub cmdCancelRenameWTF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelRenameWTF.Click
        GroupBox4.Visible = False
    End Sub

    ''' <summary>
    ''' Shows the rename panel with the current name; nothing changes on disk until the commit
    ''' button is pressed.
    ''' </summary>
    Private Sub cmdRenameWTF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRenameWTF.Click
        GroupBox4.Visible = True
        txtOldWTFName.Text = FileName
    End Sub

    ''' <summary>
    ''' Empty names, and names whose .package file already exists in FilePath, are rejected before
    ''' anything changes. The extension is always appended, so the name is typed without it; typing
    ''' a.package gives a.package.package.
    ''' </summary>
    Private Sub cmdCommitRenameWTF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCommitRenameWTF.Click
        If txtNewWTFName.Text = "" Then
            MsgBox(Language.NoEnteredData, MsgBoxStyle.Critical, Language.GenericError)
            Exit Sub
        ElseIf System.IO.File.Exists(FilePath & "\" & txtNewWTFName.Text & ".package") = True Then
            MsgBox(Language.FileAlreadyExists, MsgBoxStyle.Critical, Language.GenericError)
            Exit Sub
        Else
            ' The cached image key is the file name plus .jpg, so it is renamed from the old name
            ' to the new .package name, built the same way.
            Cache(FileName & ".jpg", "Rename", txtNewWTFName.Text & ".package.jpg", "")
            ' The entry at FileIndex is replaced in place rather than removed and added again, so
            ' the indexes of later items stay the same.
            lstRecursive.Items.Item(FileIndex) = txtNewWTFName.Text & ".package"
            System.IO.File.Move(FilePath & "\" & FileName, FilePath & "\" & txtNewWTFName.Text & ".package")
            ' FileName and txtPackagePath take the new name only after the move, so later
            ' operations on the form use the renamed file.
            FileName = txtNewWTFName.Text & ".package"
            GroupBox4.Visible = False
            txtPackagePath.Text = FilePath & "\" & FileName
            txtOldWTFName.Text = ""
            txtNewWTFName.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Appends three strings to the end of DatFileName in the application folder, each copied byte
    ''' by byte from a temporary text file, so nothing already in the file is overwritten. Name and
    ''' Desc are each followed by the bytes 0, 0, 1 and Price by 0, 0 only. File numbers 1 and 2 are
    ''' reused, so they must not be open elsewhere when this runs.
    ''' </summary>
    Public Sub UpdateSTRResource(ByVal DatFileName As String, ByVal Name As String, ByVal Desc As String, ByVal Price As String)
        Dim SourcePos As Long
        Dim SourceLen As Long, TargetLen As Long
        Dim MyByte As Byte

        ' Print writes the text without a line terminator, so Temp.txt holds exactly the converted
        ' string and its length is the number of bytes to copy.
        FileOpen(2, AppPath & "\Temp.txt", OpenMode.Output)
        ' Windows line breaks become single line feeds, so each break in the text is one byte
        ' shorter in the file.
        Name = Name.Replace(Chr(13) & Chr(10), Chr(10))
        Print(2, Name)
        FileClose(2)

        ' Binary mode positions are 1-based. Example: with DatFileName 100 bytes long and Temp.txt
        ' holding four bytes, the loop writes positions 101 to 104 and leaves SourcePos at 5, so
        ' the terminators go to 105, 106 and 107.
        FileOpen(2, AppPath & "\Temp.txt", OpenMode.Binary)
        SourcePos = 1
        SourceLen = FileLen(AppPath & "\Temp.txt")
        FileOpen(1, AppPath & "\" & DatFileName, OpenMode.Binary)
        TargetLen = FileLen(AppPath & "\" & DatFileName)
        ' An empty string gives SourceLen 0, so the loop is skipped and only the terminator bytes
        ' are appended.
        Do Until SourcePos = SourceLen + 1
            FileGet(2, MyByte, SourcePos)
            FilePut(1, MyByte, TargetLen + SourcePos)
            SourcePos += 1
        Loop
        ' Once the loop ends, TargetLen + SourcePos is one past the last copied byte, so the
        ' separator follows the text with no gap.
        MyByte = 0
        FilePut(1, MyByte, TargetLen + SourcePos)
        FilePut(1, MyByte, TargetLen + SourcePos + 1)
        MyByte = 1
        FilePut(1, MyByte, TargetLen + SourcePos + 2)
        FileClose(1)
        FileClose(2)

        FileOpen(2, AppPath & "\Temp.txt", OpenMode.Output)
        Desc = Desc.Replace(Chr(13) & Chr(10), Chr(10))
        Print(2, Desc)
        FileClose(2)
        SourcePos = 1
        FileOpen(2, AppPath & "\Temp.txt", OpenMode.Binary)
        SourceLen = FileLen(AppPath & "\Temp.txt")
        FileOpen(1, AppPath & "\" & DatFileName, OpenMode.Binary)
        ' TargetLen is read again because the name and its three terminator bytes have just made
        ' the file longer.
        TargetLen = FileLen(AppPath & "\" & DatFileName)
        Do Until SourcePos = SourceLen + 1
            FileGet(2, MyByte, SourcePos)
            FilePut(1, MyByte, TargetLen + SourcePos)
            SourcePos += 1
        Loop
        MyByte = 0
        FilePut(1, MyByte, TargetLen + SourcePos)
        FilePut(1, MyByte, TargetLen + SourcePos + 1)
        MyByte = 1
        FilePut(1, MyByte, TargetLen + SourcePos + 2)
        FileClose(1)
        FileClose(2)

        FileOpen(2, AppPath & "\Temp.txt", OpenMode.Output)
        Price = Price.Replace(Chr(13) & Chr(10), Chr(10))
        Print(2, Price)
        FileClose(2)
        SourcePos = 1
        FileOpen(2, AppPath & "\Temp.txt", OpenMode.Binary)
        SourceLen = FileLen(AppPath & "\Temp.txt")
        FileOpen(1, AppPath & "\" & DatFileName, OpenMode.Binary)
        TargetLen = FileLen(AppPath & "\" & DatFileName)
        Do Until SourcePos = SourceLen + 1
            FileGet(2, MyByte, SourcePos)
            FilePut(1, MyByte, TargetLen + SourcePos)
            SourcePos += 1
        Loop
        ' The last string gets only the two zero bytes, without the trailing 1 that follows the
        ' name and the description.
        MyByte = 0
        FilePut(1, MyByte, TargetLen + SourcePos)
        FilePut(1, MyByte, TargetLen + SourcePos + 1)
        FileClose(1)
        FileClose(2)
    End Sub

    ''' <summary>
    ''' Rewrites the XOBJ text file from the lines held in lstXOBJ, replacing the cost, description,
    ''' name, subsort and surfacetype lines with values from the form, then writes all lines back
    ''' joined by line feeds. Each matched line is rebuilt whole, with a two-space indent and a
    ''' fixed type attribute, so anything else on the original line is lost. lstXOBJ is changed in
    ''' place, so afterwards it matches the written file.
    ''' </summary>
    Public Sub UpdateXOBJResource(ByVal DatFileName As String)
        'We have to recombine the array into one string first...
        Dim XOBJstr, SubsortStr As String
        Dim CurrPos, TotalSize As Long

        Dim SurfaceTypeStr As String

        TotalSize = lstXOBJ.Items.Count
        CurrPos = 0

        ' AddAmpStuff also returns its result through TempStr, so each result is copied out
        ' before TempStr is reused below. The fields keep the plain text, for the STR# resource
        ' and for the next save.
        AddAmpStuff(txtName.Text)
        Dim NameStr As String = TempStr
        AddAmpStuff(txtDesc.Text)
        Dim DescStr As String = TempStr
' The label is only a jump target for the description branch; jumping here re-tests the loop
' condition with CurrPos already advanced.
LoopStart:
        ' TotalSize is lowered whenever lines are removed, so this loop and the final join both
        ' stop at the real end of the list.
        Do Until CurrPos = TotalSize
            XOBJstr = CStr(lstXOBJ.Items.Item(CurrPos))
            ' Lines are matched by substring, so a line is recognised wherever its key tag
            ' appears; the first matching branch wins, in the order cost, description, name,
            ' subsort, surfacetype.
            If InStr(XOBJstr, "<AnyUint32 key=" & Chr(34) & "cost" & Chr(34)) >= 1 Then
                ' The price text goes in as typed, without passing through AddAmpStuff as the name
                ' and description do.
                TempStr = "  <AnyUint32 key=" & Chr(34) & "cost" & Chr(34) & " type=" & Chr(34) & "0xeb61e4f7" & Chr(34) & ">" & txtPrice.Text & "</AnyUint32>"
                lstXOBJ.Items.Item(CurrPos) = TempStr
                CurrPos = CurrPos + 1
            ElseIf InStr(XOBJstr, "<AnyString key=" & Chr(34) & "description" & Chr(34)) >= 1 Then
                TempStr = "  <AnyString key=" & Chr(34) & "description" & Chr(34) & " type=" & Chr(34) & "0x0b8bea18" & Chr(34) & ">" & DescStr & "</AnyString>"
                lstXOBJ.Items.Item(CurrPos) = TempStr
                'Remove multiline ones
                Do
                    If InStr(CStr(lstXOBJ.Items.Item(CurrPos + 1)), "<AnyString key=" & Chr(34) & "filename" & Chr(34)) >= 1 Then
                        CurrPos = CurrPos + 1
                        Exit Do
                    ElseIf InStr(CStr(lstXOBJ.Items.Item(CurrPos + 1)), "<AnyUint32 key=" & Chr(34) & "guid" & Chr(34)) >= 1 Then
                        CurrPos = CurrPos + 1
                        Exit Do
                    Else
                        lstXOBJ.Items.RemoveAt(CurrPos + 1)
                        TotalSize = TotalSize - 1
                    End If
                Loop

                GoTo LoopStart
            ElseIf InStr(XOBJstr, "<AnyString key=" & Chr(34) & "name" & Chr(34)) >= 1 Then
                TempStr = "  <AnyString key=" & Chr(34) & "name" & Chr(34) & " type=" & Chr(34) & "0x0b8bea18" & Chr(34) & ">" & NameStr & "</AnyString>"
                lstXOBJ.Items.Item(CurrPos) = TempStr
                CurrPos = CurrPos + 1
            ElseIf InStr(XOBJstr, "<AnyString key=" & Chr(34) & "subsort" & Chr(34)) >= 1 Then
                ' Only the visible group of radio buttons decides the subsort, and with neither
                ' group visible the value is written empty; a visible group with no checked button
                ' shows the generic error message.
                If GroupBox2.Visible = True Then
                    If rdoCarpet.Checked = True Then
                        SubsortStr = "carpet"
                    ElseIf rdoBrick.Checked = True Then
                        SubsortStr = "brick"
                    ElseIf rdoLino.Checked = True Then
                        SubsortStr = "lino"
                    ElseIf rdoStone.Checked = True Then
                        SubsortStr = "stone"
                    ElseIf rdoMisc.Checked = True Then
                        SubsortStr = "other"
                    ElseIf rdoPoured.Checked = True Then
                        SubsortStr = "poured"
                    ElseIf rdoTile.Checked = True Then
                        SubsortStr = "tile"
                    ElseIf rdoWood.Checked = True Then
                        SubsortStr = "wood"
                    Else
                        MsgBox(Language.GenericError)
                    End If
                ElseIf GroupBox3.Visible = True Then
                    If rdoMasonWall.Checked = True Then
                        SubsortStr = "masonry"
                    ElseIf rdoBrickWall.Checked = True Then
                        SubsortStr = "brick"
                    ElseIf rdoSidingWall.Checked = True Then
                        SubsortStr = "siding"
                    ElseIf rdoPanelWall.Checked = True Then
                        SubsortStr = "paneling"
                    ElseIf rdoWallPaper.Checked = True Then
                        SubsortStr = "wallpaper"
                    ElseIf rdoPouredWall.Checked = True Then
                        SubsortStr = "poured"
                    ElseIf rdoTileWall.Checked = True Then
                        SubsortStr = "tile"
                    ElseIf rdoPaintWall.Checked = True Then
                        SubsortStr = "paint"
                    Else
                        MsgBox(Language.GenericError)
                    End If
                Else
                    SubsortStr = ""
                End If
                TempStr = "  <AnyString key=" & Chr(34) & "subsort" & Chr(34) & " type=" & Chr(34) & "0x0b8bea18" & Chr(34) & ">" & SubsortStr & "</AnyString>"
                lstXOBJ.Items.Item(CurrPos) = TempStr
                CurrPos = CurrPos + 1
            ElseIf InStr(XOBJstr, "<AnyString key=" & Chr(34) & "surfacetype" & Chr(34)) >= 1 Then
                ' The combo text is mapped to the short code written in the file, for example
                ' Cement becomes cment and Carpet becomes cpet; any other text shows the generic
                ' error message.
                If cmbFloorSound.Visible = True Then
                    If cmbFloorSound.Text = "Cement" Then
                        SurfaceTypeStr = "cment"
                    ElseIf cmbFloorSound.Text = "Carpet" Then
                        SurfaceTypeStr = "cpet"
                    ElseIf cmbFloorSound.Text = "Marble" Then
                        SurfaceTypeStr = "marble"
                    ElseIf cmbFloorSound.Text = "Wood" Then
                        SurfaceTypeStr = "wood"
                    ElseIf cmbFloorSound.Text = "Gravel" Then
                        SurfaceTypeStr = "gravel"
                    ElseIf cmbFloorSound.Text = "Wood Deck" Then
                        SurfaceTypeStr = "deck"
                    ElseIf cmbFloorSound.Text = "Linoleum" Then
                        SurfaceTypeStr = "lino"
                    Else
                        MsgBox(Language.GenericError)
                    End If
                Else
                    ' A hidden combo still rewrites the line, with an empty surfacetype value.
                    SurfaceTypeStr = ""
                End If
                TempStr = "  <AnyString key=" & Chr(34) & "surfacetype" & Chr(34) & " type=" & Chr(34) & "0x0b8bea18" & Chr(34) & ">" & SurfaceTypeStr & "</AnyString>"
                lstXOBJ.Items.Item(CurrPos) = TempStr
                CurrPos = CurrPos + 1
            Else
                CurrPos = CurrPos + 1
            End If
        Loop

        ' The first item is taken outside the loop so no separator comes before it. Example: items
        ' a, b and c give a, LF, b, LF, c and then the closing >.
        CurrPos = 0
        XOBJstr = lstXOBJ.Items.Item(CurrPos)
        CurrPos = CurrPos + 1
        Do Until CurrPos = TotalSize
            XOBJstr = XOBJstr & Chr(10) & lstXOBJ.Items.Item(CurrPos)
            CurrPos = CurrPos + 1
        Loop
        XOBJstr = XOBJstr & ">"
        ' Windows line breaks inside the items themselves are reduced to line feeds as well.
        XOBJstr = XOBJstr.Replace(Chr(13) & Chr(10), Chr(10))
        ' The old file is deleted first; Output mode then creates it afresh and Print writes the
        ' text without an added terminator.
        Kill(AppPath & "\" & DatFileName)
        FileOpen(1, AppPath & "\" & DatFileName, OpenMode.Output)
        Print(1, XOBJstr)
        FileClose(1)
    End Sub
    ''' <summary>
    ''' Writes one 20-byte entry to CompressionIndex.dat in the application folder: four bytes each
    ''' from the type, group, instance and second instance hex strings at CurrPos in the parallel
    ''' lists, then four bytes of a size taken from DatFileName. Action 1 appends the entry after
    ''' the existing contents; any other value writes it at the start of the file and adds
    ''' CompressionIndex.dat to lstDatFileNames.
    ''' </summary>
    Public Sub MakeWTFCompressionIndex(ByVal CurrPos As Long, ByVal DatFileName As String, Optional ByVal Action As Long = -1)
        Dim TGIOffset As Long
        Dim MyByte As Byte

        FileOpen(1, AppPath & "\" & DatFileName, OpenMode.Binary, OpenAccess.ReadWrite)
        ' The bytes at 1-based positions 7, 8 and 9 of DatFileName are joined in file order, so
        ' byte 7 gives the leftmost hex digits.
        FileGet(1, MyByte, 7)
        Dim MyByte2 As Byte
        FileGet(1, MyByte2, 8)
        Dim MyByte3 As Byte
        FileGet(1, MyByte3, 9)
        Dim ByteStr1 As String = Hex(MyByte)
        Dim ByteStr2 As String = Hex(MyByte2)
        Dim ByteStr3 As String = Hex(MyByte3)
        ' Hex drops leading zeros, so single-digit results get a 0 in front; bytes 1, 160 and 15
        ' give 01, A0 and 0F, joined to 01A00F.
        If ByteStr1 = "0" Then
            ByteStr1 = "00"
        ElseIf Len(ByteStr1) = 1 Then
            ByteStr1 = "0" & ByteStr1
        End If
        If ByteStr2 = "0" Then
            ByteStr2 = "00"
        ElseIf Len(ByteStr2) = 1 Then
            ByteStr2 = "0" & ByteStr2
        End If
        If ByteStr3 = "0" Then
            ByteStr3 = "00"
        ElseIf Len(ByteStr3) = 1 Then
            ByteStr3 = "0" & ByteStr3
        End If
        Dim SizeStr As String = ByteStr1 & ByteStr2 & ByteStr3
        FileClose(1)
        ' Fill returns its result in TempStr, not in SizeStr. That result is split into four
        ' bytes below, so it must be eight hex digits long.
        Call Fill(SizeStr, 3)
        SizeStr = TempStr

        ' TGIOffset is a 1-based write position: 1 writes over the first 20 bytes of the file, and
        ' FileLen + 1 writes just past its current end.
        TGIOffset = 1

        If Action = 1 Then
            TGIOffset = FileLen(AppPath & "\" & "CompressionIndex.dat")
            TGIOffset = TGIOffset + 1
        End If

        FileOpen(1, AppPath & "\" & "CompressionIndex.dat", OpenMode.Binary)
        Dim SplitString As String
        Dim SplitByte As Byte

        ' Each ID string is split as eight hex digits: characters 1-2, 3-4, 5-6 and 7-8 become
        ' four bytes written in that order, so 7EDBCA4D is stored as 7E DB CA 4D.
        SplitString = lstResources.Items.Item(CurrPos) 'TGI
        SplitString = VB.Left(SplitString, 2)
        SplitByte = CByte("&H" & SplitString)
        FilePut(1, SplitByte, TGIOffset)
        TGIOffset = TGIOffset + 1

        SplitString = lstResources.Items.Item(CurrPos) 'TGI
        SplitString = VB.Left(SplitString, 4)
        SplitString = VB.Right(SplitString, 2)
        SplitByte = CByte("&H" & SplitString)
        FilePut(1, SplitByte, TGIOffset)
        TGIOffset = TGIOffset + 1

        SplitString = lstResources.Items.Item(CurrPos) 'TGI
        SplitString = VB.Right(SplitString, 4)
        SplitString = VB.Left(SplitString, 2)
        SplitByte = CByte("&H" & SplitString)
        FilePut(1, SplitByte, TGIOffset)
        TGIOffset = TGIOffset + 1

        SplitString = lstResources.Items.Item(CurrPos) 'TGI
        SplitString = VB.Right(SplitString, 2)
        SplitByte = CByte("&H" & SplitString)
        FilePut(1, SplitByte, TGIOffset)
        TGIOffset = TGIOffset + 1

        ' Group, instance and second instance follow in that order, each split the same way from
        ' the item at the same index as the resource type.
        SplitString = lstGroups.Items.Item(CurrPos) 'TGI
        SplitString = VB.Left(SplitString, 2)
        SplitByte = CByte("&H" & SplitString)
        FilePut(1, SplitByte, TGIOffset)
        TGIOffset = TGIOffset + 1

        SplitString = lstGroups.Items.Item(CurrPos) 'TGI
        SplitString = VB.Left(SplitString, 4)
        SplitString = VB.Right(SplitString, 2)
        SplitByte = CByte("&H" & SplitString)
        FilePut(1, SplitByte, TGIOffset)
        TGIOffset = TGIOffset + 1

        SplitString = lstGroups.Items.Item(CurrPos) 'TGI
        SplitString = VB.Right(SplitString, 4)
        SplitString = VB.Left(SplitString, 2)
        SplitByte = CByte("&H" & SplitString)
        FilePut(1, SplitByte, TGIOffset)
        TGIOffset = TGIOffset + 1

        SplitString = lstGroups.Items.Item(CurrPos) 'TGI
        SplitString = VB.Right(SplitString, 2)
        SplitByte = CByte("&H" & SplitString)
        FilePut(1, SplitByte, TGIOffset)
        TGIOffset = TGIOffset + 1

        SplitString = lstInstance.Items.Item(CurrPos) 'TGI
        SplitString = VB.Left(SplitString, 2)
        SplitByte = CByte("&H" & SplitString)
        FilePut(1, SplitByte, TGIOffset)
        TGIOffset = TGIOffset + 1

        SplitString = lstInstance.Items.Item(CurrPos) 'TGI
        SplitString = VB.Left(SplitString, 4)
        SplitString = VB.Right(SplitString, 2)
        SplitByte = CByte("&H" & SplitString)
        FilePut(1, SplitByte, TGIOffset)
        TGIOffset = TGIOffset + 1

        SplitString = lstInstance.Items.Item(CurrPos) 'TGI
        SplitString = VB.Right(SplitString, 4)
        SplitString = VB.Left(SplitString, 2)
        SplitByte = CByte("&H" & SplitString)
        FilePut(1, SplitByte, TGIOffset)
        TGIOffset = TGIOffset + 1

        SplitString = lstInstance.Items.Item(CurrPos) 'TGI
        SplitString = VB.Right(SplitString, 2)
        SplitByte = CByte("&H" & SplitString)
        FilePut(1, SplitByte, TGIOffset)
        TGIOffset = TGIOffset + 1

        SplitString = lstInstance2.Items.Item(CurrPos) 'TGI
        SplitString = VB.Left(SplitString, 2)
        SplitByte = CByte("&H" & SplitString)
        FilePut(1, SplitByte, TGIOffset)
        TGIOffset = TGIOffset + 1

        SplitString = lstInstance2.Items.Item(CurrPos) 'TGI
        SplitString = VB.Left(SplitString, 4)
        SplitString = VB.Right(SplitString, 2)
        SplitByte = CByte("&H" & SplitString)
        FilePut(1, SplitByte, TGIOffset)
        TGIOffset = TGIOffset + 1

        SplitString = lstInstance2.Items.Item(CurrPos) 'TGI
        SplitString = VB.Right(SplitString, 4)
        SplitString = VB.Left(SplitString, 2)
        SplitByte = CByte("&H" & SplitString)
        FilePut(1, SplitByte, TGIOffset)
        TGIOffset = TGIOffset + 1

        SplitString = lstInstance2.Items.Item(CurrPos) 'TGI
        SplitString = VB.Right(SplitString, 2)
        SplitByte = CByte("&H" & SplitString)
        FilePut(1, SplitByte, TGIOffset)
        TGIOffset = TGIOffset + 1

        ' The size string from Fill is split the same way, so the entry ends with its four bytes,
        ' leftmost digits first.
        SplitString = SizeStr
        SplitString = VB.Left(SplitString, 2)
        SplitByte = CByte("&H" & SplitString)
        FilePut(1, SplitByte, TGIOffset)
        TGIOffset = TGIOffset + 1

        SplitString = SizeStr
        SplitString = VB.Left(SplitString, 4)
        SplitString = VB.Right(SplitString, 2)
        SplitByte = CByte("&H" & SplitString)
        FilePut(1, SplitByte, TGIOffset)
        TGIOffset = TGIOffset + 1

        SplitString = SizeStr
        SplitString = VB.Right(SplitString, 4)
        SplitString = VB.Left(SplitString, 2)
        SplitByte = CByte("&H" & SplitString)
        FilePut(1, SplitByte, TGIOffset)
        TGIOffset = TGIOffset + 1

        SplitString = SizeStr
        SplitString = VB.Right(SplitString, 2)
        SplitByte = CByte("&H" & SplitString)
        FilePut(1, SplitByte, TGIOffset)
        TGIOffset = TGIOffset + 1

        FileClose(1)
        ' The file is added to the list only when an entry is written at the start, so repeated
        ' appends with Action 1 add no duplicate list items.
        If Action <> 1 Then
            lstDatFileNames.Items.Add("CompressionIndex.dat")
        End If
    End Sub
    ''' <summary>
    ''' Recomputes every item of lstOffset as a running total: the first resource starts at 96 and
    ''' each next one starts where the previous one ends, using the size in lstSize at the same
    ''' index. Example: sizes 10 and 20 hex give offsets 60 and 70 hex, and the total reaches 90 hex
    ''' after them.
    ''' </summary>
    Public Sub UpdateOffsets()
        Dim CurrPos As Long
        Dim TotalSize As Long

        CurrPos = 0
        TotalSize = lstOffset.Items.Count
        Dim Offset As Long

        Offset = 96
        Do Until CurrPos = TotalSize
            Dim MyStr As String

            'Write Offset to list
            MyStr = Hex(Offset)
            ' Fill leaves its result in TempStr, so the offset is stored in the list before the
            ' size goes through Fill, which overwrites TempStr.
            Call Fill(MyStr, 3)
            lstOffset.Items.Item(CurrPos) = TempStr

            Call Fill(lstSize.Items.Item(CurrPos), 3)

            'Calculate offset for next TGI
            Offset = Offset + CDbl("&H" & TempStr)
            CurrPos = CurrPos + 1
        Loop
    End Sub
    ''' <summary>
    ''' Keeps in lstRecursive only the packages that contain at least one resource of type 25E9A8CC
    ''' or 7EDBCA4D. FindResource is called with each package's full path under DirListBox1.Path,
    ''' and lstResources is then searched for either type.
    ''' </summary>
    Public Sub SortList()
        Dim CurrPos As Long = 0, x As Long

        Do
CheckStart:
            ' A removal leaves CurrPos unchanged because the next package slides into that index;
            ' the loop ends when CurrPos reaches the shrinking count.
            If CurrPos <> lstRecursive.Items.Count Then
                FindResource(DirListBox1.Path + "\" + lstRecursive.Items.Item(CurrPos))
                x = lstResources.Items.Count
                ' The loop runs one step past the last resource: reaching nCount = x means no type
                ' matched, so the package is dropped. An empty lstResources gives x = 0 and
                ' removes the package at once.
                For nCount As Long = 0 To x
                    If nCount = x Then
                        lstRecursive.Items.RemoveAt(CurrPos)
                        GoTo CheckStart
                    ElseIf lstResources.Items.Item(nCount) = "25E9A8CC" Then
                        CurrPos += 1
                        GoTo CheckStart
                    ElseIf lstResources.Items.Item(nCount) = "7EDBCA4D" Then
                        CurrPos += 1
                        GoTo CheckStart
                    End If
                Next
            Else
                Exit Do
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Calls DumpResourceData for each resource in lstResources whose type equals 7EDBCA4D, passing
    ''' the offset and size from lstOffset and lstSize at the same index. The three lists must stay
    ''' in step, because the index found in lstResources is used directly to read the other two.
    ''' </summary>
    Public Sub HandleXFLR(ByVal PackagePath As String)
        Const TGI As String = "7EDBCA4D"

        Dim x1 As Integer, x2 As Integer
        Dim MyOffset As Long, ResourceNumber As Long, MySize As Long

        x2 = lstResources.Items.Count

        x1 = 0
        Do Until x1 = x2

            If TGI = lstResources.Items.Item(x1) Then
                MyOffset = lstOffset.Items.Item(x1)
                MySize = lstSize.Items.Item(x1)
                ' DumpResourceData receives the 1-based position of the resource.
                ResourceNumber = x1 + 1
                DumpResourceData(PackagePath, MyOffset, ResourceNumber, MySize, TGI)

                ' Both branches advance by one, so every matching resource in the package is
                ' dumped, not only the first.
                x1 = x1 + 1
            Else
                x1 = x1 + 1
            End If
        Loop

    End Sub

End Class
