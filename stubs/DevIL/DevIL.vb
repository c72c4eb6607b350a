' Stand-in for the DevIL .NET wrapper, which no registry serves: the two members the program calls,
' handed to the DevIL library itself (libIL.so.1, from Debian's libdevil1c2).

Namespace DevIL

    ''' <summary>
    ''' Passes image reading and writing to the native DevIL library: the shared constructor sets it
    ''' up once, with an upper-left origin and file overwriting. Each call makes a scratch DevIL
    ''' image, binds it and copies 32-bit BGRA pixels between it and a locked bitmap buffer. It then
    ''' deletes that image in Finally. Before the library opens a path, its backslashes become the
    ''' platform separator.
    ''' </summary>
    Public Class DevIL
        Private Const IL_ORIGIN_SET As Integer = &H600
        Private Const IL_ORIGIN_UPPER_LEFT As Integer = &H602
        Private Const IL_FILE_OVERWRITE As Integer = &H620
        Private Const IL_BGRA As Integer = &H80E1
        Private Const IL_UNSIGNED_BYTE As Integer = &H1401
        Private Const IL_IMAGE_WIDTH As Integer = &HDE4
        Private Const IL_IMAGE_HEIGHT As Integer = &HDE5

        Private Declare Sub ilInit Lib "libIL.so.1" ()
        Private Declare Function ilEnable Lib "libIL.so.1" (ByVal Mode As Integer) As Byte
        Private Declare Function ilOriginFunc Lib "libIL.so.1" (ByVal Mode As Integer) As Byte
        Private Declare Function ilGenImage Lib "libIL.so.1" () As Integer
        Private Declare Sub ilBindImage Lib "libIL.so.1" (ByVal Image As Integer)
        Private Declare Sub ilDeleteImage Lib "libIL.so.1" (ByVal Image As Integer)
        Private Declare Function ilLoadImage Lib "libIL.so.1" (ByVal FileName As String) As Byte
        Private Declare Function ilSaveImage Lib "libIL.so.1" (ByVal FileName As String) As Byte
        Private Declare Function ilGetInteger Lib "libIL.so.1" (ByVal Mode As Integer) As Integer
        Private Declare Function ilCopyPixels Lib "libIL.so.1" (ByVal XOff As Integer, ByVal YOff As Integer, ByVal ZOff As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal Depth As Integer, ByVal Format As Integer, ByVal Type As Integer, ByVal Data As IntPtr) As Integer
        Private Declare Function ilTexImage Lib "libIL.so.1" (ByVal Width As Integer, ByVal Height As Integer, ByVal Depth As Integer, ByVal NumChannels As Byte, ByVal Format As Integer, ByVal Type As Integer, ByVal Data As IntPtr) As Byte
        Private Declare Sub ilRegisterOrigin Lib "libIL.so.1" (ByVal Origin As Integer)

        Shared Sub New()
            ilInit()
            ilEnable(IL_ORIGIN_SET)
            ilOriginFunc(IL_ORIGIN_UPPER_LEFT)
            ilEnable(IL_FILE_OVERWRITE)
        End Sub

        ''' <summary>
        ''' Reads a DDS, a JPEG or any image DevIL knows into a Bitmap, top row first. Gives Nothing
        ''' when the file can't be read as an image.
        ''' </summary>
        Public Shared Function LoadBitmap(ByVal FileName As String) As Bitmap
            Dim Image As Integer = ilGenImage()
            ilBindImage(Image)
            Try
                If ilLoadImage(NativePath(FileName)) = 0 Then
                    Return Nothing
                End If
                Dim Result As New Bitmap(ilGetInteger(IL_IMAGE_WIDTH), ilGetInteger(IL_IMAGE_HEIGHT), PixelFormat.Format32bppArgb)
                Dim Pixels As BitmapData = Result.LockBits(New Rectangle(0, 0, Result.Width, Result.Height), ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb)
                ilCopyPixels(0, 0, 0, Result.Width, Result.Height, 1, IL_BGRA, IL_UNSIGNED_BYTE, Pixels.Scan0)
                Result.UnlockBits(Pixels)
                Return Result
            Finally
                ilDeleteImage(Image)
            End Try
        End Function

        ''' <summary>Writes the bitmap in the format that the file name's extension names.</summary>
        Public Shared Sub SaveBitmap(ByVal FileName As String, ByVal Bitmap As Bitmap)
            Dim Pixels As BitmapData = Bitmap.LockBits(New Rectangle(0, 0, Bitmap.Width, Bitmap.Height), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
            Dim Image As Integer = ilGenImage()
            ilBindImage(Image)
            Try
                ilTexImage(Bitmap.Width, Bitmap.Height, 1, 4, IL_BGRA, IL_UNSIGNED_BYTE, Pixels.Scan0)
                ilRegisterOrigin(IL_ORIGIN_UPPER_LEFT)
                If ilSaveImage(NativePath(FileName)) = 0 Then
                    Throw New IOException("Could not save " & FileName)
                End If
            Finally
                ilDeleteImage(Image)
                Bitmap.UnlockBits(Pixels)
            End Try
        End Sub

        ''' <summary>The library opens files itself, so the program's backslashes are turned here.</summary>
        Private Shared Function NativePath(ByVal FileName As String) As String
            Return FileName.Replace("\"c, Path.DirectorySeparatorChar)
        End Function

    End Class

End Namespace
