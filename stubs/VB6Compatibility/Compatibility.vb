' Stand-in for the VB6 compatibility library (Microsoft.VisualBasic.Compatibility), which is not to
' be had here: only the drive list, the folder list and GetPath that the program uses.

Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Module Support
        ''' <summary>The program's folder, with no trailing separator.</summary>
        Public Function GetPath() As String
            Return AppDomain.CurrentDomain.BaseDirectory.TrimEnd(System.IO.Path.DirectorySeparatorChar)
        End Function
    End Module

    ''' <summary>A drop-down of this machine's drives; the current directory's drive is chosen.</summary>
    Public Class DriveListBox
        Inherits ComboBox

        Public Sub New()
            DropDownStyle = ComboBoxStyle.DropDownList
            Dim Current As String = Environment.CurrentDirectory
            For Each Info As DriveInfo In DriveInfo.GetDrives()
                Items.Add(Info.Name)
                If Current.StartsWith(Info.Name) AndAlso (SelectedIndex < 0 OrElse Info.Name.Length > Drive.Length) Then
                    SelectedIndex = Items.Count - 1
                End If
            Next
        End Sub

        ''' <summary>The chosen drive.</summary>
        Public ReadOnly Property Drive() As String
            Get
                Return CStr(SelectedItem)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Lists the folders from the root down to Path, then the folders under Path; double-clicking
    ''' one opens it. It starts at the current directory and moves only when told.
    ''' </summary>
    Public Class DirListBox
        Inherits ListBox

        Private m_Path As String
        Private ReadOnly m_Paths As New List(Of String)

        Public Sub New()
            Path = Environment.CurrentDirectory
        End Sub

        ''' <summary>Setting a folder that does not exist raises an error and keeps the old one.</summary>
        Public Property Path() As String
            Get
                Return m_Path
            End Get
            Set(ByVal Value As String)
                Dim Full As String = System.IO.Path.GetFullPath(Value)
                If Full.Length > System.IO.Path.GetPathRoot(Full).Length Then
                    Full = Full.TrimEnd(System.IO.Path.DirectorySeparatorChar)
                End If
                Dim Ancestors As New List(Of String)
                Dim Folder As New DirectoryInfo(Full)
                Do Until Folder Is Nothing
                    Ancestors.Insert(0, Folder.FullName)
                    Folder = Folder.Parent
                Loop
                Dim Children As String() = Directory.GetDirectories(Full)
                Array.Sort(Children)
                m_Path = Full
                m_Paths.Clear()
                Items.Clear()
                For Each Entry As String In Ancestors
                    m_Paths.Add(Entry)
                    Items.Add(New String(" "c, 2 * (m_Paths.Count - 1)) & If(m_Paths.Count = 1, Entry, System.IO.Path.GetFileName(Entry)))
                Next
                For Each Entry As String In Children
                    m_Paths.Add(Entry)
                    Items.Add(New String(" "c, 2 * Ancestors.Count) & System.IO.Path.GetFileName(Entry))
                Next
            End Set
        End Property

        Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
            If SelectedIndex >= 0 Then
                Path = m_Paths(SelectedIndex)
            End If
            MyBase.OnDoubleClick(e)
        End Sub
    End Class

End Namespace
