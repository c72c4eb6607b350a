Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Bitmap
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Main Page"
    
    Private Sub cmdLoadDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLoadDir.Click
        lstRecursive.Items.Clear()
        Dim strFile As String
        ' Dir with a pattern starts the search, each Dir() with no arguments returns the next
        ' match, and "" means there are no more.
        strFile = VB.FileSystem.Dir(DirListBox1.Path & "\" & "*.package", FileAttribute.Normal)
        Do Until strFile = ""
            lstRecursive.Items.Add(strFile)
            strFile = VB.FileSystem.Dir()
        Loop
        ' search and populate all wallpack files in the current directory
        SortList()
    End Sub
    
    Private Sub cmdMakeCache_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMakeCache.Click

        If lstRecursive.Items.Count <> 0 Then

            Dim Answer As Long
            Answer = MsgBox("WARNING! While pre-generating the cache will GREATLY improve the performance of the program it is BEST if you leave it generate the cache while you are not going to be using the program, ESPECIALLY if you have a LARGE amount of walls, floors, and terrain paints. Therefore, it is reccommended that you let it generate the cache at a time when you won't be using the computer, such as while you are at work, school, or sleeping." & Environment.NewLine & Environment.NewLine & "Are you sure you wish to continue with generating the cache?", MsgBoxStyle.YesNo, "Are You Sure?")

            If Answer = MsgBoxResult.Yes Then
                Dim Counter As Long
                Counter = 0

                ' Setting SelectedIndex also fires SelectedIndexChanged, so the tooltip follows
                ' each package as it is processed.
                Do Until Counter = lstRecursive.Items.Count

                    lstRecursive.SelectedIndex = Counter
                    txtPackagePath.Text = DirListBox1.Path & "\" + lstRecursive.Items(Counter)
                    Dim PackageToLoad As String
                    PackageToLoad = txtPackagePath.Text

                    If File.Exists(txtPackagePath.Text) = True Then
                        lstDatFileNames.Items.Clear()
                        Dim strFile As String
                        ' Clears every .dat file in the application folder before loading, so
                        ' files from the previous package are not processed with this one.
                        strFile = VB.FileSystem.Dir(Constants.AppPath & "\" & "*.dat", FileAttribute.Normal)
                        Do Until strFile = Nothing
                            VB.Kill(Constants.AppPath & "\" & strFile)
                            strFile = VB.FileSystem.Dir()
                        Loop

                        FindResource(PackageToLoad)
                        HandleTXTR(PackageToLoad, -1)
                        HandleSTRFile(PackageToLoad)
                        HandleMATD(PackageToLoad, -1)
                        HandleXOBJ(PackageToLoad, -1)
                        HandleXFLR(PackageToLoad)
                        DecompressAllDats()
                        AnalyzeWallorFloor(1)
                        Variables.FileIndex = lstRecursive.SelectedIndex
                        Variables.FileName = lstRecursive.Items(lstRecursive.SelectedIndex)
                        Variables.FilePath = DirListBox1.Path


                        Counter = Counter + 1
                    Else
                        ' Counter stays put after a removal because the following entry moves into
                        ' this index.
                        lstRecursive.Items.RemoveAt(lstRecursive.SelectedIndex)
                    End If
                Loop

                MsgBox("Cache generation complete!", MsgBoxStyle.Information, "Information")
            End If

        Else

            MsgBox("You have not selected a directory to generate cache for! Please select a directory using the directory list box and push the 'Select This Directory' button.", MsgBoxStyle.Exclamation, Language.GenericError)

        End If

    End Sub

    ''' <summary>
    ''' Renames every listed package after the in-game name read from it, keeping each cached
    ''' thumbnail in step with its package.
    ''' </summary>
    Private Sub cmdBatchRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBatchRename.Click
        ' Everything below this point deals with batch renaming

        If lstRecursive.Items.Count <> 0 Then

            Dim Answer As Long
            ' Don't ask the user if they want to continue if it can't continue...
            Answer = MsgBox("Renaming may take a while (though not as long as generating cache), especially if you have a large amount of downloads. Do you want to continue and perform the batch renaming operation now?", MsgBoxStyle.YesNo, "Are You Sure?")

            If Answer = MsgBoxResult.Yes Then
                Dim Counter As Long
                Counter = 0

                ' Counter is bumped right after a package loads, so inside this branch Counter - 1
                ' is the index of the package being renamed.
                Do Until Counter = lstRecursive.Items.Count

                    lstRecursive.SelectedIndex = Counter
                    txtPackagePath.Text = DirListBox1.Path & "\" + lstRecursive.Items(Counter)
                    Dim PackageToLoad As String
                    PackageToLoad = txtPackagePath.Text

                    ' Here we check for whether the package file actually still exists or not
                    ' It may have been deleted or what-not by the user and maybe we don't
                    ' want the program choking on it so we check first. If it does exist,
                    ' run all of this stuff. If not, remove that file from the listbox.
                    If File.Exists(txtPackagePath.Text) = True Then
                        lstDatFileNames.Items.Clear()
                        Dim strFile As String
                        strFile = VB.FileSystem.Dir(Constants.AppPath & "\" & "*.dat", FileAttribute.Normal)
                        Do Until strFile = Nothing
                            VB.Kill(Constants.AppPath & "\" & strFile)
                            strFile = VB.FileSystem.Dir()
                        Loop

                        FindResource(PackageToLoad)
                        HandleSTRFile(PackageToLoad)
                        HandleMATD(PackageToLoad, -1)
                        HandleXOBJ(PackageToLoad, -1)
                        HandleXFLR(PackageToLoad)
                        DecompressAllDats()
                        AnalyzeWallorFloor(2)
                        Variables.FileIndex = lstRecursive.SelectedIndex
                        Variables.FileName = lstRecursive.Items(lstRecursive.SelectedIndex)
                        Variables.FilePath = DirListBox1.Path


                        Counter = Counter + 1
                        ' Using 'Counter' to add uniqueness to the filename so we can ensure it
                        ' doesn't conflict with an orginal
                        StripBadChrs(txtName.Text)
                        txtName.Text = Variables.TempStr
                        ' On a clash the 1-based list position is appended; for example, the third
                        ' package named "Brick Wall" when "Brick Wall.package" exists becomes
                        ' "Brick Wall-3.package". When that name is taken too, the package keeps
                        ' its own.
                        If File.Exists(DirListBox1.Path & "\" & txtName.Text & ".package") = True Then
                            ' Don't deal with file already exists errors; just cop-out and create a unique
                            ' file name since all info is contained within the package itself so what does
                            ' it matter what it is called as long as it is unique!
                            If File.Exists(DirListBox1.Path & "\" & txtName.Text & "-" & CStr(Counter) & ".package") = False Then
                                File.Move(txtPackagePath.Text, DirListBox1.Path & "\" & txtName.Text & "-" & CStr(Counter) & ".package")
                                ' The thumbnail is named after the package file plus ".jpg", so it is
                                ' renamed together with the package, using the old list entry before
                                ' that entry is overwritten.
                                Cache(lstRecursive.Items(Counter - 1) & ".jpg", "Rename", txtName.Text & "-" & CStr(Counter) & ".package.jpg", "")
                                lstRecursive.Items(Counter - 1) = txtName.Text & "-" & CStr(Counter) & ".package"
                            End If
                        Else
                            File.Move(txtPackagePath.Text, DirListBox1.Path & "\" & txtName.Text & ".package")
                            Cache(lstRecursive.Items(Counter - 1) & ".jpg", "Rename", txtName.Text & ".package.jpg", "")
                            lstRecursive.Items(Counter - 1) = txtName.Text & ".package"
                        End If
                    Else
                        ' Counter is not advanced here because the next package shifts into this
                        ' index; the shrinking Count still ends the loop.
                        lstRecursive.Items.RemoveAt(lstRecursive.SelectedIndex)
                    End If
                Loop

                MsgBox("Renaming Complete!", MsgBoxStyle.Information, "Information")
            End If

        Else

            MsgBox("You have not selected a directory to rename files in! Please select a directory using the directory list box and push the 'Select This Directory' button.", MsgBoxStyle.Exclamation, Language.GenericError)

        End If

    End Sub
    
    ''' <summary>
    ''' The error handler swallows the exception raised when SelectedIndex is -1, as after
    ''' Items.Clear or RemoveAt empties the selection.
    ''' </summary>
    Private Sub lstRecursive_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstRecursive.SelectedIndexChanged
        On Error GoTo Error1
        ToolTip1.SetToolTip(lstRecursive, lstRecursive.Items(lstRecursive.SelectedIndex))
        
        Exit Sub
Error1:

    End Sub

    Private Sub lstRecursive_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstRecursive.DoubleClick
        If lstRecursive.SelectedIndex < 0 Then Exit Sub
        txtPackagePath.Text = DirListBox1.Path & "\" + lstRecursive.Items(lstRecursive.SelectedIndex)
        Dim PackageToLoad As String
        PackageToLoad = txtPackagePath.Text

        ' Here we check for whether the package file actually still exists or not
        ' It may have been deleted or what-not by the user and maybe we don't
        ' want the program choking on it so we check first. If it does exist,
        ' run all of this stuff. If not, remove that file from the listbox.
        If File.Exists(txtPackagePath.Text) = True Then
            lstDatFileNames.Items.Clear()
            Dim strFile As String
            strFile = VB.FileSystem.Dir(Constants.AppPath & "\" & "*.dat", FileAttribute.Normal)
            Do Until strFile = Nothing
                VB.Kill(Constants.AppPath & "\" & strFile)
                strFile = VB.FileSystem.Dir()
            Loop

            ' Cleared first so a package that lacks one of these values does not show the previous
            ' package's value.
            txtPrice.Text = ""
            txtName.Text = ""
            txtDesc.Text = ""

            FindResource(PackageToLoad)
            HandleTXTR(PackageToLoad, -1)
            HandleSTRFile(PackageToLoad)
            HandleMATD(PackageToLoad, -1)
            HandleXOBJ(PackageToLoad, -1)
            HandleXFLR(PackageToLoad)
            DecompressAllDats()
            AnalyzeWallorFloor(1)
            ' The edit buttons are enabled only after a package has actually been loaded.
            cmdSaveWTF.Enabled = True
            cmdDeleteWTF.Enabled = True
            cmdRenameWTF.Enabled = True
            Variables.FileIndex = lstRecursive.SelectedIndex
            Variables.FileName = lstRecursive.Items(lstRecursive.SelectedIndex)
            Variables.FilePath = DirListBox1.Path
        Else
            lstRecursive.Items.RemoveAt(lstRecursive.SelectedIndex)
        End If
    End Sub
    
    Function RemoveAmpStuff(ByVal StringToChange As String)
        ' Writes its result to Variables.TempStr instead of returning it. "&amp;" is undone last,
        ' so an escaped "&quot;" comes back as that text and not as a quote.
        StringToChange = StringToChange.Replace("&quot;", """")
        StringToChange = StringToChange.Replace("&apos;", "'")
        StringToChange = StringToChange.Replace("&amp;", "&")
        Variables.TempStr = StringToChange
    End Function

    Function AddAmpStuff(ByVal StringToChange As String)
        ' "&" must be escaped first; escaping it last would turn the "&" of "&quot;" and "&apos;"
        ' into "&amp;".
        StringToChange = StringToChange.Replace("&", "&amp;")
        StringToChange = StringToChange.Replace("""", "&quot;")
        StringToChange = StringToChange.Replace("'", "&apos;")
        Variables.TempStr = StringToChange
    End Function

    ''' <summary>
    ''' Removes the characters Windows forbids in file names; for example, "Oak: Dark?" becomes "Oak
    ''' Dark". The result goes to Variables.TempStr.
    ''' </summary>
    Function StripBadChrs(ByVal StringToChange As String)
        StringToChange = StringToChange.Replace("\", "")
        StringToChange = StringToChange.Replace("/", "")
        StringToChange = StringToChange.Replace(":", "")
        StringToChange = StringToChange.Replace("*", "")
        StringToChange = StringToChange.Replace("?", "")
        StringToChange = StringToChange.Replace("""", "")
        StringToChange = StringToChange.Replace("<", "")
        StringToChange = StringToChange.Replace(">", "")
        StringToChange = StringToChange.Replace("|", "")
        Variables.TempStr = StringToChange
    End Function

#End Region

End Class

    Public Class Language
        Public Shared DeleteMessage As String = "Are you sure you want to delete this file? It cannot be undone!"
        Public Shared NoConfig As String = "You don't appear to have any configuration options set! Please set some options now."
        Public Shared SaveSuccess As String = "File successfully saved!"
        Public Shared GenericError As String = "Error!"
        Public Shared NoEnteredData As String = "You haven't entered a new file name! You can't rename a file without providing a new filename!"
        Public Shared FileAlreadyExists As String = "There is already a file by this name. Please enter a different name instead."
    End Class

    ''' <summary>
    ''' Shared state between the form and its helpers; TempStr serves as the return value of the
    ''' string helpers.
    ''' </summary>
    Public Class Variables
        Public Shared DatFilePos As Long = 0
        Public Shared DatFileCount As Long = 0
        Public Shared bmp As Bitmap
        Public Shared FileIndex As Long = 0
        Public Shared FileName As String = ""
        Public Shared FilePath As String = ""
        Public Shared DatFileString As String = ""
        Public Shared TempStr As String = ""
        Public Shared TempNumb As Long = 0
    End Class

    Public Class Constants
        ''' <summary>
        ''' VB6.GetPath gives the application's folder, where the working .dat files are kept.
        ''' </summary>
        Public Shared AppPath As String = VB6.GetPath
    End Class
