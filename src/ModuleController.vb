Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.SystemWide.SearchUsers.Constants

''' <summary>
''' Keeps one WorkItem for the module's three views, so its State hands the chosen user from one
''' view to the next, and shows in the host's workspace the view the host's navigation asks for.
''' </summary>
Public Class ModuleController
    Private ReadOnly _workItem As WorkItem

    Public Sub New(<ServiceDependency()> ByVal parentWorkItem As WorkItem)
        _workItem = New WorkItem(parentWorkItem)
    End Sub

    <EventPublication(EventTopicNames.CloseYourView, PublicationScope.Global)>
    Public Event CloseYourView As EventHandler(Of EventArgs(Of Boolean))

    <EventSubscription(EventTopicNames.ShowView, Thread:=ThreadOption.UserInterface)>
    Public Sub OnShowView(ByVal sender As Object, ByVal e As EventArgs(Of String))
        Dim view As Object
        Select Case e.Data
            Case CommandNames.SearchUsers
                view = _workItem.Items.AddNew(Of SearchUsers)()
            Case CommandNames.NewUser
                _workItem.State(WorkItemStateNames.User_DatasetEntity) = Nothing
                view = _workItem.Items.AddNew(Of NewUserorSearchResults)()
            Case CommandNames.UserProperties
                view = _workItem.Items.AddNew(Of NewUserorSearchResults)()
            Case CommandNames.UserClinicPermissions
                view = _workItem.Items.AddNew(Of UserClinicPermissions)()
            Case Else
                Return
        End Select
        ' NewUserorSearchResults serves two views and names neither: it takes the name it is shown as.
        If TypeOf view Is NewUserorSearchResults Then CType(view, NewUserorSearchResults).HeaderText = e.Data
        _workItem.Services.Get(Of IShell)(True).Show(view)
    End Sub

    ''' <summary>
    ''' A user chosen in Search Users: the open view is asked to close, which hands the user on
    ''' in State, and User Properties opens for that user.
    ''' </summary>
    <EventSubscription(EventTopicNames.SetNewUserID, Thread:=ThreadOption.UserInterface)>
    Public Sub OnSetNewUserID(ByVal sender As Object, ByVal e As EventArgs(Of Guid))
        Dim close As New EventArgs(Of Boolean)(True)
        RaiseEvent CloseYourView(Me, close)
        If close.Data Then OnShowView(Me, New EventArgs(Of String)(CommandNames.UserProperties))
    End Sub
End Class
