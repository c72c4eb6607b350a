' Builds a package file in the program folder from hex strings kept in the form's list boxes, and
' saves and loads the form's options. Reverse and Fill turn an eight-digit hex string into
' byte-swapped form, then either store it in lstInstance, lstSize, lstOffset or TempStr, or write
' it to the file open as number 1. MakeIndex later writes those list strings, pair by pair, into
' Index.dat, while MakeHeader patches three little-endian 32-bit fields into a copy of a header
' template. CombineWTFDats then joins Header.dat, the matching resource data files and Index.dat,
' so both builders must run before it. MakeHeader, MakeIndex and CombineWTFDats each open file
' number 1 and close it before returning, so they must be called one after another, never nested.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.IO
Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Reverses the order of the four two-digit pairs in an eight-digit hex string, so "12345678"
	''' becomes "78563412". Action 1, 2 and 3 add the result to lstInstance, lstSize and lstOffset,
	''' and 5 stores it in TempStr. Action 4 writes the four bytes at Position and the next three
	''' positions of file number 1, which the caller must already have open. Any other Action does
	''' nothing, and no value is returned. The input should be exactly eight digits, since a shorter
	''' one yields overlapping pairs, for example "1234" gives "34123412".
	''' </summary>
	Function Reverse(ByVal Convertee As String, ByVal Action As Long, Optional ByVal Position As Long = -1) As Object
		Dim Temp As String
		Temp = VB.Right(Convertee, 2)
		Dim Byte1 As Byte
		Dim Value As String
		Value = VB.Left(VB.Right(Convertee, 4), 2)
		Temp = Temp & Value
		Value = VB.Left(Convertee, 4)
		Value = VB.Right(Value, 2)
		Temp = Temp & Value
		Value = VB.Left(Convertee, 2)
		Temp = Temp & Value
		
		If Action = 1 Then
			lstInstance.Items.Add(Temp)
		ElseIf Action = 2 Then 
			lstSize.Items.Add(Temp)
		ElseIf Action = 3 Then 
			lstOffset.Items.Add(Temp)
		ElseIf Action = 4 Then 
			Value = VB.Right(Convertee, 2)
			' The "&H" prefix makes CByte read the pair as hex, so "7F" gives 127, and a pair that
			' is not hex raises an error.
			Byte1 = CByte("&H" & Value)
			FilePut(1, Byte1, Position)
			' Position is passed by value, so these increments move the write position only inside
			' this call and the caller's variable is left unchanged.
			Position = Position + 1
			Value = VB.Left(VB.Right(Convertee, 4), 2)
			Byte1 = CByte("&H" & Value)
			FilePut(1, Byte1, Position)
			Position = Position + 1
			Value = VB.Left(Convertee, 4)
			Value = VB.Right(Value, 2)
			Byte1 = CByte("&H" & Value)
			FilePut(1, Byte1, Position)
			Position = Position + 1
			Value = VB.Left(Convertee, 2)
			Byte1 = CByte("&H" & Value)
			FilePut(1, Byte1, Position)
			Position = Position + 1
		ElseIf Action = 5 Then 
			TempStr = Temp
		End If
	End Function
	
	''' <summary>
	''' Left-pads a hex string with zeros to eight digits, so "1A" becomes "0000001A", then hands it
	''' to Reverse. Action 1 files it in lstSize, 2 in lstOffset and 3 in TempStr, so these codes
	''' differ from Reverse's own. An empty string, or one of eight or more digits, is passed on
	''' unchanged, and any other Action only pads.
	''' </summary>
	Function Fill(ByVal Filler As String, ByVal Action As Long) As Object
		If VB.Len(Filler) = 1 Then
			Filler = "0000000" & Filler
		ElseIf VB.Len(Filler) = 2 Then 
			Filler = "000000" & Filler
		ElseIf VB.Len(Filler) = 3 Then 
			Filler = "00000" & Filler
		ElseIf VB.Len(Filler) = 4 Then 
			Filler = "0000" & Filler
		ElseIf VB.Len(Filler) = 5 Then 
			Filler = "000" & Filler
		ElseIf VB.Len(Filler) = 6 Then 
			Filler = "00" & Filler
		ElseIf VB.Len(Filler) = 7 Then 
			Filler = "0" & Filler
		End If
		
		If Action = 1 Then
			Reverse(Filler, 2)
		ElseIf Action = 2 Then 
			Reverse(Filler, 3)
		ElseIf Action = 3 Then 
			Reverse(Filler, 5)
		End If
	End Function
	
	''' <summary>
	''' Copies the header template over Header.dat and writes three 32-bit values into it, least
	''' significant byte first. Number goes to bytes 37 to 40, Offset to 41 to 44 and Size to 45 to
	''' 48, counting from 1 as FilePut does. All other bytes stay as they are in the template. Each
	''' argument is a numeric string that Hex converts under Option Strict Off, and it must fit in
	''' eight hex digits.
	''' </summary>
	Function MakeHeader(ByVal Offset As String, ByVal Number As String, ByVal Size As String) As Object
		FileCopy(AppPath & "\Templates\WTFHeader.dat", AppPath & "\Header.dat")
		
		FileOpen(1, AppPath & "\Header.dat", OpenMode.Binary)
		
		Dim Temp As String
		' Offset 4096 gives Hex "1000", which is padded to "00001000", so the bytes 00, 10, 00 and
		' 00 go to positions 41, 42, 43 and 44.
		Temp = Hex(Offset)
		
		If VB.Len(Temp) = 1 Then
			Temp = "0000000" & Temp
		ElseIf VB.Len(Temp) = 2 Then 
			Temp = "000000" & Temp
		ElseIf VB.Len(Temp) = 3 Then 
			Temp = "00000" & Temp
		ElseIf VB.Len(Temp) = 4 Then 
			Temp = "0000" & Temp
		ElseIf VB.Len(Temp) = 5 Then 
			Temp = "000" & Temp
		ElseIf VB.Len(Temp) = 6 Then 
			Temp = "00" & Temp
		ElseIf VB.Len(Temp) = 7 Then 
			Temp = "0" & Temp
		End If
		
		Dim Value As String
		' Pairs are taken from the right, so the lowest byte lands at the lowest position.
		Value = VB.Right(Temp, 2)
		Dim Byte1 As Byte
		Byte1 = CByte("&H" & Value)
		FilePut(1, Byte1, 41)
		Value = VB.Left(VB.Right(Temp, 4), 2)
		Byte1 = CByte("&H" & Value)
		FilePut(1, Byte1, 42)
		Value = VB.Left(Temp, 4)
		Value = VB.Right(Value, 2)
		Byte1 = CByte("&H" & Value)
		FilePut(1, Byte1, 43)
		Value = VB.Left(Temp, 2)
		Byte1 = CByte("&H" & Value)
		FilePut(1, Byte1, 44)
		
		Temp = Hex(Number)
		
		If VB.Len(Temp) = 1 Then
			Temp = "0000000" & Temp
		ElseIf VB.Len(Temp) = 2 Then 
			Temp = "000000" & Temp
		ElseIf VB.Len(Temp) = 3 Then 
			Temp = "00000" & Temp
		ElseIf VB.Len(Temp) = 4 Then 
			Temp = "0000" & Temp
		ElseIf VB.Len(Temp) = 5 Then 
			Temp = "000" & Temp
		ElseIf VB.Len(Temp) = 6 Then 
			Temp = "00" & Temp
		ElseIf VB.Len(Temp) = 7 Then 
			Temp = "0" & Temp
		End If
		
		Value = VB.Right(Temp, 2)
		Byte1 = CByte("&H" & Value)
		FilePut(1, Byte1, 37)
		Value = VB.Left(VB.Right(Temp, 4), 2)
		Byte1 = CByte("&H" & Value)
		FilePut(1, Byte1, 38)
		Value = VB.Left(Temp, 4)
		Value = VB.Right(Value, 2)
		Byte1 = CByte("&H" & Value)
		FilePut(1, Byte1, 39)
		Value = VB.Left(Temp, 2)
		Byte1 = CByte("&H" & Value)
		FilePut(1, Byte1, 40)
		
		Temp = Hex(Size)
		
		If VB.Len(Temp) = 1 Then
			Temp = "0000000" & Temp
		ElseIf VB.Len(Temp) = 2 Then 
			Temp = "000000" & Temp
		ElseIf VB.Len(Temp) = 3 Then 
			Temp = "00000" & Temp
		ElseIf VB.Len(Temp) = 4 Then 
			Temp = "0000" & Temp
		ElseIf VB.Len(Temp) = 5 Then 
			Temp = "000" & Temp
		ElseIf VB.Len(Temp) = 6 Then 
			Temp = "00" & Temp
		ElseIf VB.Len(Temp) = 7 Then 
			Temp = "0" & Temp
		End If
		
		Value = VB.Right(Temp, 2)
		Byte1 = CByte("&H" & Value)
		FilePut(1, Byte1, 45)
		Value = VB.Left(VB.Right(Temp, 4), 2)
		Byte1 = CByte("&H" & Value)
		FilePut(1, Byte1, 46)
		Value = VB.Left(Temp, 4)
		Value = VB.Right(Value, 2)
		Byte1 = CByte("&H" & Value)
		FilePut(1, Byte1, 47)
		Value = VB.Left(Temp, 2)
		Byte1 = CByte("&H" & Value)
		FilePut(1, Byte1, 48)
		
		
		' Closing here frees file number 1 for MakeIndex and CombineWTFDats.
		FileClose(1)
	End Function
	
	''' <summary>
	''' Writes one 24-byte record into Index.dat for each entry of lstResources. Each record holds
	''' four bytes each from lstResources, lstGroups, lstInstance, lstInstance2, lstOffset and
	''' lstSize at the same list position, so record k, counted from zero, begins at byte 24k + 1.
	''' Bytes go out in the order the pairs appear in each string. Strings that Reverse stored are
	''' therefore already byte-swapped, while the others are written as shown. Every list must hold
	''' at least as many items as lstResources.
	''' </summary>
	Function MakeIndex() As Object
		FileOpen(1, AppPath & "\Index.dat", OpenMode.Binary)
		
		Dim Total As Long
		Total = lstResources.Items.Count
		
		
		Dim Lp As Long
		Lp = 0
		
		Dim Position As Long
		Position = 1
		
		
		Dim Value As String
		Dim Byte1 As Byte
		
		' With no resources the loop is skipped and nothing is written.
		Do Until Lp = Total
			' Write Resources
			Value = lstResources.Items.Item(CInt(Lp))
			' Pairs are read left to right as characters 1-2, 3-4, 5-6 and 7-8, so "0A0B0C0D"
			' writes 0A, 0B, 0C and 0D.
			Value = VB.Left(Value, 2)
			Byte1 = CByte("&H" & Value)
			FilePut(1, Byte1, Position)
			Position = Position + 1
			
			Value = lstResources.Items.Item(CInt(Lp))
			Value = VB.Left(Value, 4)
			Value = VB.Right(Value, 2)
			Byte1 = CByte("&H" & Value)
			FilePut(1, Byte1, Position)
			Position = Position + 1
			
			Value = lstResources.Items.Item(CInt(Lp))
			Value = VB.Right(Value, 4)
			Value = VB.Left(Value, 2)
			Byte1 = CByte("&H" & Value)
			FilePut(1, Byte1, Position)
			Position = Position + 1
			
			Value = lstResources.Items.Item(CInt(Lp))
			Value = VB.Right(Value, 2)
			Byte1 = CByte("&H" & Value)
			FilePut(1, Byte1, Position)
			Position = Position + 1
			
			' Write groups
			Value = lstGroups.Items.Item(CInt(Lp))
			Value = VB.Left(Value, 2)
			Byte1 = CByte("&H" & Value)
			FilePut(1, Byte1, Position)
			Position = Position + 1
			
			Value = lstGroups.Items.Item(CInt(Lp))
			Value = VB.Left(Value, 4)
			Value = VB.Right(Value, 2)
			Byte1 = CByte("&H" & Value)
			FilePut(1, Byte1, Position)
			Position = Position + 1
			
			Value = lstGroups.Items.Item(CInt(Lp))
			Value = VB.Right(Value, 4)
			Value = VB.Left(Value, 2)
			Byte1 = CByte("&H" & Value)
			FilePut(1, Byte1, Position)
			Position = Position + 1
			
			Value = lstGroups.Items.Item(CInt(Lp))
			Value = VB.Right(Value, 2)
			Byte1 = CByte("&H" & Value)
			FilePut(1, Byte1, Position)
			Position = Position + 1
			
			' Write instances
			Value = lstInstance.Items.Item(CInt(Lp))
			Value = VB.Left(Value, 2)
			Byte1 = CByte("&H" & Value)
			FilePut(1, Byte1, Position)
			Position = Position + 1
			
			Value = lstInstance.Items.Item(CInt(Lp))
			Value = VB.Left(Value, 4)
			Value = VB.Right(Value, 2)
			Byte1 = CByte("&H" & Value)
			FilePut(1, Byte1, Position)
			Position = Position + 1
			
			Value = lstInstance.Items.Item(CInt(Lp))
			Value = VB.Right(Value, 4)
			Value = VB.Left(Value, 2)
			Byte1 = CByte("&H" & Value)
			FilePut(1, Byte1, Position)
			Position = Position + 1
			
			Value = lstInstance.Items.Item(CInt(Lp))
			Value = VB.Right(Value, 2)
			Byte1 = CByte("&H" & Value)
			FilePut(1, Byte1, Position)
			Position = Position + 1
			
			Value = lstInstance2.Items.Item(CInt(Lp))
			Value = VB.Left(Value, 2)
			Byte1 = CByte("&H" & Value)
			FilePut(1, Byte1, Position)
			Position = Position + 1
			
			Value = lstInstance2.Items.Item(CInt(Lp))
			Value = VB.Left(Value, 4)
			Value = VB.Right(Value, 2)
			Byte1 = CByte("&H" & Value)
			FilePut(1, Byte1, Position)
			Position = Position + 1
			
			Value = lstInstance2.Items.Item(CInt(Lp))
			Value = VB.Right(Value, 4)
			Value = VB.Left(Value, 2)
			Byte1 = CByte("&H" & Value)
			FilePut(1, Byte1, Position)
			Position = Position + 1
			
			Value = lstInstance2.Items.Item(CInt(Lp))
			Value = VB.Right(Value, 2)
			Byte1 = CByte("&H" & Value)
			FilePut(1, Byte1, Position)
			Position = Position + 1
			
			' Write Offsets
			Value = lstOffset.Items.Item(CInt(Lp))
			Value = VB.Left(Value, 2)
			Byte1 = CByte("&H" & Value)
			FilePut(1, Byte1, Position)
			Position = Position + 1
			
			Value = lstOffset.Items.Item(CInt(Lp))
			Value = VB.Left(Value, 4)
			Value = VB.Right(Value, 2)
			Byte1 = CByte("&H" & Value)
			FilePut(1, Byte1, Position)
			Position = Position + 1
			
			Value = lstOffset.Items.Item(CInt(Lp))
			Value = VB.Right(Value, 4)
			Value = VB.Left(Value, 2)
			Byte1 = CByte("&H" & Value)
			FilePut(1, Byte1, Position)
			Position = Position + 1
			
			Value = lstOffset.Items.Item(CInt(Lp))
			Value = VB.Right(Value, 2)
			Byte1 = CByte("&H" & Value)
			FilePut(1, Byte1, Position)
			Position = Position + 1
			
			' Write size
			Value = lstSize.Items.Item(CInt(Lp))
			Value = VB.Left(Value, 2)
			Byte1 = CByte("&H" & Value)
			FilePut(1, Byte1, Position)
			Position = Position + 1
			
			Value = lstSize.Items.Item(CInt(Lp))
			Value = VB.Left(Value, 4)
			Value = VB.Right(Value, 2)
			Byte1 = CByte("&H" & Value)
			FilePut(1, Byte1, Position)
			Position = Position + 1
			
			Value = lstSize.Items.Item(CInt(Lp))
			Value = VB.Right(Value, 4)
			Value = VB.Left(Value, 2)
			Byte1 = CByte("&H" & Value)
			FilePut(1, Byte1, Position)
			Position = Position + 1
			
			Value = lstSize.Items.Item(CInt(Lp))
			Value = VB.Right(Value, 2)
			Byte1 = CByte("&H" & Value)
			FilePut(1, Byte1, Position)
			Position = Position + 1
			
			
			Lp = Lp + 1
		Loop 
		
		
		FileClose(1)
	End Function
	
    ''' <summary>
    ''' Assembles the package at txtPackagePath from Header.dat, then one data file per entry of
    ''' lstResources in list order, then Index.dat. Everything is appended through the running
    ''' WritePos, one byte per step. Header.dat and Index.dat must already exist, so MakeHeader and
    ''' MakeIndex run first.
    ''' </summary>
    Function CombineWTFDats() As Object
        ' A binary open does not shorten an existing file, so deleting the package first keeps
        ' bytes from a longer earlier package from remaining past the new end. A package that is
        ' gone already is simply written anew.
        If File.Exists(txtPackagePath.Text) Then Kill(txtPackagePath.Text)
        FileOpen(1, txtPackagePath.Text, OpenMode.Binary)
        FileOpen(2, AppPath & "\Header.dat", OpenMode.Binary)
		
        Dim ResourceIndex As Long
        Dim DatIndex As Long
        Dim LenOfFile, DatCount As Long
        Dim ReadPos As Long
        Dim WritePos As Long
        Dim DatPath As String
        Dim DatByte As Byte
		
        ' One is added so the loop copies positions 1 through the file length, and an empty file
        ' copies nothing. WritePos keeps the output position across every piece appended below.
        LenOfFile = FileLen(AppPath & "\Header.dat") + 1
        WritePos = 1
        ReadPos = 1
        Do Until LenOfFile = ReadPos
            FileGet(2, DatByte, ReadPos)
            FilePut(1, DatByte, WritePos)
            ReadPos = ReadPos + 1
            WritePos = WritePos + 1
        Loop 
        DatCount = lstDatFileNames.Items.Count
        DatIndex = 0
        ' Channel 2 is closed here so that each data file below can be opened on it in turn.
        FileClose(2)
		
        Dim ResourceCount As Long
        Dim ResourceType As String
        ResourceCount = lstResources.Items.Count
        ResourceIndex = 0
		
        Do Until ResourceIndex = ResourceCount
            ResourceType = lstResources.Items.Item(CInt(ResourceIndex))
            ' Each resource rescans every name from the start of lstDatFileNames.
            DatIndex = 0
			
            Do Until DatIndex = DatCount
                ' A name that contains the resource type but lacks the numbered ending is passed
                ' over, and the scan goes on. When no name qualifies, nothing is copied for that
                ' resource and the next one follows directly.
                If InStr(lstDatFileNames.Items.Item(CInt(DatIndex)), ResourceType) >= 1 Then
                    ' The name must end in "ResourceData", the one-based entry number and ".dat",
                    ' so the third resource looks for a name ending in "ResourceData3.dat", which
                    ' "ResourceData13.dat" does not. Only the first such name is copied.
                    If StrComp(VB.Right(lstDatFileNames.Items.Item(CInt(DatIndex)), Len("ResourceData" & (ResourceIndex + 1) & ".dat")), "ResourceData" & (ResourceIndex + 1) & ".dat") = 0 Then
                        DatPath = AppPath & "\" & lstDatFileNames.Items.Item(CInt(DatIndex))
                        LenOfFile = FileLen(DatPath)
                        LenOfFile = LenOfFile + 1
                        ReadPos = 1
                        FileOpen(2, DatPath, OpenMode.Binary)
                        Do Until LenOfFile = ReadPos
                            FileGet(2, DatByte, ReadPos)
                            FilePut(1, DatByte, WritePos)
                            ReadPos = ReadPos + 1
                            WritePos = WritePos + 1
                        Loop 
                        FileClose(2)
                        Exit Do
                    End If
                    DatIndex = DatIndex + 1
                ElseIf StrComp(ResourceType, "EF1E6BE8") = 0 Then 
                    DatPath = AppPath & "\" & "CompressionIndex.dat"
                    LenOfFile = FileLen(DatPath)
                    LenOfFile = LenOfFile + 1
                    ReadPos = 1
                    FileOpen(2, DatPath, OpenMode.Binary)
                    Do Until LenOfFile = ReadPos
                        FileGet(2, DatByte, ReadPos)
                        FilePut(1, DatByte, WritePos)
                        ReadPos = ReadPos + 1
                        WritePos = WritePos + 1
                    Loop 
                    FileClose(2)
                    Exit Do
                Else
                    DatIndex = DatIndex + 1
                End If
            Loop 
            ResourceIndex = ResourceIndex + 1
			
        Loop 
		
        ' Index.dat goes last, after all resource data.
        DatPath = AppPath & "\Index.dat"
        LenOfFile = FileLen(DatPath)
        LenOfFile = LenOfFile + 1
        FileOpen(2, DatPath, OpenMode.Binary)
        ReadPos = 1
        Do Until LenOfFile = ReadPos
            FileGet(2, DatByte, ReadPos)
            FilePut(1, DatByte, WritePos)
            ReadPos = ReadPos + 1
            WritePos = WritePos + 1
        Loop 
		
        FileClose(1)
        FileClose(2)
		
    End Function
	
	''' <summary>
	''' Only shows the options panel; the settings are saved when it is closed.
	''' </summary>
	Private Sub cmdWTFOptions_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdWTFOptions.Click
		GroupBox1.Visible = True
	End Sub
	
	''' <summary>
	''' Hides the options panel and rewrites Options.txt with three lines, in the order frmMain_Load
	''' reads them: downloads folder, 1 or 0 for chkWarningOff, then the thumbnail folder. Output
	''' mode creates the file, or empties an existing one first.
	''' </summary>
	Private Sub cmdCloseWTFOptions_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCloseWTFOptions.Click
		Dim WarningValue As Integer
		GroupBox1.Visible = False
		FileOpen(1, AppPath & "\Options.txt", OpenMode.Output)
		PrintLine(1, txtDownloadsDir.Text)
		If chkWarningOff.Checked Then
			WarningValue = 1
		Else
			WarningValue = 0
		End If
		' PrintLine writes the integer as text, which frmMain_Load later compares back to 1.
		PrintLine(1, WarningValue)
		PrintLine(1, txtThumbDir.Text)
		FileClose(1)
	End Sub
	
	''' <summary>
	''' Deletes every .img file in the program folder, then loads the three option lines into the
	''' form and points DirListBox1 at the downloads folder.
	''' </summary>
	Private Sub frmMain_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim SrcFile As String
        SrcFile = Dir(AppPath & "\*.img")
        ' Dir with a pattern returns the first match and Dir() with no argument returns each next
        ' one, with an empty string ending the loop.
        Do While SrcFile <> vbNullString
            Kill(AppPath & "\" & SrcFile)
            SrcFile = Dir()
        Loop 

        ' The handler is set only after the deletions, so a failed deletion is not routed to
        ' noFile. From here on, a missing file or fewer than three lines shows the message and
        ' opens the options panel, with Options.txt closed again so that OK can rewrite it.
        On Error GoTo noFile
        FileOpen(1, AppPath & "\Options.txt", OpenMode.Input)
        Dim tempvar As String
        tempvar = LineInput(1)
        txtDownloadsDir.Text = tempvar
        tempvar = LineInput(1)
        ' Under Option Strict Off the line is compared as a number. "1" checks the box, any other
        ' number clears it, and text that is not numeric raises an error that goes to noFile.
        If tempvar = 1 Then
            chkWarningOff.Checked = True
        Else
            chkWarningOff.Checked = False
        End If
        tempvar = LineInput(1)
        txtThumbDir.Text = tempvar
        FileClose(1)
        ' If setting this path raises an error, control goes to noFile with the fields above
        ' already filled.
        DirListBox1.Path = txtDownloadsDir.Text
        Exit Sub
noFile:
        FileClose(1)
        MsgBox(Language.NoConfig, MsgBoxStyle.Critical, Language.GenericError)
        GroupBox1.Visible = True
    End Sub

End Class
