' Reads the index of a binary package into six list boxes, copies single resources out of the
' package into .dat files next to the application, and on save walks those .dat files to work out
' each resource's new size and running offset before calling the header, index and combine
' routines. FindResource reads three header fields and then every index entry. DumpResourceData
' copies one resource's bytes, given its offset and size, into a file whose name carries the
' resource type and its 1-based number. cmdSaveWTF_Click parses that number back out of each name
' in lstDatFileNames to find which list row to update. FindResource and DumpResourceData both use
' file number 1, so it must be closed before the other routine opens it.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns one shared form, creating a new one on first use and again whenever the stored one
    ''' has been disposed.
    ''' </summary>
    Public Shared Property DefInstance() As frmMain
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                ' The flag is raised only while the constructor runs and is lowered as soon as it
                ' returns.
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmMain()
                m_InitializingDefInstance = False
            End If
            ' Assigning to the property name sets the Get's return value.
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmMain)
            m_vb6FormDefInstance = Value
        End Set
    End Property
	
	''' <summary>
	''' Deletes every .dat file in AppPath, which is where DumpResourceData and the save routine put
	''' their files, then closes the form and ends the whole process with End.
	''' </summary>
	Private Sub cmdExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExit.Click
        Dim FoundFile As String
        ' Dir with a pattern starts a new search, and each later Dir() call with no argument
        ' returns the next match. The loop stops when Dir returns an empty string.
        FoundFile = Dir(AppPath & "\*.dat")
		Do Until FoundFile = vbNullString
			Kill(AppPath & "\" & FoundFile)
            FoundFile = Dir()
        Loop 
        Me.Close()
        End
	End Sub
	
	''' <summary>
	''' Reads the package index into parallel lists, so that row n of each list describes the same
	''' entry. lstInstance2 is the exception: it gets a row only when entries are 24 bytes long. If
	''' the file is exactly 96 bytes long, the lists stay cleared. On any error the lists are
	''' cleared again, so no partial index is left on screen.
	''' </summary>
	Public Function FindResource(ByVal PackagePath As String)

        On Error GoTo ErrHandler

        ' Every list is emptied first, so results from an earlier package never mix with this one.
        lstResources.Items.Clear()
        lstInstance.Items.Clear()
        lstInstance2.Items.Clear()
        lstOffset.Items.Clear()
        lstSize.Items.Clear()
        lstGroups.Items.Clear()
        ' FileGet positions on this file number are 1-based. Each header field is read as four
        ' bytes, starting from the highest position, so the byte at the highest position becomes
        ' the most significant. For example, the bytes 10 02 00 00 at positions 41 to 44 give
        ' "&H00000210", which is 528.
        FileOpen(1, PackagePath, OpenMode.Binary, OpenAccess.Read, OpenShare.LockReadWrite)
        Dim FileBin1 As Byte
        Dim FileBin2 As Byte
        Dim FileBin3 As Byte
        Dim FileBin4 As Byte
        Dim Resource As String
        ' A package exactly 96 bytes long is skipped. 96 is also the starting data offset in
        ' cmdSaveWTF_Click.
        If (FileLen(PackagePath) <> 96) Then
            '*************************************INDEXOFFSET********************************
            FileGet(1, FileBin1, 44)
            FileGet(1, FileBin2, 43)
            FileGet(1, FileBin3, 42)
            FileGet(1, FileBin4, 41)
            Dim band1 As String
            band1 = Hex(FileBin1)
            Dim band2 As String
            band2 = Hex(FileBin2)
            Dim band3 As String
            band3 = Hex(FileBin3)
            Dim band4 As String
            band4 = Hex(FileBin4)
            ' Hex drops leading zeros, so every byte is padded to two digits before the bytes are
            ' joined. Without this, 0x05 followed by 0x10 would read as "510" instead of "0510".
            ' The "0" branch and the Len = 1 branch give the same result for zero.
            If band1 = "0" Then
                band1 = "00"
            ElseIf Len(band1) = 1 Then
                band1 = "0" & band1
            End If
            If band2 = "0" Then
                band2 = "00"
            ElseIf Len(band2) = 1 Then
                band2 = "0" & band2
            End If
            If band3 = "0" Then
                band3 = "00"
            ElseIf Len(band3) = 1 Then
                band3 = "0" & band3
            End If
            If band4 = "0" Then
                band4 = "00"
            ElseIf Len(band4) = 1 Then
                band4 = "0" & band4
            End If
            Dim IndexOffset As Long
            ' With Option Strict Off, the "&H" string is converted to a Long when it is assigned.
            IndexOffset = "&H" & band1 & band2 & band3 & band4


            '*******************************RESOURCECOUNT****************************************
            FileGet(1, FileBin1, 40)
            FileGet(1, FileBin2, 39)
            FileGet(1, FileBin3, 38)
            FileGet(1, FileBin4, 37)
            band1 = Hex(FileBin1)
            band2 = Hex(FileBin2)
            band3 = Hex(FileBin3)
            band4 = Hex(FileBin4)
            If band1 = "0" Then
                band1 = "00"
            ElseIf Len(band1) = 1 Then
                band1 = "0" & band1
            End If
            If band2 = "0" Then
                band2 = "00"
            ElseIf Len(band2) = 1 Then
                band2 = "0" & band2
            End If
            If band3 = "0" Then
                band3 = "00"
            ElseIf Len(band3) = 1 Then
                band3 = "0" & band3
            End If
            If band4 = "0" Then
                band4 = "00"
            ElseIf Len(band4) = 1 Then
                band4 = "0" & band4
            End If
            Dim ResourceCount As Long
            ' The resource count is also written to txtResourceCount, and cmdSaveWTF_Click later
            ' reads its bound from there.
            ResourceCount = "&H" & band1 & band2 & band3 & band4
            txtResourceCount.Text = ResourceCount

            '***************************************SIZEOFTHEINDEX*************************************************
            FileGet(1, FileBin1, 48)
            FileGet(1, FileBin2, 47)
            FileGet(1, FileBin3, 46)
            FileGet(1, FileBin4, 45)
            band1 = Hex(FileBin1)
            band2 = Hex(FileBin2)
            band3 = Hex(FileBin3)
            band4 = Hex(FileBin4)
            If band1 = "0" Then
                band1 = "00"
            ElseIf Len(band1) = 1 Then
                band1 = "0" & band1
            End If
            If band2 = "0" Then
                band2 = "00"
            ElseIf Len(band2) = 1 Then
                band2 = "0" & band2
            End If
            If band3 = "0" Then
                band3 = "00"
            ElseIf Len(band3) = 1 Then
                band3 = "0" & band3
            End If
            If band4 = "0" Then
                band4 = "00"
            ElseIf Len(band4) = 1 Then
                band4 = "0" & band4
            End If
            Dim SizeOfTheIndex As Long
            ' The index size is divided by the resource count further down to get the length of
            ' each entry.
            SizeOfTheIndex = "&H" & band1 & band2 & band3 & band4
            txtIndexSize.Text = SizeOfTheIndex


            ' *************************************************START LOOPING******************************************************************************
            Dim Byte1Pos4 As Long
            ' IndexOffset counts from zero, so adding 1 turns it into FileGet's 1-based position.
            ' The four positions always move together in steps of 4.
            Byte1Pos4 = IndexOffset + 1
            Dim Byte2Pos4 As Long
            Byte2Pos4 = IndexOffset + 2
            Dim Byte3Pos4 As Long
            Byte3Pos4 = IndexOffset + 3
            Dim Byte4Pos4 As Long
            Byte4Pos4 = IndexOffset + 4
            ' Each pass reads one index entry as a run of 4-byte fields, in this order: type,
            ' group, instance, an optional second instance, offset, size.
            Do
                FileGet(1, FileBin1, Byte1Pos4)
                FileGet(1, FileBin2, Byte2Pos4)
                FileGet(1, FileBin3, Byte3Pos4)
                FileGet(1, FileBin4, Byte4Pos4)
                band1 = Hex(FileBin1)
                band2 = Hex(FileBin2)
                band3 = Hex(FileBin3)
                band4 = Hex(FileBin4)
                If band1 = "0" Then
                    band1 = "00"
                ElseIf Len(band1) = 1 Then
                    band1 = "0" & band1
                End If
                If band2 = "0" Then
                    band2 = "00"
                ElseIf Len(band2) = 1 Then
                    band2 = "0" & band2
                End If
                If band3 = "0" Then
                    band3 = "00"
                ElseIf Len(band3) = 1 Then
                    band3 = "0" & band3
                End If
                If band4 = "0" Then
                    band4 = "00"
                ElseIf Len(band4) = 1 Then
                    band4 = "0" & band4
                End If
                ' The type is kept as text in file byte order, not reversed. lstResources is
                ' compared as text later, for example against "EF1E6BE8".
                Resource = band1 & band2 & band3 & band4
                lstResources.Items.Add(Resource)

                Byte1Pos4 = Byte1Pos4 + 4
                Byte2Pos4 = Byte2Pos4 + 4
                Byte3Pos4 = Byte3Pos4 + 4
                Byte4Pos4 = Byte4Pos4 + 4

                FileGet(1, FileBin1, Byte1Pos4)
                FileGet(1, FileBin2, Byte2Pos4)
                FileGet(1, FileBin3, Byte3Pos4)
                FileGet(1, FileBin4, Byte4Pos4)
                band1 = Hex(FileBin1)
                band2 = Hex(FileBin2)
                band3 = Hex(FileBin3)
                band4 = Hex(FileBin4)
                If band1 = "0" Then
                    band1 = "00"
                ElseIf Len(band1) = 1 Then
                    band1 = "0" & band1
                End If
                If band2 = "0" Then
                    band2 = "00"
                ElseIf Len(band2) = 1 Then
                    band2 = "0" & band2
                End If
                If band3 = "0" Then
                    band3 = "00"
                ElseIf Len(band3) = 1 Then
                    band3 = "0" & band3
                End If
                If band4 = "0" Then
                    band4 = "00"
                ElseIf Len(band4) = 1 Then
                    band4 = "0" & band4
                End If
                Resource = band1 & band2 & band3 & band4
                ' The group field also stays in file byte order as hex text.
                lstGroups.Items.Add(Resource)
                Byte1Pos4 = Byte1Pos4 + 4
                Byte2Pos4 = Byte2Pos4 + 4
                Byte3Pos4 = Byte3Pos4 + 4
                Byte4Pos4 = Byte4Pos4 + 4

                FileGet(1, FileBin1, Byte1Pos4)
                FileGet(1, FileBin2, Byte2Pos4)
                FileGet(1, FileBin3, Byte3Pos4)
                FileGet(1, FileBin4, Byte4Pos4)
                band1 = Hex(FileBin1)
                band2 = Hex(FileBin2)
                band3 = Hex(FileBin3)
                band4 = Hex(FileBin4)
                If band1 = "0" Then
                    band1 = "00"
                ElseIf Len(band1) = 1 Then
                    band1 = "0" & band1
                End If
                If band2 = "0" Then
                    band2 = "00"
                ElseIf Len(band2) = 1 Then
                    band2 = "0" & band2
                End If
                If band3 = "0" Then
                    band3 = "00"
                ElseIf Len(band3) = 1 Then
                    band3 = "0" & band3
                End If
                If band4 = "0" Then
                    band4 = "00"
                ElseIf Len(band4) = 1 Then
                    band4 = "0" & band4
                End If
                Resource = band1 & band2 & band3 & band4
                lstInstance.Items.Add(Resource)

                ' When the index size divided by the count is 24, each entry has six fields. For
                ' example, 480 / 20 = 24. Any other quotient means five fields (20 bytes), and the
                ' second instance is not read.
                If (SizeOfTheIndex / ResourceCount) = 24 Then
                    Byte1Pos4 = Byte1Pos4 + 4
                    Byte2Pos4 = Byte2Pos4 + 4
                    Byte3Pos4 = Byte3Pos4 + 4
                    Byte4Pos4 = Byte4Pos4 + 4

                    FileGet(1, FileBin1, Byte1Pos4)
                    FileGet(1, FileBin2, Byte2Pos4)
                    FileGet(1, FileBin3, Byte3Pos4)
                    FileGet(1, FileBin4, Byte4Pos4)
                    band1 = Hex(FileBin1)
                    band2 = Hex(FileBin2)
                    band3 = Hex(FileBin3)
                    band4 = Hex(FileBin4)
                    If band1 = "0" Then
                        band1 = "00"
                    ElseIf Len(band1) = 1 Then
                        band1 = "0" & band1
                    End If
                    If band2 = "0" Then
                        band2 = "00"
                    ElseIf Len(band2) = 1 Then
                        band2 = "0" & band2
                    End If
                    If band3 = "0" Then
                        band3 = "00"
                    ElseIf Len(band3) = 1 Then
                        band3 = "0" & band3
                    End If
                    If band4 = "0" Then
                        band4 = "00"
                    ElseIf Len(band4) = 1 Then
                        band4 = "0" & band4
                    End If
                    Resource = band1 & band2 & band3 & band4
                    lstInstance2.Items.Add(Resource)

                Else

                End If

                Byte1Pos4 = Byte1Pos4 + 4
                Byte2Pos4 = Byte2Pos4 + 4
                Byte3Pos4 = Byte3Pos4 + 4
                Byte4Pos4 = Byte4Pos4 + 4

                FileGet(1, FileBin1, Byte1Pos4)
                FileGet(1, FileBin2, Byte2Pos4)
                FileGet(1, FileBin3, Byte3Pos4)
                FileGet(1, FileBin4, Byte4Pos4)
                band1 = Hex(FileBin1)
                band2 = Hex(FileBin2)
                band3 = Hex(FileBin3)
                band4 = Hex(FileBin4)
                If band1 = "0" Then
                    band1 = "00"
                ElseIf Len(band1) = 1 Then
                    band1 = "0" & band1
                End If
                If band2 = "0" Then
                    band2 = "00"
                ElseIf Len(band2) = 1 Then
                    band2 = "0" & band2
                End If
                If band3 = "0" Then
                    band3 = "00"
                ElseIf Len(band3) = 1 Then
                    band3 = "0" & band3
                End If
                If band4 = "0" Then
                    band4 = "00"
                ElseIf Len(band4) = 1 Then
                    band4 = "0" & band4
                End If
                Dim OffSetOfDATA As Long
                ' Unlike the text fields, the offset is put together from the highest position
                ' down. This reads it as a little-endian number: bytes 60 00 00 00 give
                ' "&H00000060", which is 96.
                OffSetOfDATA = "&H" & band4 & band3 & band2 & band1

                lstOffset.Items.Add(OffSetOfDATA)
                Byte1Pos4 = Byte1Pos4 + 4
                Byte2Pos4 = Byte2Pos4 + 4
                Byte3Pos4 = Byte3Pos4 + 4
                Byte4Pos4 = Byte4Pos4 + 4

                FileGet(1, FileBin1, Byte1Pos4)
                FileGet(1, FileBin2, Byte2Pos4)
                FileGet(1, FileBin3, Byte3Pos4)
                FileGet(1, FileBin4, Byte4Pos4)
                band1 = Hex(FileBin1)
                band2 = Hex(FileBin2)
                band3 = Hex(FileBin3)
                band4 = Hex(FileBin4)
                If band1 = "0" Then
                    band1 = "00"
                ElseIf Len(band1) = 1 Then
                    band1 = "0" & band1
                End If
                If band2 = "0" Then
                    band2 = "00"
                ElseIf Len(band2) = 1 Then
                    band2 = "0" & band2
                End If
                If band3 = "0" Then
                    band3 = "00"
                ElseIf Len(band3) = 1 Then
                    band3 = "0" & band3
                End If
                If band4 = "0" Then
                    band4 = "00"
                ElseIf Len(band4) = 1 Then
                    band4 = "0" & band4
                End If
                Dim SizeOfDATA As Long
                ' The size is read the same way as the offset, so lstOffset and lstSize hold
                ' numbers while the other lists hold hex text.
                SizeOfDATA = "&H" & band4 & band3 & band2 & band1
                lstSize.Items.Add(SizeOfDATA)
                ' The count is checked only after a whole entry has been added, so at least one
                ' entry is always read.
                If lstResources.Items.Count() = ResourceCount Then
                    Exit Do
                Else
                End If
                Byte1Pos4 = Byte1Pos4 + 4
                Byte2Pos4 = Byte2Pos4 + 4
                Byte3Pos4 = Byte3Pos4 + 4
                Byte4Pos4 = Byte4Pos4 + 4
            Loop
        Else
        End If
' Both the normal exit and the error path come through here to close file number 1.
CLOSEOUT:
        FileClose(1)
        Exit Function
ErrHandler:
        ' After an error, every list is cleared so none of them keeps half an index.
        FileClose(1)
        lstResources.Items.Clear()
        lstInstance.Items.Clear()
        lstInstance2.Items.Clear()
        lstOffset.Items.Clear()
        lstSize.Items.Clear()
        lstGroups.Items.Clear()
        GoTo CLOSEOUT
    End Function
    ''' <summary>
    ''' Copies ResourceSize bytes, one at a time, starting at the zero-based ResourceOffset in the
    ''' package. They go to AppPath, into a file named from ResourceType, "ResourceData" and
    ''' ResourceNumber. The save routine looks for that type prefix and parses that number back out
    ''' of the name.
    ''' </summary>
    Public Function DumpResourceData(ByVal PackagePath As String, ByVal ResourceOffset As Integer, ByVal ResourceNumber As Integer, ByVal ResourceSize As Integer, ByVal ResourceType As String)
        FileOpen(1, PackagePath, OpenMode.Binary)
        Dim BytePos As Long
        ' Adding 1 turns the zero-based offset into FileGet's 1-based position. For example,
        ' offset 96 and size 3 read positions 97, 98 and 99 and write them to positions 1, 2 and
        ' 3.
        BytePos = ResourceOffset + 1
        Dim ByteIndex As Integer
        Dim NewByte As Byte
        ByteIndex = 1
        FileOpen(2, AppPath & "\" & ResourceType & "ResourceData" & ResourceNumber & ".dat", OpenMode.Binary)
        Do
            FileGet(1, NewByte, BytePos)
            FilePut(2, NewByte, ByteIndex)
            ' The size check comes after each byte is written, so exactly ResourceSize bytes are
            ' copied when ResourceSize is at least 1.
            If ByteIndex = ResourceSize Then
                FileClose(2)
                Exit Do
            Else
                BytePos = BytePos + 1
                ByteIndex = ByteIndex + 1
            End If
        Loop
        FileClose(1)
    End Function



    ''' <summary>
    ''' Does nothing when no package path is set. Otherwise it runs three passes: one over the
    ''' dumped .dat files, one that builds compression index entries, and one over lstResources. It
    ''' then builds the header and index and combines the files.
    ''' </summary>
    Private Sub cmdSaveWTF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveWTF.Click

        If txtPackagePath.Text = "" Then
        Else
            Dim Offset As Long
            ' Offset is where the next resource will start in the rebuilt package. It begins after
            ' the first 96 bytes and grows by each file's length in list order.
            Offset = 96
            Dim Temp As String
            Dim Temp2 As String
            Dim TotalDatSize As Long
            Dim ResourceIndex As Long
            ' Both passes over lstDatFileNames walk DatFilePos up to DatFileCount after
            ' UpdateVariables() has run.
            UpdateVariables()
            Do
                If DatFilePos = DatFileCount Then
                    Exit Do
                End If
                DatFileString = lstDatFileNames.Items(DatFilePos)
                ' The type strings are matched anywhere in the file name, and the first matching
                ' branch wins. A name that matches none of the five does not move Offset.
                If InStr(DatFileString, "23525453") >= 1 Then
                    '************************************ STR Files (/w  LINE)*****************************************
                    FileCopy(AppPath & "\Templates\WTFSTRHeader.dat", AppPath & "\" & DatFileString)
                    ' The STR header template is copied over the dumped file before
                    ' UpdateSTRResource writes the name, description and price into it.
                    UpdateSTRResource(DatFileString, txtName.Text, txtDesc.Text, txtPrice.Text)
                    ' The number between "ResourceData" and ".dat" is the 1-based resource number
                    ' written by DumpResourceData, e.g. "...ResourceData12.dat" gives 12 and list
                    ' index 11.
                    TempStr = Strings.Mid(DatFileString, InStr(DatFileString, "ResourceData") + 12)
                    TempStr = Strings.Left(TempStr, Len(TempStr) - 4)
                    TempNumb = CLng(TempStr)
                    ' The file's length on disk, taken after any update above, is what moves
                    ' Offset forward.
                    TotalDatSize = FileLen(AppPath & "\" & DatFileString)
                    Temp2 = Hex(TotalDatSize)
                    Fill(Temp2, 3)
                    lstSize.Items.Item(TempNumb - 1) = TempStr
                    Temp = Hex(Offset)
                    Fill(Temp, 3)
                    lstOffset.Items.Item(TempNumb - 1) = TempStr
                    ' Each resource starts where the one before it ended. For example, two files
                    ' of 200 and 40 bytes start at 96 and 296, and Offset ends at 336.
                    Offset = Offset + TotalDatSize
                ElseIf InStr(DatFileString, "25E9A8CC") >= 1 Then
                    '************************************ XOBJ Files (Model) *******************************************
                    UpdateXOBJResource(DatFileString)
                    TempStr = Strings.Mid(DatFileString, InStr(DatFileString, "ResourceData") + 12)
                    TempStr = Strings.Left(TempStr, Len(TempStr) - 4)
                    TempNumb = CLng(TempStr)
                    TotalDatSize = FileLen(AppPath & "\" & DatFileString)
                    Temp2 = Hex(TotalDatSize)
                    Fill(Temp2, 3)
                    lstSize.Items.Item(TempNumb - 1) = TempStr
                    Temp = Hex(Offset)
                    Fill(Temp, 3)
                    lstOffset.Items.Item(TempNumb - 1) = TempStr
                    Offset = Offset + TotalDatSize
                ElseIf InStr(DatFileString, "7EDBCA4D") >= 1 Then
                    UpdateXOBJResource(DatFileString)
                    TempStr = Strings.Mid(DatFileString, InStr(DatFileString, "ResourceData") + 12)
                    TempStr = Strings.Left(TempStr, Len(TempStr) - 4)
                    TempNumb = CLng(TempStr)
                    TotalDatSize = FileLen(AppPath & "\" & DatFileString)
                    Temp2 = Hex(TotalDatSize)
                    Fill(Temp2, 3)
                    lstSize.Items.Item(TempNumb - 1) = TempStr
                    Temp = Hex(Offset)
                    Fill(Temp, 3)
                    lstOffset.Items.Item(TempNumb - 1) = TempStr
                    Offset = Offset + TotalDatSize
                ElseIf InStr(DatFileString, "78695949") >= 1 Then
                    TempStr = Strings.Mid(DatFileString, InStr(DatFileString, "ResourceData") + 12)
                    TempStr = Strings.Left(TempStr, Len(TempStr) - 4)
                    TempNumb = CLng(TempStr)
                    TotalDatSize = FileLen(AppPath & "\" & DatFileString)
                    Temp2 = Hex(TotalDatSize)
                    Fill(Temp2, 3)
                    lstSize.Items.Item(TempNumb - 1) = TempStr
                    Temp = Hex(Offset)
                    Fill(Temp, 3)
                    lstOffset.Items.Item(TempNumb - 1) = TempStr
                    Offset = Offset + TotalDatSize
                    '******************************************DXT *(Textures)******************************************
                ElseIf InStr(DatFileString, "6C274A1C") >= 1 Then
                    TempStr = Strings.Mid(DatFileString, InStr(DatFileString, "ResourceData") + 12)
                    TempStr = Strings.Left(TempStr, Len(TempStr) - 4)
                    TempNumb = CLng(TempStr)
                    TotalDatSize = FileLen(AppPath & "\" & DatFileString)
                    Temp2 = Hex(TotalDatSize)
                    Fill(Temp2, 3)
                    lstSize.Items.Item(TempNumb - 1) = TempStr
                    Temp = Hex(Offset)
                    Fill(Temp, 3)
                    lstOffset.Items.Item(TempNumb - 1) = TempStr
                    Offset = Offset + TotalDatSize
                End If
                DatFilePos = DatFilePos + 1
            Loop

            '**************************CREATE COMPRESSIONINDEX.DAT**********************
            UpdateVariables()
            Dim i As Long
            i = 0
            Do
                ResourceIndex = 0
                If DatFilePos = DatFileCount Then
                    Exit Do
                End If
                DatFileString = lstDatFileNames.Items.Item(DatFilePos)
                ' Here the type must begin the name, not just appear somewhere in it as in the
                ' first pass.
                If Strings.Left(DatFileString, 8) = "6C274A1C" Then
                    TempStr = Strings.Mid(DatFileString, InStr(DatFileString, "ResourceData") + 12)
                    TempStr = Strings.Left(TempStr, Len(TempStr) - 4)
                    TempNumb = CLng(TempStr)
                    ' Receives the zero-based list row of the resource and a counter i. The
                    ' counter runs 0, 1, 2 and so on, counting only the matching files.
                    MakeWTFCompressionIndex(TempNumb - 1, DatFileString, i)
                    i = i + 1
                End If
                DatFilePos = DatFilePos + 1
            Loop


            ' ResourceIndex is 0 here because it was reset at the start of each pass of the loop
            ' above. The scan stops at the first "EF1E6BE8" entry or at the count shown in
            ' txtResourceCount.
            Do
                If ResourceIndex = CDbl(txtResourceCount.Text) Then
                    Exit Do
                ElseIf lstResources.Items.Item(ResourceIndex) = "EF1E6BE8" Then
                    ' Only the first matching entry is updated, and it takes the length of
                    ' CompressionIndex.dat, which is added to the running offset.
                    TotalDatSize = FileLen(AppPath & "\" & "CompressionIndex.dat")
                    Temp2 = Hex(TotalDatSize)
                    Fill(Temp2, 3)
                    lstSize.Items.Item(ResourceIndex) = TempStr
                    Temp = Hex(Offset)
                    Fill(Temp, 3)
                    lstOffset.Items.Item(ResourceIndex) = TempStr
                    Offset = Offset + TotalDatSize
                    Exit Do
                Else
                    ResourceIndex = ResourceIndex + 1
                End If
            Loop

            '***********************************HEADER*************************************************************************
            MakeHeader(Offset, lstDatFileNames.Items.Count(), lstDatFileNames.Items.Count() * 24)
            ' Offsets are updated, the index is written and the files are combined in this order,
            ' all after the header has been made.
            UpdateOffsets()
            MakeIndex()
            CombineWTFDats()
            MsgBox(Language.SaveSuccess, MsgBoxStyle.Information, "Success!")
            ' After the success message, the last name is removed from lstDatFileNames.
            lstDatFileNames.Items.RemoveAt(lstDatFileNames.Items.Count - 1)
        End If
    End Sub
End Class
