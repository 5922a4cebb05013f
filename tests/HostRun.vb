Imports System.IO
Imports System.Reflection
Imports TALMEBEX.Shell
Imports TALMEBEX.StandIns

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The host as Sub Main starts it, on fresh stand-in data, with its window shown; message boxes
''' that a step opens are answered by the test.
''' </summary>
Public Class HostRun
    Implements IDisposable

    Public ReadOnly Data As StandInData
    Public ReadOnly Shell As ShellForm
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "useradmin-" & Guid.NewGuid().ToString("N"))

    Private ReadOnly _failures As New List(Of Exception)
    Private ReadOnly _failed As Threading.ThreadExceptionEventHandler = Sub(sender, e) _failures.Add(e.Exception)

    Public Sub New()
        AddHandler Application.ThreadException, _failed
        Directory.CreateDirectory(Folder)
        Data = StandInData.Load(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "StandInData.xml"))
        StandInData.Current = Data
        Shell = Host.Start(Data, Path.Combine(Folder, "mail"), Path.Combine(Folder, "reports.log"))
        Shell.Show()
        Application.DoEvents()
    End Sub

    ''' <summary>The view shown in the workspace.</summary>
    Public Function View(Of T As Form)() As T
        Return Shell.Workspace.Controls.OfType(Of T)().Single()
    End Function

    Public Function Messages() As String()
        Return Shell.Controls.OfType(Of ListBox)().Single().Items.Cast(Of String)().ToArray()
    End Function

    ''' <summary>Whether the navigation node with the key can be chosen.</summary>
    Public Function NodeOn(key As String) As Boolean
        Dim tree As TreeView = Shell.Controls.OfType(Of TreeView)().Single()
        Return tree.Nodes.Find(key, True).Single().Tag Is Nothing
    End Function

    ''' <summary>Opens the user's properties from Search Users, as a user does with the User ID link.</summary>
    Public Function OpenUser(userID As String) As SystemWide.SearchUsers.NewUserorSearchResults
        Dim search As SystemWide.SearchUsers.SearchUsers = View(Of SystemWide.SearchUsers.SearchUsers)()
        search.txtUserID.Text = userID
        search.btnSearch.PerformClick()
        search.grdSearchResults.CurrentCell = search.grdSearchResults(0, 0)
        Raise(search.grdSearchResults, "OnCellClick", New DataGridViewCellEventArgs(0, 0))
        Return View(Of SystemWide.SearchUsers.NewUserorSearchResults)()
    End Function

    ''' <summary>Types into the view's boxes: each edit is handed to the bound record as focus leaves.</summary>
    Public Shared Sub Edit(view As Form, ParamArray edits As Tuple(Of Control, Object)())
        For Each edit As Tuple(Of Control, Object) In edits
            If TypeOf edit.Item1 Is ComboBox Then CType(edit.Item1, ComboBox).SelectedValue = edit.Item2 Else edit.Item1.Text = CStr(edit.Item2)
            For Each binding As Binding In edit.Item1.DataBindings
                binding.WriteValue()
            Next
        Next
        Application.DoEvents()
    End Sub

    ''' <summary>Clicks the host's Save task.</summary>
    Public Sub Save()
        Shell.Controls.OfType(Of ToolStrip)().Single(Function(strip) TypeOf strip IsNot StatusStrip).Items(0).PerformClick()
        Application.DoEvents()
    End Sub

    Public Function Staff(userID As String) As Services.SystemAdministration.BusinessObjects.StaffPerson
        Return Data.Staff.Single(Function(person) person.UserID = userID)
    End Function

    ''' <summary>
    ''' Runs the step; each message box it opens is answered with the next answer (OK when none
    ''' is left). Gives the texts of the boxes in order.
    ''' </summary>
    Public Shared Function Answering(stepToRun As Action, ParamArray answers As DialogResult()) As List(Of String)
        Dim shown As New List(Of String)
        Dim pending As New Queue(Of DialogResult)(answers)
        Dim timer As New Timer With {.Interval = 30}
        AddHandler timer.Tick,
            Sub()
                For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name.Contains("MessageBox")).ToList()
                    Dim text As FieldInfo = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                    shown.Add(CStr(text.GetValue(box)))
                    box.DialogResult = If(pending.Count > 0, pending.Dequeue(), DialogResult.OK)
                Next
            End Sub
        timer.Start()
        Try
            stepToRun()
        Finally
            timer.Dispose()
        End Try
        Return shown
    End Function

    ''' <summary>Runs the step with the named time zone as the local one.</summary>
    Public Shared Sub InTimeZone(zone As String, stepToRun As Action)
        Dim before As String = Environment.GetEnvironmentVariable("TZ")
        Environment.SetEnvironmentVariable("TZ", zone)
        TimeZoneInfo.ClearCachedData()
        Try
            stepToRun()
        Finally
            Environment.SetEnvironmentVariable("TZ", before)
            TimeZoneInfo.ClearCachedData()
        End Try
    End Sub

    ''' <summary>Calls a control's protected On... method, as the control does when the user acts.</summary>
    Public Shared Sub Raise(control As Object, method As String, e As EventArgs)
        control.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(control, {e})
        Application.DoEvents()
    End Sub

    ''' <summary>Fails with the first exception the window's event handlers threw.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveHandler Application.ThreadException, _failed
        Shell.Dispose()
        If _failures.Count > 0 Then Throw New AggregateException(_failures)
        Directory.Delete(Folder, True)
    End Sub
End Class
