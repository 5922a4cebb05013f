' Presenter for a staff-user search screen. When the view is ready it loads all local agencies and
' binds the view. Each search calls the system-admin proxy, translates the reply into a client
' entity, rebinds the view and publishes any "no results" messages on the global event broker.
' Picking a user fetches that user's dataset and enables the user-details tree node. Opening user
' properties is gated by a security check. On either close topic, the presenter closes and
' disposes the view and itself. If GetCurrentUser ran before that, it then copies the fetched user
' and _userLAFFID into WorkItem state.
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.SystemAdminProxyService
Imports TALMEBEX.SystemWide.SearchUsers.Interface.BusinessEntities
Imports TALMEBEX.LAClinicCountiesController.Interface.Services
Imports TALMEBEX.LAClinicCountiesController.Interface.BusinessEntities
Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports System.Text
Imports System.Windows.Forms

Public Class SearchUsersPresenter
    Inherits Presenter(Of ISearchUsers)

    Private _systemAdminService As ISystemAdminProxyService
    Private _translator As IEntityTranslatorService
    Private _laService As ILocalAgencyService
    ''' <summary>
    ''' Latest translated search result, exposed through data. raiseErrorMessage reads its list, so
    ''' SearchResult must assign it before calling that method.
    ''' </summary>
    Private _searchUserResultEntity As cUserSearchResultsDatasetEntity
    ''' <summary>
    ''' Set only by GetCurrentUser. Being non-Nothing is what makes CloseMyView hand the user over
    ''' through WorkItem state.
    ''' </summary>
    Private _userPropertyEntity As cUserDatasetEntity
    Private _LocalAgencyData As cLocalAgenciesEntity
    Private _userID As String
    Private _firstName As String
    Private _lastName As String
    Private _localAgencyID As Integer
    Private _strError As StringBuilder
    ''' <summary>
    ''' Untyped value that is never read here. It is copied unchanged into WorkItem state on close,
    ''' alongside the user entity.
    ''' </summary>
    Private _userLAFFID As Object


    ''' <summary>
    ''' Global "ShowMessages" topic. raiseErrorMessage publishes on it after every search, even when
    ''' the list is empty.
    ''' </summary>
    <EventPublication("ShowMessages", PublicationScope.Global)>
    Public Event SendMessages As EventHandler(Of EventArgs(Of ClientList(Of ErrorMessageController.Interface.BusinessEntities.cErrorMessage)))

    Friend Property userID As String
        Get
            Return _userID
        End Get
        Set(value As String)
            _userID = value
        End Set
    End Property

    Friend Property FirstName As String
        Get
            Return _firstName
        End Get
        Set(value As String)
            _firstName = value
        End Set
    End Property

    Friend Property LastName As String
        Get
            Return _lastName
        End Get
        Set(value As String)
            _lastName = value
        End Set
    End Property

    Friend Property LocalAgencyID As Integer
        Get
            Return _localAgencyID
        End Get
        Set(value As Integer)
            _localAgencyID = value
        End Set
    End Property

    Public ReadOnly Property data() As cUserSearchResultsDatasetEntity
        Get
            Return _searchUserResultEntity

        End Get
    End Property

    Public ReadOnly Property localAgencyData() As cLocalAgenciesEntity
        Get
            Return _LocalAgencyData
        End Get
    End Property

    Friend Property userLAFFID() As Object
        Get
            Return _userLAFFID

        End Get
        Set(value As Object)
            _userLAFFID = value
        End Set
    End Property

    ''' <summary>
    ''' Resolves the security service from the WorkItem and returns the permission object for the
    ''' given unit name. raiseEventUserProperties then reads CanAccess from it.
    ''' </summary>
    Public Function Setsecurity(ByVal viewName As String) As Infrastructure.Interface.IUnitAccess

        Dim securityService As TALMEBEX.SecurityController.Interface.Services.ISecurityService = Me.WorkItem.Services.Get(Of TALMEBEX.SecurityController.Interface.Services.ISecurityService)(True)

        Return securityService.GetUnitPermission(viewName)
    End Function

    Public Sub New(<ServiceDependency()> ByVal systemAdminService As ISystemAdminProxyService, _
                   <ServiceDependency()> ByVal translator As IEntityTranslatorService, _
                   <ServiceDependency()> ByVal laService As ILocalAgencyService)

        _translator = translator
        _systemAdminService = systemAdminService
        _laService = laService

    End Sub
    ''' <summary>
    ''' The order matters: the details node is switched off first, the agency list is fetched, and
    ''' only then is the view bound, focused and shown the system message.
    ''' </summary>
    Public Overrides Sub OnViewReady()
        MyBase.OnViewReady()
        SetToggle(False)
        _LocalAgencyData = _laService.GetAllLocalAgencies(True)
        MyBase.View.BindData()
        MyBase.View.setFocus()
        ShowSystemMessage()
    End Sub
    ''' <summary>
    ''' A LocalAgencyID of 0 means no agency filter. For example, 0 selects the three-argument
    ''' SearchStaffPersons, while 12 passes 12 as a fourth argument.
    ''' </summary>
    Public Sub SearchResult()

        Dim oUserSearchResultsDatasetEntity As Services.SystemAdministration.BusinessObjects.UserSearchResultsDatasetEntity

        If LocalAgencyID = 0 Then

            oUserSearchResultsDatasetEntity = _systemAdminService.SearchStaffPersons(userID, FirstName, LastName)

        Else
            oUserSearchResultsDatasetEntity = _systemAdminService.SearchStaffPersons(userID, FirstName, LastName, LocalAgencyID)

        End If

        ' The proxy's entity is translated into the client type before binding. This keeps the
        ' view and raiseErrorMessage working against the field, never the proxy type.
        _searchUserResultEntity = _translator.Translate(Of cUserSearchResultsDatasetEntity)(oUserSearchResultsDatasetEntity)
        View.BindData()
        raiseErrorMessage()
    End Sub


    ''' <summary>
    ''' Loads the full user record for the chosen Guid. It then raises the toggle with True so the
    ''' user-details node reflects that a user is now loaded.
    ''' </summary>
    Public Sub GetCurrentUser(ByVal gID As Guid)

        Dim ouserDatasetEntity As Services.SystemAdministration.BusinessObjects.UserDatasetEntity

        ouserDatasetEntity = _systemAdminService.GetUser(gID)
        _userPropertyEntity = _translator.Translate(Of cUserDatasetEntity)(ouserDatasetEntity)
        SetToggle(True)
    End Sub
    <EventPublication("Set New User ID", PublicationScope.Global)>
    Public Event LoadUserProperties As EventHandler(Of EventArgs(Of Guid))
    ''' <summary>
    ''' Checks access for the unit "User Properties". Only if CanAccess is true is the Guid
    ''' published on "Set New User ID"; otherwise a modal error box is shown and nothing is raised.
    ''' </summary>
    Public Sub raiseEventUserProperties(ByVal gID As Guid)
        Dim thisUnitAccess As Infrastructure.Interface.IUnitAccess = Setsecurity("User Properties")
        If thisUnitAccess.CanAccess Then
            RaiseEvent LoadUserProperties(Me, New EventArgs(Of Guid)(gID))
        Else
            MessageBox.Show("You don't have Permissions to view this user's properties", "Permission", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub
    <EventPublication("Toggle Treeview Node", PublicationScope.Global)>
    Public Event SendToggleUserDetails As EventHandler(Of EventArgs(Of String, Boolean))
    ''' <summary>
    ''' Always targets the node key "nodeUserDetails" and passes the flag through unchanged.
    ''' </summary>
    Public Sub SetToggle(ByVal value As Boolean)
        RaiseEvent SendToggleUserDetails(Me, New EventArgs(Of String, Boolean)("nodeUserDetails", value))

    End Sub

    Private Sub raiseErrorMessage()
        ' A fresh builder and a fresh message list on each call, so messages never pile up across
        ' searches.
        _strError = New StringBuilder
        With WorkItem.Services.Get(Of ErrorMessageController.Interface.Services.IErrorMessageService)(True)
            Dim _errormessages As New ClientList(Of ErrorMessageController.Interface.BusinessEntities.cErrorMessage)
            Dim _errormessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage

            _errormessages.Clear()
            ' Messages are added only when the search returned no rows. With all criteria blank
            ' and agency 0 it uses message 9030; any other criteria give 9032.
            If _searchUserResultEntity.cStaffPersonSearchResultList.Count <= 0 Then
                If userID = vbNullString And FirstName = vbNullString And LastName = vbNullString And LocalAgencyID = "0" Then

                    _errormessage = .GetErrorMessage(9030)
                    _errormessages.Add(_errormessage)
                    _strError.AppendLine(_errormessage.PublicErrorDc)
                Else
                    _errormessage = .GetErrorMessage(9032)

                    _errormessages.Add(_errormessage)
                    _strError.AppendLine(_errormessage.PublicErrorDc)
                End If
            End If
            RaiseEvent SendMessages(Me, New EventArgs(Of ClientList(Of ErrorMessageController.Interface.BusinessEntities.cErrorMessage))(_errormessages))
        End With
    End Sub
    ''' <summary>
    ''' Closes the view, removes the system message, disposes the view if it implements IDisposable,
    ''' and finally disposes the presenter.
    ''' </summary>
    Public Sub OnCloseView()
        CloseView()
        RemoveSystemMessage()
        Dim iView As IDisposable = TryCast(Me.View, IDisposable)
        If (iView IsNot Nothing) Then
            iView.Dispose()
        End If
        Dispose()
    End Sub

    ''' <summary>
    ''' The Boolean argument is ignored. The close runs first, and the WorkItem state keys are
    ''' written only when a user was fetched.
    ''' </summary>
    Private Sub CloseMyView(ByVal e As EventArgs(Of Boolean))
        OnCloseView()

        If _userPropertyEntity IsNot Nothing Then
            WorkItem.State(Constants.WorkItemStateNames.User_DatasetEntity) = _userPropertyEntity
            WorkItem.State(Constants.WorkItemStateNames.User_LAID) = _userLAFFID

        End If
    End Sub
    ''' <summary>
    ''' "CloseYourView" and "Close" both lead to CloseMyView on the UI thread.
    ''' </summary>
    <EventSubscription("CloseYourView", Thread:=ThreadOption.UserInterface)>
    Public Sub OnCloseMyView(ByVal sender As Object, ByVal e As EventArgs(Of Boolean))
        CloseMyView(e)
    End Sub
    <EventSubscription("Close", Thread:=ThreadOption.UserInterface)>
    Public Sub OnClose(ByVal sender As Object, ByVal e As EventArgs(Of Boolean))
        CloseMyView(e)
    End Sub

End Class
