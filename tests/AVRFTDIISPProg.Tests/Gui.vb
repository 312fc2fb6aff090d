Imports System.Reflection
Imports System.Threading

''' <summary>
''' Runs the program's forms in this process on one UI thread, as the program joins them (the
''' default instances of My.Forms), and answers their modal windows: a queued reply takes the next
''' one of its kind; a message box with no reply queued is confirmed with its first button. The
''' texts of all message boxes are kept in Messages.
''' </summary>
Friend Module Gui
    Private Host As Control
    Private ReadOnly Replies As New Queue(Of KeyValuePair(Of Boolean, Action(Of Form)))
    Private ReadOnly Seen As New HashSet(Of Form)
    Private ReadOnly Waiting As New Dictionary(Of Form, Integer)
    Public ReadOnly Messages As New List(Of String)

    Public ReadOnly Property Forms As Global.AVR_FTDI_ISP_Prog.My.MyProject.MyForms
        Get
            Return Global.AVR_FTDI_ISP_Prog.My.MyProject.Forms
        End Get
    End Property

    ''' <summary>
    ''' Runs Action on the UI thread and waits for it.
    ''' </summary>
    Public Sub Run(ByVal Action As Action)
        If Host Is Nothing Then Start()
        Dim Failure As Exception = Nothing
        Dim Finished As IAsyncResult = Host.BeginInvoke(New MethodInvoker(
            Sub()
                Try
                    Action()
                Catch ex As Exception
                    Failure = ex
                End Try
            End Sub))
        If Not Finished.AsyncWaitHandle.WaitOne(120000) Then Throw New TimeoutException("UI blockiert")
        If Failure IsNot Nothing Then Throw New TargetInvocationException(Failure)
    End Sub

    Public Function Read(Of T)(ByVal Getter As Func(Of T)) As T
        Dim Value As T
        Run(Sub() Value = Getter())
        Return Value
    End Function

    ''' <summary>
    ''' Waits until Condition holds on the UI thread; False after the timeout.
    ''' </summary>
    Public Function WaitFor(ByVal Condition As Func(Of Boolean), Optional ByVal Seconds As Integer = 30) As Boolean
        Dim Limit As Date = Now.AddSeconds(Seconds)
        Do
            If Read(Condition) Then Return True
            Thread.Sleep(100)
        Loop While Now < Limit
        Return False
    End Function

    ''' <summary>
    ''' The next message box is answered with the button of that text.
    ''' </summary>
    Public Sub Reply(ByVal Button As String)
        SyncLock Replies
            Replies.Enqueue(New KeyValuePair(Of Boolean, Action(Of Form))(True,
                Sub(F) MessageButtons(F).First(Function(B) B IsNot Nothing AndAlso B.Text = Button).PerformClick()))
        End SyncLock
    End Sub

    ''' <summary>
    ''' The next modal window that is not a message box is handed to Action.
    ''' </summary>
    Public Sub Fill(ByVal Action As Action(Of Form))
        SyncLock Replies
            Replies.Enqueue(New KeyValuePair(Of Boolean, Action(Of Form))(False, Action))
        End SyncLock
    End Sub

    ''' <summary>
    ''' The next InputBox gets Text and OK.
    ''' </summary>
    Public Sub Answer(ByVal Text As String)
        Fill(Sub(F)
                 F.Controls.OfType(Of TextBox).First().Text = Text
                 F.Controls.OfType(Of Button).First(Function(B) B.Text = "OK").PerformClick()
             End Sub)
    End Sub

    ''' <summary>
    ''' The next file dialog gets Path and its Open or Save button.
    ''' </summary>
    Public Sub PickFile(ByVal Path As String)
        Fill(Sub(F)
                 Find(Of ComboBox)(F, Function(C) C.Parent Is F AndAlso C.DropDownStyle = ComboBoxStyle.DropDown).Text = Path
                 Find(Of Button)(F, Function(B) B.Text = "Open" Or B.Text = "Save").PerformClick()
             End Sub)
    End Sub

    ''' <summary>
    ''' Drops the replies a failed step left unused.
    ''' </summary>
    Public Sub Forget()
        SyncLock Replies
            Replies.Clear()
        End SyncLock
    End Sub

    Private Function Find(Of T As Control)(ByVal Parent As Control, ByVal Test As Func(Of T, Boolean)) As T
        For Each C As Control In Parent.Controls
            If TypeOf C Is T AndAlso Test(CType(C, T)) Then Return CType(C, T)
            Dim Inner As T = Find(C, Test)
            If Inner IsNot Nothing Then Return Inner
        Next
        Return Nothing
    End Function

    Private Function IsMessage(ByVal F As Form) As Boolean
        Return F.GetType().Name = "MessageBoxForm"
    End Function

    Private Function MessageButtons(ByVal F As Form) As Button()
        Return CType(F.GetType().GetField("buttons", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(F), Button())
    End Function

    Private Sub Start()
        Dim Ready As New ManualResetEvent(False)
        Dim UI As New Thread(
            Sub()
                Host = New Control()
                Host.CreateControl()
                Dim Handle As IntPtr = Host.Handle
                Dim Tick As New Windows.Forms.Timer With {.Interval = 100}
                AddHandler Tick.Tick, AddressOf Answer
                Tick.Start()
                Ready.Set()
                Application.Run()
            End Sub)
        UI.SetApartmentState(ApartmentState.STA)
        UI.IsBackground = True
        UI.Start()
        Ready.WaitOne()
    End Sub

    ''' <summary>
    ''' Looks at the newest modal window; the reply runs from the message loop, not from the tick,
    ''' so the modal windows it opens are answered too.
    ''' </summary>
    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs)
        Dim Open(Application.OpenForms.Count - 1) As Form
        CType(Application.OpenForms, System.Collections.ICollection).CopyTo(Open, 0)
        ' Mono keeps a file dialog's form for its next showing, so the active window comes first.
        Dim F As Form = Form.ActiveForm
        If F Is Nothing OrElse Not F.Modal OrElse Seen.Contains(F) Then F = Open.LastOrDefault(Function(X) X.Modal AndAlso X.Visible AndAlso Not Seen.Contains(X))
        If F Is Nothing Then Exit Sub
        ' A window is answered once it has settled (a file dialog fills its boxes after showing).
        Waiting(F) = If(Waiting.ContainsKey(F), Waiting(F) + 1, 1)
        If Waiting(F) < 4 Then Exit Sub
        Waiting.Remove(F)
        Dim Handler As Action(Of Form) = Nothing
        SyncLock Replies
            If Replies.Count > 0 AndAlso Replies.Peek().Key = IsMessage(F) Then Handler = Replies.Dequeue().Value
        End SyncLock
        If IsMessage(F) Then
            Messages.Add(CStr(F.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(F)))
            If Handler Is Nothing Then Handler = Sub(M) MessageButtons(M).First(Function(B) B IsNot Nothing).PerformClick()
        End If
        If Handler Is Nothing Then Exit Sub
        ' Dialogs are shown again as the same instance, message boxes are new ones. Mono finalizes
        ' the kept message boxes when the process ends, and one with an owner then lays out that
        ' owner after GDI+ has shut down, which ends the runner with an error: they are never
        ' finalized.
        If IsMessage(F) Then
            Seen.Add(F)
            GC.SuppressFinalize(F)
        End If
        Host.BeginInvoke(Handler, F)
    End Sub
End Module
