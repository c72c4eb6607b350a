''' <summary>One resource of a test package.</summary>
Friend Class Resource
    ''' <summary>
    ''' WriteEntry writes Type, Group, Instance and InstanceHigh in that order as little-endian
    ''' 32-bit words, and leaves InstanceHigh out of 20-byte entries.
    ''' </summary>
    Public Type As UInteger
    ''' <summary>
    ''' Every resource that does not set Group gets this same value, so the tests' packages share
    ''' one group unless a resource overrides it.
    ''' </summary>
    Public Group As UInteger = &H1C050000UI
    Public Instance As UInteger
    Public InstanceHigh As UInteger
    ''' <summary>
    ''' Data is always the uncompressed content: Write compresses it when Compressed is set, and the
    ''' compression directory records Data.Length as the full size.
    ''' </summary>
    Public Data As Byte()
    Public Compressed As Boolean
End Class

''' <summary>
''' Makes the packages the tests load: DBPF 1.1 with a 7.2 index of 24-byte entries (or 20-byte
''' ones), compressed resources in QFS listed in a compression directory.
''' </summary>
Friend Module Packages
    Public Const XOBJ As UInteger = &HCCA8E925UI
    Public Const XFLR As UInteger = &H4DCADB7EUI
    Public Const STRS As UInteger = &H53545223UI
    Public Const TXTR As UInteger = &H1C4A276CUI
    Public Const MATD As UInteger = &H49596978UI
    Public Const DIRS As UInteger = &HE86B1EEFUI

    ''' <summary>Writes the resources, and a compression directory when any is compressed.</summary>
    Public Sub Write(ByVal FileName As String, ByVal Resources As IEnumerable(Of Resource), Optional ByVal EntrySize As Integer = 24)
        ' The list is copied so the compression directory can be appended after every caller
        ' resource, making it the last index entry.
        Dim All As List(Of Resource) = Resources.ToList()
        Dim Directory As New MemoryStream()
        ' A directory entry is the resource's key fields followed by its uncompressed length, so
        ' it is 20 bytes beside 24-byte index entries and 16 bytes beside 20-byte ones.
        For Each Item As Resource In All.Where(Function(R) R.Compressed)
            WriteEntry(Directory, Item, EntrySize)
            Directory.Write(BitConverter.GetBytes(Item.Data.Length), 0, 4)
        Next
        ' The directory is added only when some resource is compressed, and it is never compressed
        ' itself, so it never lists itself.
        If Directory.Length > 0 Then
            All.Add(New Resource With {.Type = DIRS, .Group = &HE86B1EEFUI, .Instance = &H286B1F03UI, .Data = Directory.ToArray()})
        End If
        Dim Body As New MemoryStream()
        Dim Index As New MemoryStream()
        For Each Item As Resource In All
            ' The index records the stored length, which for a compressed resource is the length
            ' of its QFS bytes.
            Dim Bytes As Byte() = If(Item.Compressed, Compress(Item.Data), Item.Data)
            WriteEntry(Index, Item, EntrySize)
            ' The body follows the 96-byte header directly, so the first resource starts at 96 and
            ' the next at 96 plus the first's stored length.
            Index.Write(BitConverter.GetBytes(96 + CInt(Body.Length)), 0, 4)
            Index.Write(BitConverter.GetBytes(Bytes.Length), 0, 4)
            Body.Write(Bytes, 0, Bytes.Length)
        Next
        ' Header(95) gives 96 zero bytes; only the fields set below are filled in.
        Dim Header(95) As Byte
        Encoding.ASCII.GetBytes("DBPF").CopyTo(Header, 0)
        ' Each pair is (offset, value): versions 1 and 1 at 4 and 8, 7 at 32, the entry count, the
        ' index offset just past the body, the index size, and at 60 EntrySize \ 12, which gives 2
        ' for 24-byte entries and 1 for 20-byte ones.
        For Each Field As Integer() In {({4, 1}), ({8, 1}), ({32, 7}), ({36, All.Count}), ({40, 96 + CInt(Body.Length)}), ({44, CInt(Index.Length)}), ({60, EntrySize \ 12})}
            BitConverter.GetBytes(Field(1)).CopyTo(Header, Field(0))
        Next
        ' The file layout is header, then body, then index, which matches the index offset written
        ' at 40.
        File.WriteAllBytes(FileName, Header.Concat(Body.ToArray()).Concat(Index.ToArray()).ToArray())
    End Sub

    ''' <summary>
    ''' This writes 16 bytes when EntrySize is 24 and 12 bytes for any other value.
    ''' </summary>
    Private Sub WriteEntry(ByVal Stream As Stream, ByVal Item As Resource, ByVal EntrySize As Integer)
        Dim Fields As New List(Of UInteger) From {Item.Type, Item.Group, Item.Instance}
        If EntrySize = 24 Then Fields.Add(Item.InstanceHigh)
        For Each Field As UInteger In Fields
            Stream.Write(BitConverter.GetBytes(Field), 0, 4)
        Next
    End Sub

    ''' <summary>
    ''' QFS: a nine-byte header, then literal runs and copies of up to 1028 bytes from at most 64
    ''' back. The program's decoder drops a lone literal after the stop byte, so that is refused.
    ''' </summary>
    Public Function Compress(ByVal Data As Byte()) As Byte()
        Dim Body As New List(Of Byte)
        ' Start is the first byte not yet emitted and Here is the scan position, so Data(Start) to
        ' Data(Here - 1) are pending literals.
        Dim Start As Integer = 0
        Dim Here As Integer = 0
        Do While Here < Data.Length
            Dim Best As Integer = 0, Distance As Integer = 0
            ' Every distance from 1 to 64 is tried, and only a strictly longer match replaces the
            ' best one, so ties keep the shorter distance; a match may overlap the bytes it
            ' copies, so Back 1 repeats a single byte.
            For Back As Integer = 1 To Math.Min(Here, 64)
                Dim Length As Integer = 0
                ' A match stops at the end of the data or at 1028 bytes, the longest a copy can
                ' encode.
                Do While Here + Length < Data.Length AndAlso Length < 1028 AndAlso Data(Here + Length - Back) = Data(Here + Length)
                    Length += 1
                Loop
                If Length > Best Then Best = Length : Distance = Back
            Next
            ' Matches shorter than 5 are not used; the byte stays pending and later goes out as a
            ' literal.
            If Best < 5 Then
                Here += 1
                Continue Do
            End If
            ' Pending literals are flushed in multiples of four, which leaves 0 to 3 (Plain) that
            ' travel inside the copy command.
            Start = Literals(Body, Data, Start, Here)
            Dim Plain As Integer = Here - Start, Offset As Integer = Distance - 1
            ' Two-byte form for lengths 5 to 10: for example Best 6, Plain 2 and Distance 4 give
            ' Offset 3 and the bytes &H0E, &H03; an offset below 64 leaves the &H60 bits zero.
            If Best <= 10 Then
                Body.AddRange({CByte(((Offset >> 3) And &H60) Or ((Best - 3) << 2) Or Plain), CByte(Offset And &HFF)})
            ElseIf Best <= 67 Then
                Body.AddRange({CByte(&H80 Or (Best - 4)), CByte((Plain << 6) Or (Offset >> 8)), CByte(Offset And &HFF)})
            Else
                ' Four-byte form: Best - 5 is up to 10 bits, with bits 8 and 9 in bits 2 and 3 of
                ' the first byte; Best 1028 gives 1023, so the first byte is &HCC Or Plain and the
                ' last is &HFF.
                Body.AddRange({CByte(&HC0 Or (((Best - 5) >> 6) And &HC) Or Plain), CByte(Offset >> 8), CByte(Offset And &HFF), CByte((Best - 5) And &HFF)})
            End If
            ' The pending literals follow the command's bytes.
            Body.AddRange(Data.Skip(Start).Take(Plain))
            Here += Best
            Start = Here
        Loop
        ' After the final flush, 0 to 3 bytes are left and go into the stop byte &HFC plus their
        ' count; five unmatched bytes, for example, leave 4 written and 1 left, which throws
        ' below.
        Start = Literals(Body, Data, Start, Data.Length)
        If Data.Length - Start = 1 Then Throw New ArgumentException("ends in a lone literal")
        Body.Add(CByte(&HFC + Data.Length - Start))
        Body.AddRange(Data.Skip(Start))
        ' The leading size counts the nine header bytes plus the body.
        Dim Size As Byte() = BitConverter.GetBytes(Body.Count + 9)
        ' The uncompressed length is stored big-endian in three bytes, so CByte throws for data of
        ' 2^24 bytes or more.
        Return {Size(0), Size(1), Size(2), Size(3), CByte(&H10), CByte(&HFB), CByte(Data.Length >> 16), CByte((Data.Length >> 8) And &HFF), CByte(Data.Length And &HFF)}.Concat(Body).ToArray()
    End Function

    ''' <summary>Writes runs of 4 to 112 literals until at most three are left; gives the new start.</summary>
    Private Function Literals(ByVal Body As List(Of Byte), ByVal Data As Byte(), ByVal Start As Integer, ByVal Here As Integer) As Integer
        ' Runs are written only while more than three bytes are pending; the last 0 to 3 are left
        ' for a copy command or the stop byte.
        Do While Here - Start > 3
            ' For example, 10 pending bytes give a run of 8 with opcode &HE1 and return 2 left
            ' over, and 120 give 112 (&HFB) and then 8.
            Dim Run As Integer = Math.Min(((Here - Start) \ 4) * 4, 112)
            Body.Add(CByte(&HE0 + (Run - 4) \ 4))
            Body.AddRange(Data.Skip(Start).Take(Run))
            Start += Run
        Loop
        Return Start
    End Function

    ''' <summary>
    ''' A texture resource: a header with no FF byte, FF FF, then DXT1 blocks whose top half is
    ''' white and bottom half black, as the DDS headers' size (256 by Height) wants.
    ''' </summary>
    Public Function Texture(ByVal Height As Integer) As Byte()
        ' The header text is 25 ASCII bytes, followed by the FF FF marker.
        Dim Pixels As New List(Of Byte)(Encoding.ASCII.GetBytes("cImageData texture header").Concat({CByte(&HFF), CByte(&HFF)}))
        ' Each DXT1 block covers 4 by 4 pixels, so a 256-pixel row of blocks is 64 blocks; a
        ' Height of 512 gives 8192 blocks of 8 bytes each.
        Dim Blocks As Integer = 64 * Height \ 4
        For Block As Integer = 1 To Blocks
            ' Colour 0 is FFFF (white) and colour 1 is 0000 (black); index bytes of 0 pick colour
            ' 0 for every pixel, and &H55 picks colour 1.
            Dim Index As Byte = If(Block > Blocks \ 2, CByte(&H55), CByte(0))
            Pixels.AddRange({CByte(&HFF), CByte(&HFF), CByte(0), CByte(0), Index, Index, Index, Index})
        Next
        Return Pixels.ToArray()
    End Function

    ''' <summary>Object XML with the lines the program reads, keys in alphabetical order.</summary>
    Public Function ObjectXml(ByVal Type As String, ByVal Name As String, ByVal Description As String, ByVal Cost As String, ByVal Subsort As String, ByVal Surface As String) As Byte()
        ' Lines are joined by LF, and the values are inserted without XML escaping; ASCII encoding
        ' turns any non-ASCII character into '?'.
        Return Encoding.ASCII.GetBytes(String.Join(vbLf, {
            "<?xml version=""1.0"" encoding=""UTF-8""?>",
            "<cGZPropertySetString>",
            "  <AnyUint32 key=""cost"" type=""0xeb61e4f7"">" & Cost & "</AnyUint32>",
            "  <AnyString key=""description"" type=""0x0b8bea18"">" & Description & "</AnyString>",
            "  <AnyString key=""filename"" type=""0x0b8bea18"">testfile</AnyString>",
            "  <AnyUint32 key=""guid"" type=""0xeb61e4f7"">0x4a2b3c1d</AnyUint32>",
            "  <AnyString key=""name"" type=""0x0b8bea18"">" & Name & "</AnyString>",
            "  <AnyString key=""subsort"" type=""0x0b8bea18"">" & Subsort & "</AnyString>",
            "  <AnyString key=""surfacetype"" type=""0x0b8bea18"">" & Surface & "</AnyString>",
            "  <AnyString key=""type"" type=""0x0b8bea18"">" & Type & "</AnyString>",
            "</cGZPropertySetString>"}))
    End Function

    ''' <summary>A wall (XOBJ) or floor (XFLR) package with STR#, texture and material, compressed in part.</summary>
    Public Function Item(ByVal Folder As String, ByVal FileName As String, ByVal Type As String, ByVal Name As String, Optional ByVal Description As String = "A test item", Optional ByVal Subsort As String = "brick", Optional ByVal Surface As String = "") As String
        Dim Full As String = Path.Combine(Folder, FileName)
        ' Walls get a 512-high texture and any other type a 256-high one.
        Dim Height As Integer = If(Type = "wall", 512, 256)
        ' Only "floor" gives an XFLR resource and any other Type gives XOBJ; the object is
        ' compressed only for walls, STR# is never compressed, and the texture and material always
        ' are.
        Write(Full, {
            New Resource With {.Type = If(Type = "floor", XFLR, XOBJ), .Instance = 1, .Data = ObjectXml(Type, Name, Description, "15", Subsort, Surface), .Compressed = Type = "wall"},
            New Resource With {.Type = STRS, .Instance = 2, .Data = Encoding.ASCII.GetBytes(New String(ChrW(0), 64) & "old strings")},
            New Resource With {.Type = TXTR, .Instance = 3, .Data = Texture(Height), .Compressed = True},
            New Resource With {.Type = MATD, .Instance = 4, .Data = Encoding.ASCII.GetBytes("material definition ").Concat(New Byte(99) {}).ToArray(), .Compressed = True}})
        Return Full
    End Function

    ''' <summary>The stored bytes of every resource of a package, by type, in index order.</summary>
    Public Function Read(ByVal FileName As String) As List(Of KeyValuePair(Of UInteger, Byte()))
        Dim Bytes As Byte() = File.ReadAllBytes(FileName)
        Dim Count As Integer = BitConverter.ToInt32(Bytes, 36), Index As Integer = BitConverter.ToInt32(Bytes, 40)
        ' Entry size is the index size divided by the count, so a package with no entries throws
        ' on this integer division by zero.
        Dim EntrySize As Integer = BitConverter.ToInt32(Bytes, 44) \ Count
        Dim Result As New List(Of KeyValuePair(Of UInteger, Byte()))
        For Entry As Integer = 0 To Count - 1
            Dim At As Integer = Index + Entry * EntrySize
            ' The offset and the size are the last two words of an entry of either size; the bytes
            ' returned are the stored ones, compressed where they were compressed.
            Dim Offset As Integer = BitConverter.ToInt32(Bytes, At + EntrySize - 8)
            Result.Add(New KeyValuePair(Of UInteger, Byte())(BitConverter.ToUInt32(Bytes, At), Bytes.Skip(Offset).Take(BitConverter.ToInt32(Bytes, At + EntrySize - 4)).ToArray()))
        Next
        Return Result
    End Function
End Module
