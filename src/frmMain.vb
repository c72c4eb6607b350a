' Declares a Windows Forms window whose fields hold its list boxes, text boxes, radio buttons,
' file and folder dialogs and VB6 compatibility drive and directory lists, plus a shared
' default-instance slot. The constructor fills that slot only while it is empty, picking the new
' instance either because an initializing flag is set or because this class declares the assembly
' entry point, and only then builds the controls through InitializeComponent. Main is a
' single-threaded-apartment entry point that creates one form and runs the message loop on it
' until it closes.
Imports System.Drawing.Imaging
Imports System.Drawing
Imports DevIL

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	''' <summary>
	''' Runs the base Form constructor first, then the default-instance check, then designer setup;
	''' the check reads no controls, so it can come before they exist.
	''' </summary>
	Public Sub New()
		MyBase.New()
		' An existing default instance is kept, so later forms never replace the first one
		' registered.
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				' Any exception while reading the entry point, such as a null EntryPoint when the
				' assembly has none, is swallowed and leaves the slot empty.
				Try
					'For the start-up form, the first instance created is the default instance.
					If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
						m_vb6FormDefInstance = Me
					End If
				Catch
				End Try
			End If
		End If
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Only an explicit dispose releases the component container; a finalizer call with
		' Disposing False skips managed objects and goes straight to the base.
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' Base disposal runs last and in both cases, so the window handle and child controls are
		' released after the container.
		MyBase.Dispose(Disposing)
	End Sub
	
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Private Shared m_vb6FormDefInstance As frmMain
	''' <summary>
	''' When True, the next constructed instance becomes the default whichever class holds the entry
	''' point.
	''' </summary>
	Private Shared m_InitializingDefInstance As Boolean
#End Region

	''' <summary>
	''' STAThread is needed because Windows Forms and common dialogs such as the folder browser
	''' require a single-threaded apartment.
	''' </summary>
	<System.STAThread()> Public Shared Sub Main()
		' Blocks until this form closes, after which the process can exit.
		Application.Run(New frmMain())
	End Sub

	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents chkWarningOff As System.Windows.Forms.CheckBox
	Public WithEvents cmdExit As System.Windows.Forms.Button
	Friend WithEvents txtResourceCount As System.Windows.Forms.TextBox
	Friend WithEvents txtIndexSize As System.Windows.Forms.TextBox
	Public WithEvents lstSize As System.Windows.Forms.ListBox
	Public WithEvents lstOffset As System.Windows.Forms.ListBox
	Friend WithEvents lstResources As System.Windows.Forms.ListBox
	Friend WithEvents lstGroups As System.Windows.Forms.ListBox
	Friend WithEvents lstInstance As System.Windows.Forms.ListBox
	Friend WithEvents lstInstance2 As System.Windows.Forms.ListBox
	Friend WithEvents txtPackagePath As System.Windows.Forms.TextBox
	Friend WithEvents lstDatFileNames As System.Windows.Forms.ListBox
	Friend WithEvents txtThumbDir As System.Windows.Forms.TextBox
	Friend WithEvents cmdFindThumbDir As System.Windows.Forms.Button
	Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
	Friend WithEvents cdlOpenFile As System.Windows.Forms.OpenFileDialog
	Friend WithEvents cdlSaveFile As System.Windows.Forms.SaveFileDialog
	Friend WithEvents DriveListBox1 As Microsoft.VisualBasic.Compatibility.VB6.DriveListBox
	Friend WithEvents DirListBox1 As Microsoft.VisualBasic.Compatibility.VB6.DirListBox
	Friend WithEvents txtName As System.Windows.Forms.TextBox
	Friend WithEvents txtDesc As System.Windows.Forms.TextBox
	Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents rdoCarpet As System.Windows.Forms.RadioButton
	Friend WithEvents rdoWood As System.Windows.Forms.RadioButton
	Friend WithEvents rdoLino As System.Windows.Forms.RadioButton
	Friend WithEvents rdoStone As System.Windows.Forms.RadioButton
	Friend WithEvents rdoTile As System.Windows.Forms.RadioButton
	Friend WithEvents rdoBrick As System.Windows.Forms.RadioButton
	Friend WithEvents rdoPoured As System.Windows.Forms.RadioButton
	Friend WithEvents rdoMisc As System.Windows.Forms.RadioButton
	Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
	Friend WithEvents rdoPanelWall As System.Windows.Forms.RadioButton
	Friend WithEvents rdoTileWall As System.Windows.Forms.RadioButton
	Friend WithEvents rdoWallPaper As System.Windows.Forms.RadioButton
	Friend WithEvents rdoPaintWall As System.Windows.Forms.RadioButton
	Friend WithEvents rdoPouredWall As System.Windows.Forms.RadioButton
	Friend WithEvents rdoSidingWall As System.Windows.Forms.RadioButton
	Friend WithEvents rdoMasonWall As System.Windows.Forms.RadioButton
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
