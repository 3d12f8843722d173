Imports System.Reflection
Imports System.Threading
Imports SMUSBVIEW.General

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program as a user does: Main on a UI thread, with a timer that answers the dialogs
''' the program opens and runs the test's body once the main window is up, then closes it.
''' </summary>
Public Module Program
    Public ReadOnly Folder As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c)

    ''' <summary>The dialogs that came up in the last Run: a message box's text, else the form's name.</summary>
    Public ReadOnly Dialogs As New List(Of String)
    Private m_Answers As New Queue(Of Reply)
    Private ReadOnly m_Answered As New HashSet(Of Form)

    ''' <summary>
    ''' Runs the job on a new UI thread, as Main runs on the program's own main thread: it names
    ''' the thread and takes the single-instance mutex, which is free again once the ended run's
    ''' Mutex is collected.
    ''' </summary>
    Private Sub OnUi(ByVal job As Action)
        GC.Collect()
        GC.WaitForPendingFinalizers()
        Dim failure As Exception = Nothing
        Dim ui As New Thread(Sub()
                                 Try
                                     job()
                                 Catch ex As Exception
                                     failure = ex
                                 End Try
                             End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        If Not ui.Join(120000) Then Throw New TimeoutException("The program did not finish.")
        If failure IsNot Nothing Then Throw New Exception(failure.ToString(), failure)
    End Sub

    ''' <summary>
    ''' Deletes what the program keeps beside its exe, so that the next start is a first one.
    ''' </summary>
    Public Sub Fresh()
        For Each name As String In {"SMUSBVIEW.ini", "SMUSBVIEWLog.mdb", "SMUSBVIEWLog.mdb.old"}
            File.Delete(Path.Combine(Folder, name))
        Next
    End Sub

    ''' <summary>
    ''' An answer to a dialog: to a message box, or to one of the program's forms.
    ''' </summary>
    Public Class Reply
        Public ReadOnly ForMessageBox As Boolean
        Public ReadOnly Act As Action(Of Form)
        Public Sub New(ByVal forMessageBox As Boolean, ByVal act As Action(Of Form))
            Me.ForMessageBox = forMessageBox
            Me.Act = act
        End Sub
    End Class

    ''' <summary>
    ''' Starts the program (mdlSMUSBVIEW.Main). A dialog it opens takes the next answer when that
    ''' is for its kind (message box or form), else OK for a message box and Cancel for a form; a
    ''' form that an answer leaves open takes the next one too. When the main window is up, body
    ''' runs in it; then the window is closed as a user closes it. Returns whether body ran.
    ''' </summary>
    Public Function Run(ByVal body As Action(Of frmLog), ByVal ParamArray answers() As Reply) As Boolean
        m_Started = False
        OnUi(Sub()
                 Dialogs.Clear()
                 m_Answers = New Queue(Of Reply)(answers)
                 m_Body = body
                 m_Failure = Nothing
                 g_MainForm = Nothing
                 Using Watch()
                     mdlSMUSBVIEW.Main()
                 End Using
                 ' The program leaves its forms to the finalizer, which would lay them out after GDI+ has
                 ' shut down at the runner's exit.
                 For Each f As Form In m_Answered.Concat({g_MainForm}).Where(Function(x) x IsNot Nothing)
                     f.Dispose()
                 Next
                 m_Answered.Clear()
                 If m_Failure IsNot Nothing Then Throw New Exception(m_Failure.ToString(), m_Failure)
             End Sub)
        Return m_Started
    End Function

    Private m_Started As Boolean
    Private m_Body As Action(Of frmLog)
    Private m_Failure As Exception

    ''' <summary>
    ''' A timer that answers the next dialog, or runs the body once the main window is up. Mono
    ''' does not raise a timer's Tick again while it runs, so each tick watches what it opens
    ''' with a timer of its own.
    ''' </summary>
    Private Function Watch() As System.Windows.Forms.Timer
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                Dim dialog As Form = OpenDialog()
                If dialog IsNot Nothing Then
                    Using Watch()
                        AnswerDialog(dialog)
                    End Using
                ElseIf Not m_Started AndAlso g_MainForm IsNot Nothing AndAlso g_MainForm.Visible Then
                    m_Started = True
                    Using Watch()
                        Try
                            If m_Body IsNot Nothing Then m_Body(g_MainForm)
                        Catch ex As Exception
                            m_Failure = ex
                        End Try
                        If g_MainForm.Visible Then g_MainForm.Close()
                    End Using
                End If
            End Sub
        timer.Start()
        Return timer
    End Function

    Private Function OpenDialog() As Form
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If f.Modal AndAlso f.Visible AndAlso f IsNot g_MainForm AndAlso Not m_Answered.Contains(f) Then Return f
        Next
        Return Nothing
    End Function

    Private Sub AnswerDialog(ByVal dialog As Form)
        m_Answered.Add(dialog)
        Dim text As Object = dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(dialog)
        Dialogs.Add(If(text, dialog.Name))
        If m_Answers.Count > 0 AndAlso m_Answers.Peek().ForMessageBox = (text IsNot Nothing) Then
            m_Answers.Dequeue().Act(dialog)
            If dialog.DialogResult = DialogResult.None Then m_Answered.Remove(dialog)
        Else
            dialog.DialogResult = If(text Is Nothing, DialogResult.Cancel, DialogResult.OK)
        End If
    End Sub

    ''' <summary>Answers a message box with the given button.</summary>
    Public Function Press(ByVal result As DialogResult) As Reply
        Return New Reply(True, Sub(f) f.DialogResult = result)
    End Function

    ''' <summary>Answers a form with its own code.</summary>
    Public Function Answer(ByVal act As Action(Of Form)) As Reply
        Return New Reply(False, act)
    End Function

    ''' <summary>Clicks the form's OK button.</summary>
    Public Function Accept() As Reply
        Return Answer(Sub(f) CType(f.AcceptButton, Button).PerformClick())
    End Function

    Public Function CancelForm() As Reply
        Return Answer(Sub(f) f.DialogResult = DialogResult.Cancel)
    End Function

    ''' <summary>Types the text into the form's password box and clicks its OK button.</summary>
    Public Function Type(ByVal text As String) As Reply
        Return Answer(Sub(f)
                          f.Controls.Find("txtPassword", True)(0).Text = text
                          CType(f.AcceptButton, Button).PerformClick()
                      End Sub)
    End Function

    Public Function Message(ByVal name As String) As String
        Return g_ClsAppMessage.GetMessage(name)
    End Function

    ''' <summary>Raises a control's event the way a user's action does, through its protected On... method.</summary>
    Public Sub Raise(ByVal target As Control, ByVal onEvent As String, ByVal e As EventArgs)
        target.GetType().GetMethod(onEvent, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(target, {e})
    End Sub

    Public Sub PressKey(ByVal target As Control, ByVal key As Keys)
        Raise(target, "OnKeyDown", New KeyEventArgs(key))
    End Sub

    ''' <summary>The node at a path of node texts, such as "S1\CALIBRATION\2020/05".</summary>
    Public Function Node(ByVal f As frmLog, ByVal fullPath As String) As TreeNode
        Dim nodes As TreeNodeCollection = f.tvwHistory.Nodes
        Dim found As TreeNode = Nothing
        For Each part As String In fullPath.Split("\"c)
            found = nodes.Cast(Of TreeNode)().First(Function(n) n.Text = part)
            nodes = found.Nodes
        Next
        Return found
    End Function

    ''' <summary>Every node path of the tree, depth first.</summary>
    Public Function Paths(ByVal f As frmLog) As String()
        Dim all As New List(Of String)
        Dim walk As Action(Of TreeNodeCollection) = Nothing
        walk = Sub(nodes)
                   For Each n As TreeNode In nodes
                       all.Add(n.FullPath)
                       walk(n.Nodes)
                   Next
               End Sub
        walk(f.tvwHistory.Nodes)
        Return all.ToArray()
    End Function

    ''' <summary>The texts of a list's rows, each row's cells joined by "|".</summary>
    Public Function Rows(ByVal list As ListView) As String()
        Return list.Items.Cast(Of ListViewItem)().Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))).ToArray()
    End Function

    ''' <summary>Uses the log database through the program's own OleDbCon, then disconnects.</summary>
    Public Function Database(Of T)(ByVal use As Func(Of OleDbCon, T)) As T
        Dim con As New OleDbCon(g_LogDataLocation, MDB_PASSWORD, SQL_RETRY_INTERVAL, SQL_RETRY_TIMES)
        Try
            Return use(con)
        Finally
            con.Disconnect()
        End Try
    End Function

    Public Function Scalar(ByVal sql As String) As Object
        Return Database(Function(con) con.SelectSqlScalar(sql))
    End Function

    Public Function Count(Optional ByVal where As String = "") As Integer
        Return CInt(Scalar("SELECT COUNT(*) FROM USB " & where))
    End Function
End Module
