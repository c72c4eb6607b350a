' The form shares file numbers and the program's folder, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program as Main does, on a thread of its own, and answers the message boxes it shows.
''' </summary>
Friend Module Harness
    ''' <summary>Every message box of the last run, as its caption, ": " and its text.</summary>
    Public Messages As New List(Of String)
    Private ReadOnly Answers As New Queue(Of String)

    Public ReadOnly Property AppPath() As String
        Get
            Return WallFloorEditor.Constants.AppPath
        End Get
    End Property

    ''' <summary>The buttons ("Yes", "No") that the next message boxes get, in turn; any other gets its first.</summary>
    Public Sub Answer(ByVal ParamArray Buttons() As String)
        For Each Button As String In Buttons
            Answers.Enqueue(Button)
        Next
    End Sub

    ''' <summary>
    ''' Writes Options.txt (Nothing: removes it) and empties the cache, starts the program through
    ''' frmMain.Main, runs Body on the main form once it shows, then closes the form.
    ''' </summary>
    Public Sub Run(ByVal Options As String, ByVal Body As Action(Of frmMain))
        Dim OptionsFile As String = Path.Combine(AppPath, "Options.txt")
        File.Delete(OptionsFile)
        If Options IsNot Nothing Then
            File.WriteAllText(OptionsFile, Options)
        End If
        For Each Thumbnail As String In Directory.GetFiles(Path.Combine(AppPath, "Cache"))
            File.Delete(Thumbnail)
        Next
        Messages.Clear()
        Dim Failure As Exception = Nothing
        Dim Program As New Thread(
            Sub()
                ' Two timers, since Mono does not tick a timer again while its own handler runs.
                Dim Answerer As New System.Windows.Forms.Timer With {.Interval = 50}
                Dim Starter As New System.Windows.Forms.Timer With {.Interval = 50}
                AddHandler Answerer.Tick,
                    Sub()
                        If OpenMessageBox() IsNot Nothing Then AnswerBox(OpenMessageBox())
                    End Sub
                AddHandler Starter.Tick,
                    Sub()
                        Dim Main As frmMain = Application.OpenForms.OfType(Of frmMain)().FirstOrDefault()
                        ' Not inside a dialog, such as the message that the form's Load shows.
                        If Main Is Nothing OrElse Not Main.Visible OrElse Environment.StackTrace.Contains("ShowDialog") Then Return
                        Starter.Stop()
                        Try
                            Body(Main)
                        Catch Problem As Exception
                            Failure = Problem
                        End Try
                        Main.Close()
                    End Sub
                Answerer.Start()
                Starter.Start()
                frmMain.Main()
                Answerer.Dispose()
                Starter.Dispose()
            End Sub)
        Program.IsBackground = True
        Program.SetApartmentState(ApartmentState.STA)
        Program.Start()
        If Not Program.Join(TimeSpan.FromMinutes(3)) Then
            Throw New TimeoutException("The program did not close; messages: " & String.Join(" | ", Messages))
        End If
        Answers.Clear()
        If Failure IsNot Nothing Then
            ExceptionDispatchInfo.Capture(Failure).Throw()
        End If
    End Sub

    Private Function OpenMessageBox() As Form
        Return Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(Open) Open.GetType().Name = "MessageBoxForm")
    End Function

    Private Sub AnswerBox(ByVal Box As Form)
        Dim Text As Object = Box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Box)
        Messages.Add(Box.Text & ": " & CStr(Text))
        Dim Buttons As List(Of Button) = Box.Controls.OfType(Of Button)().ToList()
        Dim Wanted As String = If(Answers.Count > 0, Answers.Dequeue(), Buttons(0).Text)
        Buttons.First(Function(Choice) Choice.Text.Replace("&", "") = Wanted).PerformClick()
    End Sub

    ''' <summary>Double-clicks the control as the mouse would.</summary>
    Public Sub DoubleClick(ByVal Target As Control)
        GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Target, {EventArgs.Empty})
    End Sub

    ''' <summary>Lists the folder's packages and loads the one named, as a double-click does.</summary>
    Public Sub Load(ByVal Main As frmMain, ByVal Name As String)
        Main.cmdLoadDir.PerformClick()
        Main.lstRecursive.SelectedItem = Name
        DoubleClick(Main.lstRecursive)
    End Sub

    ''' <summary>A new empty folder for the packages of one test.</summary>
    Public Function NewFolder() As String
        Dim Folder As String = Path.Combine(Path.GetTempPath(), "wfe-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        Return Folder
    End Function

    ''' <summary>An Options.txt whose downloads folder is Folder.</summary>
    Public Function OptionsFor(ByVal Folder As String) As String
        Return Folder & vbCrLf & "0" & vbCrLf & "" & vbCrLf
    End Function
End Module
