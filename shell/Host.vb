Imports System.Configuration
Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface.Constants
Imports TALMEBEX.StandIns

Namespace TALMEBEX.Shell
    Public Module Host
        <STAThread>
        Public Sub Main()
            Application.EnableVisualStyles()
            ' Application.Run shows the form that Start returns and runs until it closes. Each of
            ' the two configuration settings is Nothing when its key is absent.
            Application.Run(Start(StandInData.Current, ConfigurationManager.AppSettings("MailPickupFolder"), ConfigurationManager.AppSettings("ReportLog")))
        End Sub

        ''' <summary>
        ''' Builds the root WorkItem with the translator service and the stand-ins, the window, and
        ''' loads the module through ModuleInit; the window opens on Search Users.
        ''' </summary>
        Public Function Start(data As StandInData, mailPickupFolder As String, reportLog As String) As ShellForm
            ' The services are registered before AddNew builds the form and the module, so
            ' anything those request from the WorkItem is already there.
            Dim root As New WorkItem
            root.Services.Add(Of Infrastructure.Interface.Services.IEntityTranslatorService)(New Infrastructure.Library.EntityTranslators.EntityTranslatorService)
            root.Services.Add(Of SystemAdminProxyService.ISystemAdminProxyService)(New StandIns.SystemAdminProxyService(data, mailPickupFolder))
            root.Services.Add(Of LAClinicCountiesController.Interface.Services.ILocalAgencyService)(New LocalAgencyService(data))
            root.Services.Add(Of CodeController.Interface.Services.ICodeService)(New CodeService(data))
            root.Services.Add(Of ErrorMessageController.Interface.Services.IErrorMessageService)(New ErrorMessageService(data))
            root.Services.Add(Of UserController.Interface.Services.IUserService)(New UserService(data))
            root.Services.Add(Of SystemParameterController.Interface.Services.ISystemParameterService)(New SystemParameterService(data))
            root.Services.Add(Of LoginController.Interface.Services.ILoginService)(New LoginController.Services.LoginService)
            root.Services.Add(Of SecurityController.Interface.Services.ISecurityService)(New SecurityService(data))
            root.Services.Add(Of UIOutPutController.Interface.Services.IUIOutputService)(New UIOutputService(reportLog))
            ' AddNew creates the form inside the root WorkItem. That lets the WorkItem connect the
            ' form's EventPublication and EventSubscription members to the event broker.
            Dim shell As ShellForm = root.Items.AddNew(Of ShellForm)()
            ' Registering the form as IShell happens before ModuleInit.Load, so presenters built
            ' during the load already find the shell through Presenter.Shell.
            root.Services.Add(Of IShell)(shell)
            root.Items.AddNew(Of SystemWide.SearchUsers.ModuleInit)().Load()
            Return shell
        End Function
    End Module

    ''' <summary>
    ''' The host window: navigation tree, workspace, Save task, message pane and status line.
    ''' </summary>
    Public Class ShellForm
        Inherits Form
        Implements IShell

        ''' <summary>
        ''' This is the parent node's key. It never opens a view itself, because AfterSelect only
        ''' navigates from nodes without children.
        ''' </summary>
        Private Const UserDetailsKey As String = "nodeUserDetails"
        Private ReadOnly _navigation As New TreeView With {.Dock = DockStyle.Left, .Width = 200, .HideSelection = False}
        Public ReadOnly Workspace As New Panel With {.Dock = DockStyle.Fill, .AutoScroll = True}
        Private ReadOnly _tasks As New ToolStrip
        ''' <summary>
        ''' The button stays hidden until SetSaveTask receives a save function.
        ''' </summary>
        Private ReadOnly _saveTask As New ToolStripButton With {.Visible = False}
        Private ReadOnly _messages As New ListBox With {.Dock = DockStyle.Bottom, .Height = 70}
        Private ReadOnly _status As New ToolStripStatusLabel("Ready")
        ''' <summary>
        ''' The button click calls this function and ignores its Boolean result.
        ''' </summary>
        Private _save As Func(Of Boolean)
        ''' <summary>
        ''' This is True only while SelectNodeOf moves the selection, so the selection handlers
        ''' neither veto nor navigate for that programmatic change.
        ''' </summary>
        Private _switching As Boolean

        ''' <summary>
        ''' Every topic is published globally. CloseYourView and Close carry an EventArgs(Of
        ''' Boolean) that starts True, and any subscriber refuses by setting Data to False.
        ''' </summary>
        <EventPublication(EventTopicNames.UserDetails, PublicationScope.Global)>
        Public Event UserDetails As EventHandler
        <EventPublication(EventTopicNames.CloseYourView, PublicationScope.Global)>
        Public Event CloseYourView As EventHandler(Of EventArgs(Of Boolean))
        <EventPublication(EventTopicNames.Close, PublicationScope.Global)>
        Public Event CloseAll As EventHandler(Of EventArgs(Of Boolean))
        <EventPublication(EventTopicNames.ShowView, PublicationScope.Global)>
        Public Event ShowView As EventHandler(Of EventArgs(Of String))

        Public Sub New()
            Text = "User Administration"
            Size = New Size(1040, 680)
            ' Node names are the command names. Navigate passes them on as view names, and Find
            ' locates nodes by them.
            _navigation.Nodes.Add(CommandNames.SearchUsers, CommandNames.SearchUsers)
            _navigation.Nodes.Add(CommandNames.NewUser, CommandNames.NewUser)
            Dim details As TreeNode = _navigation.Nodes.Add(UserDetailsKey, "User Details")
            details.Nodes.Add(CommandNames.UserProperties, CommandNames.UserProperties)
            details.Nodes.Add(CommandNames.UserClinicPermissions, CommandNames.UserClinicPermissions)
            _navigation.ExpandAll()
            ' The User Details branch starts off, with Tag "off" and grey text, until a
            ' ToggleTreeviewNode event turns it on.
            SetNode(UserDetailsKey, False)
            _tasks.Items.Add(_saveTask)
            Dim statusLine As New StatusStrip
            statusLine.Items.Add(_status)
            Controls.Add(Workspace)
            Controls.Add(_messages)
            Controls.Add(_navigation)
            Controls.Add(_tasks)
            Controls.Add(statusLine)
            AddHandler _saveTask.Click, Sub() _save?.Invoke()
            ' Selecting a node that is off, or that has an ancestor that is off, is cancelled
            ' unless SelectNodeOf is setting it. For example, while User Details is off, a click
            ' on User Properties is cancelled because NodeOn walks up to the parent's Tag.
            AddHandler _navigation.BeforeSelect, Sub(sender, e) e.Cancel = Not _switching AndAlso Not NodeOn(e.Node)
            ' Only leaf nodes navigate. When the open view refuses to close, the selection returns
            ' to the node of the first form in the workspace, or to no node.
            AddHandler _navigation.AfterSelect, Sub(sender, e) If Not _switching AndAlso e.Node.Nodes.Count = 0 AndAlso Not Navigate(e.Node.Name) Then SelectNodeOf(Workspace.Controls.OfType(Of Form)().FirstOrDefault())
        End Sub

        Private Shared Function NodeOn(node As TreeNode) As Boolean
            ' A node counts as on only when neither it nor any of its ancestors carries a Tag.
            Return node.Tag Is Nothing AndAlso (node.Parent Is Nothing OrElse NodeOn(node.Parent))
        End Function

        Private Sub SetNode(key As String, value As Boolean)
            ' Find searches the whole tree, and every node with this key is switched.
            For Each node As TreeNode In _navigation.Nodes.Find(key, True)
                node.Tag = If(value, Nothing, "off")
                node.ForeColor = If(value, SystemColors.WindowText, SystemColors.GrayText)
            Next
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            ' Selecting Search Users fires AfterSelect, and its Navigate call opens the first
            ' view.
            _navigation.SelectedNode = _navigation.Nodes(CommandNames.SearchUsers)
        End Sub

        ''' <summary>
        ''' Asks the open view to close, and shows the named view only if it did. The views under
        ''' User Details are told first.
        ''' </summary>
        Public Function Navigate(viewName As String) As Boolean
            ' UserDetails is raised before the close request, and only when the named node is a
            ' child node.
            If _navigation.Nodes.Find(viewName, True).Any(Function(node) node.Parent IsNot Nothing) Then RaiseEvent UserDetails(Me, EventArgs.Empty)
            ' With no subscriber, Data stays True, so the view is always shown.
            Dim close As New EventArgs(Of Boolean)(True)
            RaiseEvent CloseYourView(Me, close)
            ' The return value tells AfterSelect whether to put the old selection back.
            If close.Data Then RaiseEvent ShowView(Me, New EventArgs(Of String)(viewName))
            Return close.Data
        End Function

        Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
            Dim close As New EventArgs(Of Boolean)(True)
            RaiseEvent CloseAll(Me, close)
            ' The same veto applies to the window: if any subscriber sets Data to False, the
            ' window stays open.
            e.Cancel = Not close.Data
            MyBase.OnFormClosing(e)
        End Sub

        Public Sub ShowInWorkspace(view As Object) Implements IShell.Show
            ' The view must be a Form, or this cast throws.
            Dim form As Form = CType(view, Form)
            ' A Form can sit inside a Panel only once TopLevel is False.
            form.TopLevel = False
            form.Dock = DockStyle.Fill
            Workspace.Controls.Add(form)
            form.Show()
            SelectNodeOf(form)
        End Sub

        ''' <summary>
        ''' Marks the open view's node, or none when the view names none, without opening it again:
        ''' a click on any other node then opens that view.
        ''' </summary>
        Private Sub SelectNodeOf(view As Form)
            _switching = True
            ' The node is found by the view's Text. For example, a view titled "User Properties"
            ' selects that child node. Text that matches no key, empty Text or no view leaves no
            ' node selected.
            _navigation.SelectedNode = If(view Is Nothing OrElse String.IsNullOrEmpty(view.Text), Nothing, _navigation.Nodes.Find(view.Text, True).FirstOrDefault())
            _switching = False
        End Sub

        Public Sub RemoveFromWorkspace(view As Object) Implements IShell.Close
            ' This only takes the control out of the panel; the form is not disposed here.
            Workspace.Controls.Remove(CType(view, Control))
        End Sub

        Public Sub SetSaveTask(text As String, save As Func(Of Boolean)) Implements IShell.SetSaveTask
            _save = save
            _saveTask.Text = text
            ' Passing Nothing for save hides the button.
            _saveTask.Visible = save IsNot Nothing
        End Sub

        Public Sub ShowSystemMessage(visible As Boolean) Implements IShell.ShowSystemMessage
            ' Passing True does nothing here; passing False empties the message list.
            If Not visible Then _messages.Items.Clear()
        End Sub

        ''' <summary>
        ''' ThreadOption.UserInterface delivers the event on the UI thread, so the list can be
        ''' changed here.
        ''' </summary>
        <EventSubscription(EventTopicNames.ShowMessages, Thread:=ThreadOption.UserInterface)>
        Public Sub OnShowMessages(sender As Object, e As EventArgs(Of ClientList(Of cErrorMessage)))
            _messages.Items.Clear()
            For Each message As cErrorMessage In e.Data
                ' Each message's PublicErrorDc replaces whatever the list showed before.
                _messages.Items.Add(message.PublicErrorDc)
            Next
        End Sub

        <EventSubscription(EventTopicNames.StatusUpdate, Thread:=ThreadOption.UserInterface)>
        Public Sub OnStatusUpdate(sender As Object, e As EventArgs(Of String))
            _status.Text = e.Data
        End Sub

        <EventSubscription(EventTopicNames.ToggleTreeviewNode, Thread:=ThreadOption.UserInterface)>
        Public Sub OnToggleTreeviewNode(sender As Object, e As EventArgs(Of String, Boolean))
            ' First is a node key; Second set to True turns that node on, and False turns it off.
            SetNode(e.First, e.Second)
        End Sub
    End Class
End Namespace
