' Loads a selected package for editing and expands its compressed DAT resources. The edit handler
' deletes every .dat in the application folder, then calls FindResource, the Handle… routines,
' DecompressAllDats and AnalyzeWallorFloor in a fixed order before enabling the save, delete and
' rename buttons. Decompress and DecompressTXTR run the same byte-oriented LZ back-reference
' decoder over VB file numbers 1 and 2 (DecompressTXTR also uses 3). FileOpen fails on a number
' that is already open, so nothing else may hold those numbers while they run. DecompressTXTR also
' streams the texture bytes that follow a run of 255 bytes into Image.dds, behind a template
' header, and can show the result as a preview.
Option Strict Off
Option Explicit On
Imports System.IO
Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Starts an edit session for the package selected in lstRecursive, or drops that entry if the
	''' file is no longer on disk.
	''' </summary>
	Private Sub cmdEditWTF_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdEditWTF.Click
		Dim PackagePath As String
		Dim DatName As String
		
		' Reads Items(SelectedIndex), so a list entry must be selected before the button is
		' clicked.
		txtPackagePath.Text = DirListBox1.Path + "\" + lstRecursive.Items(lstRecursive.SelectedIndex)
		PackagePath = txtPackagePath.Text
		If File.Exists(txtPackagePath.Text) Then
			lstDatFileNames.Items.Clear()
			' Dir with a pattern starts the search and Dir() with no argument continues it, so
			' this loop removes every .dat left in the application folder by an earlier package.
			' The Templates subfolder is not matched.
			DatName = Dir(Constants.AppPath & "\*.dat")
			Do While DatName <> vbNullString
				Kill(Constants.AppPath & "\" & DatName)
				DatName = Dir()
			Loop 
			txtPrice.Text = ""
			txtName.Text = ""
			txtDesc.Text = ""
			' Order matters: every handler runs against the package path before DecompressAllDats
			' is called, and AnalyzeWallorFloor runs last, after decompression.
			FindResource(PackagePath)
			HandleTXTR(PackagePath, -1)
			HandleSTRFile(PackagePath)
			HandleMATD(PackagePath, -1)
			HandleXOBJ(PackagePath, -1)
			HandleXFLR(PackagePath)
			DecompressAllDats()
			AnalyzeWallorFloor(1)
			cmdSaveWTF.Enabled = True
			cmdDeleteWTF.Enabled = True
			cmdRenameWTF.Enabled = True
			' The selection is recorded only after a successful load, so these fields always
			' describe the package whose resources are now in the folder.
			FileIndex = lstRecursive.SelectedIndex
			FileName = lstRecursive.Items(lstRecursive.SelectedIndex)
			FilePath = DirListBox1.Path
		Else
			' The listed file has vanished from disk, so its stale entry is removed instead of
			' being loaded.
			lstRecursive.Items.RemoveAt(lstRecursive.SelectedIndex)
		End If
	End Sub
	
	''' <summary>
	''' Expands one DAT from the application folder into "Decompressed" plus its name, and renames
	''' its lstDatFileNames entry at ListIndex to match. Input whose header size differs from the
	''' file length is left alone and produces no output.
	''' </summary>
	Public Sub Decompress(ByVal DatName As String, ByVal ListIndex As Long)
		Dim Byte1, Byte2, Byte3, Byte4, TempByte As Byte
		Dim UncompressedSize, FileLength, CompressedSize, CopyEnd, Offset1, Offset2, Length, Position As Long
		Dim HexByte4, HexByte1, HexByte2, HexByte3 As String
		
		'== Open the DAT file containing the compressed information ==
		FileOpen(1, Constants.AppPath & "\" & DatName, OpenMode.Binary)
		
		' The real on-disk length is compared below with the size stored in the header.
		FileLength = FileLen(Constants.AppPath & "\" & DatName)
		
		'=== Obtain the compressed size (first four bytes) ===
		FileGet(1, Byte1, 1)
		FileGet(1, Byte2, 2)
		FileGet(1, Byte3, 3)
		FileGet(1, Byte4, 4)
		' Hex drops leading zeros (for example 5 gives "5"), so each byte is padded to two digits
		' before the digits are joined.
		HexByte1 = Hex(Byte1)
		HexByte2 = Hex(Byte2)
		HexByte3 = Hex(Byte3)
		HexByte4 = Hex(Byte4)
		If HexByte1 = "0" Then
			HexByte1 = "00"
		ElseIf Len(HexByte1) = 1 Then 
			HexByte1 = "0" & HexByte1
		End If
		If HexByte2 = "0" Then
			HexByte2 = "00"
		ElseIf Len(HexByte2) = 1 Then 
			HexByte2 = "0" & HexByte2
		End If
		If HexByte3 = "0" Then
			HexByte3 = "00"
		ElseIf Len(HexByte3) = 1 Then 
			HexByte3 = "0" & HexByte3
		End If
		If HexByte4 = "0" Then
			HexByte4 = "00"
		ElseIf Len(HexByte4) = 1 Then 
			HexByte4 = "0" & HexByte4
		End If
		' Bytes 1–4 are joined in reverse order, which makes a little-endian 32-bit value: bytes
		' 34 12 00 00 give &H00001234 = 4660.
		CompressedSize = CLng("&H" & HexByte4 & HexByte3 & HexByte2 & HexByte1)
		
		'=== Obtain the uncompressed size ===
		FileGet(1, Byte1, 7)
		FileGet(1, Byte2, 8)
		FileGet(1, Byte3, 9)
		' Bytes 7–9 are joined in file order, which makes a big-endian 24-bit value: 00 10 00
		' gives 4096. Bytes 5 and 6 are not read.
		HexByte1 = Hex(Byte1)
		HexByte2 = Hex(Byte2)
		HexByte3 = Hex(Byte3)
		If HexByte1 = "0" Then
			HexByte1 = "00"
		ElseIf Len(HexByte1) = 1 Then 
			HexByte1 = "0" & HexByte1
		End If
		If HexByte2 = "0" Then
			HexByte2 = "00"
		ElseIf Len(HexByte2) = 1 Then 
			HexByte2 = "0" & HexByte2
		End If
		If HexByte3 = "0" Then
			HexByte3 = "00"
		ElseIf Len(HexByte3) = 1 Then 
			HexByte3 = "0" & HexByte3
		End If
		UncompressedSize = CLng("&H" & HexByte1 & HexByte2 & HexByte3)
		
		'=== Check if file length header is equal to the actual dat size then the file is compressed
		If CompressedSize = FileLength Then
			' Only in this branch does the list entry point at the decompressed file.
			lstDatFileNames.Items.Item(ListIndex) = "Decompressed" & DatName 
			FileOpen(2, Constants.AppPath & "\" & "Decompressed" & DatName, OpenMode.Binary)
			
			'=== Start on the second buffer ===
			Position = 10
			' Position is the 1-based read cursor, starting after the nine header bytes; Offset2
			' is the 1-based write cursor in the output file.
			Offset2 = 1
			Do Until Offset2 > UncompressedSize
				FileGet(1, Byte1, Position)
				Position = Position + 1
				FileLength = FileLen(Constants.AppPath & "\" & DatName)
				' After each control byte is read, decoding stops when the read cursor reaches the
				' file's length, or when the file length equals the uncompressed size.
				If Position = FileLength Or FileLength = UncompressedSize Then
					Exit Do
				End If
				
				' The control byte's range picks the form: 224–255 is a literal run only, 0–127 is
				' a two-byte code, 128–191 a three-byte code, and 192–223 a four-byte code.
				If Byte1 >= 224 And Byte1 <= 255 Then 
					' Runs are a multiple of four bytes: 0xE3 gives 3*4+4 = 16 literal bytes.
					' Length becomes the read position where the run ends.
					Length = (Byte1 And 31) * 4 + 4
					Length = Length + Position
					Do 
						FileLength = FileLen(Constants.AppPath & "\" & DatName)
						' The run also stops once the output would pass the declared uncompressed
						' size.
						If Position = Length Or Offset2 > UncompressedSize Then
							Exit Do
						End If
						FileGet(1, TempByte, Position)
						FilePut(2, TempByte, Offset2)
						Position = Position + 1
						Offset2 = Offset2 + 1
					Loop 
				ElseIf Byte1 >= 0 And Byte1 <= 127 Then 
					' Two-byte code: bits 0–1 are a literal count of 0–3, bits 2–4 give a copy
					' count of 3–10, and bits 5–6 with Byte2 give a distance of 1–1024.
					FileGet(1, Byte2, Position)
					Position = Position + 1
					Length = Byte1 And 3
					CopyEnd = (((Byte1 And 28) / 4) + 3)
					Offset1 = ((Byte1 And 96) * 8 + Byte2 + 1)
					' The literals are written before the copy, and they move Offset2 forward by
					' Length, so Length is added back to keep the source at the right distance
					' behind the copy. For Byte1 = 5, Byte2 = 16 and Offset2 = 100: 1 literal goes
					' to 100, then a distance of 17 makes Offset1 = 84 and the copy runs from
					' 84–87 to 101–104.
					Offset1 = Offset2 - Offset1 + Length
					CopyEnd = CopyEnd + Offset1
					Length = Length + Position
					Do 
						FileLength = FileLen(Constants.AppPath & "\" & DatName)
						If Position = Length Or FileLength = UncompressedSize Then
							Exit Do
						End If
						FileGet(1, TempByte, Position)
						FilePut(2, TempByte, Offset2)
						Position = Position + 1
						Offset2 = Offset2 + 1
					Loop 
					' The copy reads back from the output file itself, one byte at a time, so a
					' distance shorter than the count repeats a pattern: a distance of 1 repeats
					' the last byte.
					Do 
						FileLength = FileLen(Constants.AppPath & "\" & DatName)
						If Offset1 = CopyEnd Or FileLength = UncompressedSize Then
							Exit Do
						End If
						FileGet(2, TempByte, Offset1)
						FilePut(2, TempByte, Offset2)
						Offset1 = Offset1 + 1
						Offset2 = Offset2 + 1
					Loop 
				ElseIf Byte1 >= 128 And Byte1 <= 191 Then 
					' Three-byte code: the top two bits of Byte2 are the literal count, Byte1's
					' low six bits give a copy count of 4–67, and Byte2's low six bits with Byte3
					' give a distance of 1–16384.
					FileGet(1, Byte2, Position)
					Position = Position + 1
					FileGet(1, Byte3, Position)
					Position = Position + 1
					' (Byte2 And 192) is always 0, 64, 128 or 192, so the division is exact and
					' the rounding does not change the value.
					Length = System.Math.Round((Byte2 And 192) / 64) And 3
					CopyEnd = (Byte1 And 63) + 4
					Offset1 = ((Byte2 And 63) * 256 + Byte3 + 1)
					Offset1 = Offset2 - Offset1 + Length
					CopyEnd = CopyEnd + Offset1
					Length = Length + Position
					Do 
						FileLength = FileLen(Constants.AppPath & "\" & DatName)
						If Position = Length Or FileLength = UncompressedSize Then
							Exit Do
						End If
						FileGet(1, TempByte, Position)
						FilePut(2, TempByte, Offset2)
						Position = Position + 1
						Offset2 = Offset2 + 1
					Loop 
					Do 
						FileLength = FileLen(Constants.AppPath & "\" & DatName)
						If Offset1 = CopyEnd Or FileLength = UncompressedSize Then
							Exit Do
						End If
						FileGet(2, TempByte, Offset1)
						FilePut(2, TempByte, Offset2)
						Offset1 = Offset1 + 1
						Offset2 = Offset2 + 1
					Loop 
				Else
					' Four-byte code: bits 0–1 are the literal count, bits 2–3 with Byte4 give a
					' copy count of 5–1028, and bit 4 with Byte2 and Byte3 gives a distance of
					' 1–131072.
					FileGet(1, Byte2, Position)
					Position = Position + 1
					FileGet(1, Byte3, Position)
					Position = Position + 1
					FileGet(1, Byte4, Position)
					Position = Position + 1
					Length = Byte1 And 3
					CopyEnd = ((Byte1 And 12) * 64) + Byte4 + 5
					' Bit 4 contributes 16*4096 = 65536, so 0xD0,0,0 gives a distance of 65537.
					Offset1 = (Byte1 And 16) * 4096 + (Byte2 * 256) + Byte3 + 1
					Offset1 = Offset2 - Offset1 + Length
					CopyEnd = CopyEnd + Offset1
					Length = Length + Position
					Do 
						FileLength = FileLen(Constants.AppPath & "\" & DatName)
						If Position = Length Or FileLength = UncompressedSize Then
							Exit Do
						End If
						FileGet(1, TempByte, Position)
						FilePut(2, TempByte, Offset2)
						Position = Position + 1
						Offset2 = Offset2 + 1
					Loop 
					Do 
						FileLength = FileLen(Constants.AppPath & "\" & DatName)
						If Offset1 = CopyEnd Or FileLength = UncompressedSize Then
							Exit Do
						End If
						FileGet(2, TempByte, Offset1)
						FilePut(2, TempByte, Offset2)
						Offset1 = Offset1 + 1
						Offset2 = Offset2 + 1
					Loop 
				End If
			Loop 
		End If
		
		' Both numbers are closed on every path, so the next call can reuse them.
		FileClose(1)
		FileClose(2)
	End Sub
	
	''' <summary>
	''' Decodes a texture DAT like Decompress, but into UncompressedTXTRResource.dat, and at the
	''' same time builds Image.dds. The preview is loaded only when ImageName is given.
	''' </summary>
	Public Sub DecompressTXTR(ByVal DatName As String, ByVal Type As String, Optional ByVal ImageName As String = "")
		Dim Byte1, Byte2, Byte3, Byte4, TempByte As Byte
		Dim UncompressedSize, FileLength, CompressedSize, CopyEnd, Offset1, Offset2, Length, Position, Position2 As Long
		Dim HexByte4, HexByte1, HexByte2, HexByte3 As String
		Dim NullCount As Long
		Dim NullMark As Long
		Dim TempByte2 As Byte
		
		'=== Write the DDS Header ===
		If Type = "Wall" Then
			' Paint reuses the floor header. Any other Type copies no header, and Image.dds keeps
			' whatever header it already had.
			FileCopy(Constants.AppPath & "\Templates\" & "WallDDSHeader.dat", Constants.AppPath & "\" & "Image.dds")
		ElseIf Type = "Floor" Then 
			FileCopy(Constants.AppPath & "\Templates\" & "FloorDDSHeader.dat", Constants.AppPath & "\" & "Image.dds")
		ElseIf Type = "Paint" Then 
			FileCopy(Constants.AppPath & "\Templates\" & "FloorDDSHeader.dat", Constants.AppPath & "\" & "Image.dds")
		End If
		
		'== Open the DAT file containing the compressed information ==
		FileOpen(1, Constants.AppPath & "\" & DatName, OpenMode.Binary)
		
		FileLength = FileLen(Constants.AppPath & "\" & DatName)
		
		'=== Obtain the compressed size (first four bytes) ===
		FileGet(1, Byte1, 1)
		FileGet(1, Byte2, 2)
		FileGet(1, Byte3, 3)
		FileGet(1, Byte4, 4)
		HexByte1 = Hex(Byte1)
		HexByte2 = Hex(Byte2)
		HexByte3 = Hex(Byte3)
		HexByte4 = Hex(Byte4)
		If HexByte1 = "0" Then
			HexByte1 = "00"
		ElseIf Len(HexByte1) = 1 Then 
			HexByte1 = "0" & HexByte1
		End If
		If HexByte2 = "0" Then
			HexByte2 = "00"
		ElseIf Len(HexByte2) = 1 Then 
			HexByte2 = "0" & HexByte2
		End If
		If HexByte3 = "0" Then
			HexByte3 = "00"
		ElseIf Len(HexByte3) = 1 Then 
			HexByte3 = "0" & HexByte3
		End If
		If HexByte4 = "0" Then
			HexByte4 = "00"
		ElseIf Len(HexByte4) = 1 Then 
			HexByte4 = "0" & HexByte4
		End If
		CompressedSize = CLng("&H" & HexByte4 & HexByte3 & HexByte2 & HexByte1)
		
		'=== Obtain the uncompressed size ===
		FileGet(1, Byte1, 7)
		FileGet(1, Byte2, 8)
		FileGet(1, Byte3, 9)
		HexByte1 = Hex(Byte1)
		HexByte2 = Hex(Byte2)
		HexByte3 = Hex(Byte3)
		If HexByte1 = "0" Then
			HexByte1 = "00"
		ElseIf Len(HexByte1) = 1 Then 
			HexByte1 = "0" & HexByte1
		End If
		If HexByte2 = "0" Then
			HexByte2 = "00"
		ElseIf Len(HexByte2) = 1 Then 
			HexByte2 = "0" & HexByte2
		End If
		If HexByte3 = "0" Then
			HexByte3 = "00"
		ElseIf Len(HexByte3) = 1 Then 
			HexByte3 = "0" & HexByte3
		End If
		UncompressedSize = CLng("&H" & HexByte1 & HexByte2 & HexByte3)
		
		'=== Check if file length header is equal to the actual dat size then the file is compressed
		If CompressedSize = FileLength Then
			' File 2 receives the full decoded resource, and file 3 receives only the image part
			' of it.
			FileOpen(2, Constants.AppPath & "\" & "UncompressedTXTRResource.dat", OpenMode.Binary)
			FileOpen(3, Constants.AppPath & "\" & "Image.dds", OpenMode.Binary)
			
			'=== Start on the second buffer ===
			Position = 10
			Offset2 = 1
			' Image bytes start at 129, just after the 128 bytes of a DDS file's magic number and
			' header, which the template copy supplies.
			Position2 = 129
			Do Until Offset2 > UncompressedSize
				FileGet(1, Byte1, Position)
				Position = Position + 1
				FileLength = FileLen(Constants.AppPath & "\" & DatName)
				If Position = FileLength Or FileLength = UncompressedSize Then
					Exit Do
				End If
				
				If Byte1 >= 224 And Byte1 <= 255 Then 
					Length = (Byte1 And 31) * 4 + 4
					Length = Length + Position
					Do 
						FileLength = FileLen(Constants.AppPath & "\" & DatName)
						If Position = Length Or Offset2 > UncompressedSize Then
							Exit Do
						End If
						FileGet(1, TempByte, Position)
						FilePut(2, TempByte, Offset2)
						' NullCount counts every 255 byte written so far, not only consecutive
						' ones, and it is never reset during the call.
						If TempByte = 255 Then
							NullCount = NullCount + 1
						End If
						' Until NullMark is set, no byte reaches the image. The marker is found on
						' the first byte written once more than three 255s have been seen and the
						' previous output byte is also 255.
						If NullMark = 0 Then
							If NullCount > 3 Then
								' NullCount > 3 means at least four bytes have been written, so
								' Offset2 - 1 is at least 3 and always points at an existing byte.
								FileGet(2, TempByte2, Offset2 - 1)
								If TempByte2 = 255 Then
									NullMark = 1
									' The byte that completes the marker is not copied. Two 255
									' bytes are written in its place, and every later byte follows
									' one for one.
									FilePut(3, 255, Position2)
									Position2 = Position2 + 1
									FilePut(3, 255, Position2)
									Position2 = Position2 + 1
								Else
									GoTo Skip5
								End If
							End If
						Else
							FilePut(3, TempByte, Position2)
							Position2 = Position2 + 1
						End If
Skip5: 
						Position = Position + 1
						Offset2 = Offset2 + 1
					Loop 
				ElseIf Byte1 >= 0 And Byte1 <= 127 Then 
					FileGet(1, Byte2, Position)
					Position = Position + 1
					Length = Byte1 And 3
					CopyEnd = (((Byte1 And 28) / 4) + 3)
					Offset1 = ((Byte1 And 96) * 8 + Byte2 + 1)
					Offset1 = Offset2 - Offset1 + Length
					CopyEnd = CopyEnd + Offset1
					Length = Length + Position
					Do 
						FileLength = FileLen(Constants.AppPath & "\" & DatName)
						If Position = Length Or FileLength = UncompressedSize Then
							Exit Do
						End If
						' Literals of a two-byte code go through the same marker check, so the
						' marker can fall inside any kind of run.
						FileGet(1, TempByte, Position)
						FilePut(2, TempByte, Offset2)
						If TempByte = 255 Then
							NullCount = NullCount + 1
						End If
						If NullMark = 0 Then
							If NullCount > 3 Then
								FileGet(2, TempByte2, Offset2 - 1)
								If TempByte2 = 255 Then
									NullMark = 1
									FilePut(3, 255, Position2)
									Position2 = Position2 + 1
									FilePut(3, 255, Position2)
									Position2 = Position2 + 1
								Else
									GoTo Skip6
								End If
							End If
						Else
							FilePut(3, TempByte, Position2)
							Position2 = Position2 + 1
						End If
Skip6: 
						Position = Position + 1
						Offset2 = Offset2 + 1
					Loop 
					Do 
						FileLength = FileLen(Constants.AppPath & "\" & DatName)
						If Offset1 = CopyEnd Or FileLength = UncompressedSize Then
							Exit Do
						End If
						' Bytes copied back from earlier output are counted and passed to the
						' image exactly like literals.
						FileGet(2, TempByte, Offset1)
						FilePut(2, TempByte, Offset2)
						If TempByte = 255 Then
							NullCount = NullCount + 1
						End If
						If NullMark = 0 Then
							If NullCount > 3 Then
								FileGet(2, TempByte2, Offset2 - 1)
								If TempByte2 = 255 Then
									NullMark = 1
									FilePut(3, 255, Position2)
									Position2 = Position2 + 1
									FilePut(3, 255, Position2)
									Position2 = Position2 + 1
								Else
									GoTo Skip7
								End If
							End If
						Else
							FilePut(3, TempByte, Position2)
							Position2 = Position2 + 1
						End If
Skip7: 
						Offset1 = Offset1 + 1
						Offset2 = Offset2 + 1
					Loop 
				ElseIf Byte1 >= 128 And Byte1 <= 191 Then 
					FileGet(1, Byte2, Position)
					Position = Position + 1
					FileGet(1, Byte3, Position)
					Position = Position + 1
					Length = System.Math.Round((Byte2 And 192) / 64) And 3
					CopyEnd = (Byte1 And 63) + 4
					Offset1 = ((Byte2 And 63) * 256 + Byte3 + 1)
					Offset1 = Offset2 - Offset1 + Length
					CopyEnd = CopyEnd + Offset1
					Length = Length + Position
					Do 
						FileLength = FileLen(Constants.AppPath & "\" & DatName)
						If Position = Length Or FileLength = UncompressedSize Then
							Exit Do
						End If
						FileGet(1, TempByte, Position)
						FilePut(2, TempByte, Offset2)
						If TempByte = 255 Then
							NullCount = NullCount + 1
						End If
						If NullMark = 0 Then
							If NullCount > 3 Then
								FileGet(2, TempByte2, Offset2 - 1)
								If TempByte2 = 255 Then
									NullMark = 1
									FilePut(3, 255, Position2)
									Position2 = Position2 + 1
									FilePut(3, 255, Position2)
									Position2 = Position2 + 1
								Else
									GoTo Skip8
								End If
							End If
						Else
							FilePut(3, TempByte, Position2)
							Position2 = Position2 + 1
						End If
Skip8: 
						Position = Position + 1
						Offset2 = Offset2 + 1
					Loop 
					Do 
						FileLength = FileLen(Constants.AppPath & "\" & DatName)
						If Offset1 = CopyEnd Or FileLength = UncompressedSize Then
							Exit Do
						End If
						' Back-references still read from file 2, which holds the full output, so
						' the bytes held back from the image remain available as a copy source.
						FileGet(2, TempByte, Offset1)
						FilePut(2, TempByte, Offset2)
						If TempByte = 255 Then
							NullCount = NullCount + 1
						End If
						If NullMark = 0 Then
							If NullCount > 3 Then
								FileGet(2, TempByte2, Offset2 - 1)
								If TempByte2 = 255 Then
									NullMark = 1
									FilePut(3, 255, Position2)
									Position2 = Position2 + 1
									FilePut(3, 255, Position2)
									Position2 = Position2 + 1
								Else
									GoTo Skip9
								End If
							End If
						Else
							FilePut(3, TempByte, Position2)
							Position2 = Position2 + 1
						End If
Skip9: 
						Offset1 = Offset1 + 1
						Offset2 = Offset2 + 1
					Loop 
				Else
					FileGet(1, Byte2, Position)
					Position = Position + 1
					FileGet(1, Byte3, Position)
					Position = Position + 1
					FileGet(1, Byte4, Position)
					Position = Position + 1
					Length = Byte1 And 3
					CopyEnd = ((Byte1 And 12) * 64) + Byte4 + 5
					Offset1 = (Byte1 And 16) * 4096 + (Byte2 * 256) + Byte3 + 1
					Offset1 = Offset2 - Offset1 + Length
					CopyEnd = CopyEnd + Offset1
					Length = Length + Position
					Do 
						FileLength = FileLen(Constants.AppPath & "\" & DatName)
						If Position = Length Or FileLength = UncompressedSize Then
							Exit Do
						End If
						FileGet(1, TempByte, Position)
						FilePut(2, TempByte, Offset2)
						If TempByte = 255 Then
							NullCount = NullCount + 1
						End If
						If NullMark = 0 Then
							If NullCount > 3 Then
								FileGet(2, TempByte2, Offset2 - 1)
								If TempByte2 = 255 Then
									NullMark = 1
									FilePut(3, 255, Position2)
									Position2 = Position2 + 1
									FilePut(3, 255, Position2)
									Position2 = Position2 + 1
								Else
									GoTo Skip10
								End If
							End If
						Else
							FilePut(3, TempByte, Position2)
							Position2 = Position2 + 1
						End If
Skip10: 
						Position = Position + 1
						Offset2 = Offset2 + 1
					Loop 
					Do 
						FileLength = FileLen(Constants.AppPath & "\" & DatName)
						If Offset1 = CopyEnd Or FileLength = UncompressedSize Then
							Exit Do
						End If
						' Image.dds is appended only in step with Offset2, so it ends up as the
						' tail of the decoded resource after the marker.
						FileGet(2, TempByte, Offset1)
						FilePut(2, TempByte, Offset2)
						If TempByte = 255 Then
							NullCount = NullCount + 1
						End If
						If NullMark = 0 Then
							If NullCount > 3 Then
								FileGet(2, TempByte2, Offset2 - 1)
								If TempByte2 = 255 Then
									NullMark = 1
									FilePut(3, 255, Position2)
									Position2 = Position2 + 1
									FilePut(3, 255, Position2)
									Position2 = Position2 + 1
								Else
									GoTo Skip11
								End If
							End If
						Else
							FilePut(3, TempByte, Position2)
							Position2 = Position2 + 1
						End If
Skip11: 
						Offset1 = Offset1 + 1
						Offset2 = Offset2 + 1
					Loop 
				End If
			Loop 
		End If
		
		FileClose(1)
		FileClose(2)
		FileClose(3)
		
		' Files 1–3 are already closed here, so DevIL reads the finished Image.dds.
		If ImageName <> "" Then
			PictureBox1.Image = DevIL.DevIL.LoadBitmap(Constants.AppPath & "\Image.dds")
			' Added after the preview is set, so the error picture that Cache shows for an
			' unreadable Image.dds is what stays.
			Cache(ImageName, "Add", "", "")
		End If
	End Sub
End Class
