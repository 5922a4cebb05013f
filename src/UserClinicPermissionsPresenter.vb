' Presents and saves one user's clinic permissions, grouped by the local agencies that own the
' user's clinics. OnViewReady loads the user dataset and clinic-id list from WorkItem state,
' collects the distinct agencies of the user's clinics, fills in last-modified user and date, and
' binds the view. Validate publishes rule errors and leaves the duplicate-role text in
' _strErrorMsg, which Save and CheckAndSave both read before saving or closing. Save sends the
' translated dataset to the system admin service and replaces the local copy with the returned
' one. Closing runs through CheckAndSave, then writes the dataset back to WorkItem state and
' disposes the view and presenter.
Imports TALMEBEX.Infrastructure.Interface
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports Microsoft.Practices.CompositeUI
Imports TALMEBEX.SystemAdminProxyService
Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.LAClinicCountiesController.Interface.BusinessEntities
Imports TALMEBEX.UIOutPutController.Interface.Services
Imports TALMEBEX.SystemWide.SearchUsers.Interface.BusinessEntities
Imports TALMEBEX.LAClinicCountiesController.Interface.Services
Imports TALMEBEX.ErrorMessageController.Interface.Services
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports TALMEBEX.SecurityController.Interface.Services
Imports System.Text
Imports System.Windows.Forms
Imports TALMEBEX.UserController.Interface.Services
Imports TALMEBEX.LoginController.Interface.Services
Imports TALMEBEX.Services.SystemAdministration.BusinessObjects
Public Class UserClinicPermissionsPresenter
    Inherits TALMEBEX.Infrastructure.Interface.Presenter(Of IUserClinicPermissions)

#Region "Variable"

    Private _systemAdminService As ISystemAdminProxyService
    Private _translator As IEntityTranslatorService
    ''' <summary>
    ''' _LAID is not read or written anywhere in this class.
    ''' </summary>
    Private _LAID As Array
    ''' <summary>
    ''' Holds the clinic id of the staff row currently being matched in OnViewReady; it is only
    ''' meaningful during that loop.
    ''' </summary>
    Private _clinicID As Object
    ''' <summary>
    ''' Replaced in OnViewReady by the list stored in WorkItem state, so the initial empty list only
    ''' survives when that state has no dataset.
    ''' </summary>
    Private _userClinicID As New ArrayList

    Private _laService As ILocalAgencyService
    ''' <summary>
    ''' The dataset being edited; every other member reads its first staff person, and Save swaps it
    ''' for the copy the server returns.
    ''' </summary>
    Private _userPermissionListEntity As cUserDatasetEntity
    Private _userRole As cUserDatasetEntity
    ''' <summary>
    ''' Text of the duplicate business-service errors from the last Validate; a non-empty value
    ''' blocks Save and makes closing show a message instead.
    ''' </summary>
    Private _strErrorMsg As New StringBuilder
    Private _LocalAgencyData As cLocalAgenciesEntity
    ''' <summary>
    ''' Distinct local agencies owning the user's clinics, filled and sorted by FFLocalAgencyID in
    ''' OnViewReady.
    ''' </summary>
    Private _userLAList As ClientList(Of cLocalAgency) = New ClientList(Of cLocalAgency)
    ''' <summary>
    ''' Scratch list of business service codes used inside Validate and reset to Nothing when it
    ''' finishes.
    ''' </summary>
    Private _businessService As ArrayList
    Private _RoleName As String
    Private _uiOutputController As IUIOutputService
#End Region

#Region "Property"

    ''' <summary>
    ''' Returns Nothing once Validate has run; the setter casts with CType, so a value that is not
    ''' an ArrayList throws InvalidCastException.
    ''' </summary>
    Public Property BusinessService As Object
        Get
            Return _businessService
        End Get
        Set(ByVal value As Object)
            _businessService = CType(value, ArrayList)
        End Set
    End Property

    Public Property userClinicID() As ArrayList
        Get
            Return _userClinicID
        End Get
        Set(ByVal value As ArrayList)
            _userClinicID = value
        End Set
    End Property

    Public ReadOnly Property LocalAgencyData As cLocalAgenciesEntity

        Get
            Return _LocalAgencyData

        End Get
    End Property
    Public Property userLocalAgency As ClientList(Of cLocalAgency)
        Get
            Return _userLAList

        End Get
        Set(ByVal value As ClientList(Of cLocalAgency))
            _userLAList = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only alias that returns the same list object as userLocalAgency.
    ''' </summary>
    Public ReadOnly Property userLocalAgencyList() As ClientList(Of cLocalAgency)
        Get
            Return _userLAList

        End Get

    End Property


    ''' <summary>
    ''' Builds the clinics of the agency at index that the user is actually assigned to, by matching
    ''' each clinic staff row of the first staff person against the agency's clinics. A staff row
    ''' appearing twice for one clinic adds that clinic twice. Needs OnViewReady to have loaded the
    ''' dataset, since _userPermissionListEntity is read without a null check.
    ''' </summary>
    Default Public ReadOnly Property [userClinicList](ByVal index As Integer) As ClientList(Of cClinicList)
        Get
            Dim _la As cLocalAgency

            _la = userLocalAgency.Item(index)

            Dim _list As ClientList(Of cClinicList) = New ClientList(Of cClinicList)
            'To include only clinic staff ids which are to be updated (inserted and active)

            For Each _staffperson As cClinicStaff In _userPermissionListEntity.cStaffPersonList(0).cClinicStaffList
                For Each _clinicList As cClinicList In _la.cClinicListList
                    If _clinicList.ID = _staffperson.Cln_ID Then
                        If _clinicList.StatusEndDt IsNot Nothing Then
                            ' A clinic is dropped when its end date, in local time, is not after
                            ' midnight at the start of today: an end of today 00:00 is skipped,
                            ' while today 15:00 or any later day is kept.
                            If Not _clinicList.StatusEndDt.Value.ToLocalTime > Date.Today Then


                                Continue For
                            End If
                        End If

                        _list.Add(_clinicList)
                    End If

                Next
            Next
            ' Sorted so the view shows the agency's clinics in FFClinicID order regardless of
            ' staff-row order.
            _list.SortList("FFClinicID", System.ComponentModel.ListSortDirection.Ascending)
            Return _list
        End Get
    End Property

    Public ReadOnly Property [Data]() As cUserDatasetEntity
        Get
            Return _userPermissionListEntity
        End Get
    End Property
#End Region

#Region "Dependency Injection"
    ''' <summary>
    ''' The UI output service is injected separately, through the write-only property below, rather
    ''' than through this constructor.
    ''' </summary>
    Public Sub New(<ServiceDependency()> ByVal systemAdminService As ISystemAdminProxyService, <ServiceDependency()> ByVal translator As IEntityTranslatorService, <ServiceDependency()> ByVal laService As ILocalAgencyService)
        _translator = translator
        _systemAdminService = systemAdminService
        _laService = laService
    End Sub
    <ServiceDependency()> Public WriteOnly Property uiOutputControllerService() As IUIOutputService
        Set(ByVal value As IUIOutputService)
            _uiOutputController = value
        End Set
    End Property
#End Region

#Region "Events"

    Public Function Setsecurity(ByVal viewName As String) As IUnitAccess
        Dim _securityService As ISecurityService = WorkItem.Services.Get(Of ISecurityService)(True)
        Return _securityService.GetUnitPermission(viewName)
    End Function

    ''' <summary>
    ''' Raising the flag makes the next CheckAndSave skip the save prompt and only report pending
    ''' validation text; CheckAndSave clears it again.
    ''' </summary>
    <EventSubscription("User Details", Thread:=ThreadOption.UserInterface)> _
    Public Sub userDetailSelected(ByVal sender As Object, ByVal e As EventArgs)
        _userClinicPermission = True
    End Sub

    Public Overrides Sub OnViewReady()
        MyBase.OnViewReady()
        ' Expands the user-details tree node on open; CloseMyView sends False for the same node
        ' when the view closes.
        RaiseEvent SendToggleUserDetails(Me, New EventArgs(Of String, Boolean)("nodeUserDetails", True))
        AddSaveTask("Save", "&Save")

        Dim _LA As cLocalAgency = Nothing

        ' Without a dataset in state the agency list stays empty and _userPermissionListEntity
        ' keeps whatever it held before.
        If WorkItem.State(Constants.WorkItemStateNames.User_DatasetEntity) IsNot Nothing Then
            _userPermissionListEntity = CType(WorkItem.State(Constants.WorkItemStateNames.User_DatasetEntity), cUserDatasetEntity)
            _userClinicID = CType(WorkItem.State(Constants.WorkItemStateNames.User_ClnID), ArrayList)
            For Each _staffperson As cClinicStaff _
                In _userPermissionListEntity.cStaffPersonList(0).cClinicStaffList

                'Enterprise Library Type Checkings
                _clinicID = _staffperson.Cln_ID
                ' GetClinics is called again for every staff row, and each matching clinic
                ' resolves its owning agency through its FFLocalAgencyID.
                For Each _localClinic As cClinicList In _laService.GetClinics(False, True)


                    If _localClinic.ID = _clinicID Then

                        _LA = _laService.GetLocalAgencyByFFID(_localClinic.FFLocalAgencyID)
                        ' Contains keeps an agency once even when several of the user's clinics
                        ' belong to it, as judged by the list's equality test.
                        If Not _userLAList.Contains(_LA) Then
                            _userLAList.Add(_LA)
                        End If
                    End If

                Next

            Next
        End If

        _userLAList.SortList("FFLocalAgencyID", System.ComponentModel.ListSortDirection.Ascending)
        ' Must run before Binddata so the LastModifyUser and LastModifyDt fields are filled when
        ' the view binds.
        GetModifiedUserName()

        ShowSystemMessage()
        View.Binddata()

    End Sub

    ''' <summary>
    ''' Starts from the staff person's UpdateStfpId and UpdateDt, then lets any clinic staff row
    ''' inserted later take over. For example, with UpdateDt at 10:00 by user A and a row inserted
    ''' at 11:00 by user B, the result is B at 11:00. Since LastModifyDt moves forward on each
    ''' match, the final value is the latest InsertDt.
    ''' </summary>
    Private Sub GetModifiedUserName()

        Dim _userService As IUserService
        If _userPermissionListEntity IsNot Nothing AndAlso _userPermissionListEntity.cStaffPersonList.Count > 0 Then
            _userService = WorkItem.Services.Get(Of IUserService)()
            Dim _modifyuserEntity As TALMEBEX.UserController.Interface.BusinessEntities.cStaffPerson = Nothing
            Dim _tmpStfpid As Guid = Guid.Empty

            If _userPermissionListEntity.cStaffPersonList(0).UpdateStfpId IsNot Nothing Then
                _tmpStfpid = CType(_userPermissionListEntity.cStaffPersonList(0).UpdateStfpId, Guid)
            End If


            ' An empty or missing UpdateStfpId leaves _modifyuserEntity as Nothing, so
            ' LastModifyUser becomes an empty string.
            If Not _tmpStfpid.Equals(Guid.Empty) Then
                _modifyuserEntity = _userService.GetUser(CType(_userPermissionListEntity.cStaffPersonList(0).UpdateStfpId, Guid))
            End If


            If _modifyuserEntity IsNot Nothing Then
                _userPermissionListEntity.cStaffPersonList(0).LastModifyUser = _modifyuserEntity.FirstLastName
            Else
                _userPermissionListEntity.cStaffPersonList(0).LastModifyUser = String.Empty
            End If

            If _userPermissionListEntity.cStaffPersonList(0).UpdateDt IsNot Nothing Then
                _userPermissionListEntity.cStaffPersonList(0).LastModifyDt = CType(_userPermissionListEntity.cStaffPersonList(0).UpdateDt, DateTimeOffset)
            Else
                ' MinValue means any clinic staff row with an insert date wins in the loop below.
                _userPermissionListEntity.cStaffPersonList(0).LastModifyDt = DateTimeOffset.MinValue
            End If


            Dim _iClinicStaff As cClinicStaff
            For Each _iClinicStaff In _userPermissionListEntity.cStaffPersonList(0).cClinicStaffList

                If _iClinicStaff.InsertDt > _userPermissionListEntity.cStaffPersonList(0).LastModifyDt Then
                    _modifyuserEntity = _userService.GetUser(_iClinicStaff.InsertStfpID)
                    'when we are changing the name it means date has been changed and also user is changed
                    If _modifyuserEntity IsNot Nothing Then
                        _userPermissionListEntity.cStaffPersonList(0).LastModifyUser = _modifyuserEntity.FirstLastName
                    Else
                        _userPermissionListEntity.cStaffPersonList(0).LastModifyUser = String.Empty
                    End If
                    _userPermissionListEntity.cStaffPersonList(0).LastModifyDt = _iClinicStaff.InsertDt
                End If

            Next
        End If
    End Sub

    ''' <summary>
    ''' CacheNr is a Byte, so 255 wraps to 0 instead of being incremented, which would otherwise
    ''' raise an overflow.
    ''' </summary>
    Private Sub UpdateCacheNr()
        If _userPermissionListEntity.cStaffPersonList.Count > 0 Then

            If _userPermissionListEntity.cStaffPersonList(0).CacheNr = Byte.MaxValue Then

                _userPermissionListEntity.cStaffPersonList(0).CacheNr = 0
            Else

                _userPermissionListEntity.cStaffPersonList(0).CacheNr += 1
            End If

        End If

    End Sub

    ''' <summary>
    ''' Public entry point so the view can trigger the protected close-time check.
    ''' </summary>
    Public Function callChecksave() As Boolean
        Return CheckAndSave()
    End Function

    Public Sub GenerateReport(ByVal UIOutputKey As Byte, ByVal Parameters As System.Collections.Hashtable)
        _uiOutputController.PrintUIOutput(UIOutputKey, Parameters)
    End Sub
    ''' <summary>
    ''' Collects three kinds of error: 2015 when inactive clinics are assigned, 2007 once if any
    ''' clinic staff row has no roles, and 2006 for each role whose first unit's business service
    ''' code was already seen. All errors are published through SendMessages, even when the list is
    ''' empty. The return value is true only when no 2006 error occurred, because only that text
    ''' goes into _strErrorMsg.
    ''' </summary>
    Public Function Validate(ByVal item As cClinicStaff, ByVal selectedRole As ClientList(Of cAvailableRole))

        Dim _errorMessage As ClientList(Of cErrorMessage)
        Dim _errorMessageService As IErrorMessageService = WorkItem.Services.Get(Of IErrorMessageService)(True)
        _errorMessage = New ClientList(Of cErrorMessage)()
        _strErrorMsg = New StringBuilder()
        If _userPermissionListEntity IsNot Nothing Then
            ' Assumes cStaffPersonList has at least one entry.
            If _userPermissionListEntity.cStaffPersonList(0).InActiveClinicsAssigned Then
                Dim _error As cErrorMessage = _errorMessageService.GetErrorMessage(2015)
                _error.PublicErrorDc = String.Format(_error.PublicErrorDc)
                _errorMessage.Add(_error)
            End If
        End If

        'to make sure each clinic staff id has atleast one role

        _businessService = New ArrayList
        If Not item Is Nothing Then
            ' Reads the dataset without a null check, so passing an item requires OnViewReady to
            ' have loaded it.
            For Each _clinicstaff As cClinicStaff In _userPermissionListEntity.cStaffPersonList(0).cClinicStaffList
                If _clinicstaff.cClinicStaffRoleList.Count = 0 Then
                    Dim _error As cErrorMessage = _errorMessageService.GetErrorMessage(2007)
                    _error.PublicErrorDc = String.Format(_error.PublicErrorDc, Data.cStaffPersonList(0).UserID)

                    _errorMessage.Add(_error)
                    Exit For
                End If

            Next
        End If

        If Not selectedRole Is Nothing Then
            _businessService = New ArrayList
            For Each _role As cAvailableRole In selectedRole
                Dim _RoleUnit As ClientList(Of cAvailableRoleUnit) = _role.cAvailableRoleUnitList
                ' Roles with no units are skipped and never count toward duplicates.
                If _RoleUnit.Count > 0 Then
                    Dim _businessServiceCd As String = _RoleUnit(0).BusinessServiceCd
                    ' With roles A and C both using code X and B using Y, only C gets error 2006,
                    ' because A added X first.
                    If _businessService.Contains(_businessServiceCd) Then
                        Dim _error As cErrorMessage = _errorMessageService.GetErrorMessage(2006)
                        _error.PublicErrorDc = String.Format(_error.PublicErrorDc, _role.Name)
                        _strErrorMsg.AppendLine(_error.PublicErrorDc)
                        _errorMessage.Add(_error)

                    End If
                    _businessService.Add(_businessServiceCd)
                End If
            Next

        End If
        _businessService = Nothing


        ' The message list is raised before returning so the messages view shows these errors
        ' whatever the caller does with the result.
        RaiseEvent SendMessages(Me, New EventArgs(Of ClientList(Of cErrorMessage))(_errorMessage))
        Return (_strErrorMsg IsNot Nothing AndAlso _strErrorMsg.Length = 0)

    End Function

    <EventPublication("Toggle Treeview Node", PublicationScope.Global)> _
    Public Event SendToggleUserDetails As EventHandler(Of EventArgs(Of String, Boolean))
    <EventPublication("UpdateUser", PublicationScope.Global)> _
    Public Event UpdateUser As EventHandler
    <EventPublication("ShowMessages", PublicationScope.Global)> _
    Public Event SendMessages As EventHandler(Of EventArgs(Of ClientList(Of ErrorMessageController.Interface.BusinessEntities.cErrorMessage)))
    <EventPublication("StatusUpdate", PublicationScope.Global)> _
    Public Event ShowStatusMessage As EventHandler(Of EventArgs(Of String))
    <EventPublication("UpdateBFPC", PublicationScope.Global)> _
    Public Event UpdateBFPC As EventHandler

    Private _clinicCount As Integer


    Private _clinicStfpList As ClientList(Of cClinicStaff)

    ''' <summary>
    ''' Returns False and shows the stored text when Validate left errors. Otherwise the service is
    ''' called only when CheckIfSaveNeeded reports changes, and an unchanged dataset returns True
    ''' without a call. Exceptions from the save are rethrown after the Finally block restores the
    ''' status text and unlocks the mouse.
    ''' </summary>
    Protected Overrides Function Save() As Boolean
        Dim _result As Boolean = True
        ' Moving focus first lets the view push any pending edit into the bound entity before it
        ' is checked for changes.
        View.SetFocus()

        If _strErrorMsg Is Nothing OrElse _strErrorMsg.Length <= 0 Then
            Dim _staffPerson As cStaffPerson = View.currentEntity

            Dim _CheckToSave As Boolean
            _CheckToSave = _userPermissionListEntity IsNot Nothing AndAlso _userPermissionListEntity.CheckIfSaveNeeded()
            If _CheckToSave Then
                Try
                    RaiseEvent ShowStatusMessage(Me, New EventArgs(Of String)("Saving User ....."))
                    Application.DoEvents()
                    LockMouse()
                    ' CacheNr is bumped on every real save, before the update stamp, whether or
                    ' not the staff person itself changed.
                    UpdateCacheNr()
                    If _userPermissionListEntity.cStaffPersonList.Count > 0 Then
                        ' The update stamp is applied only when the staff person is changed, new,
                        ' or has deleted clinic staff rows, so edits that touch none of these keep
                        ' the old stamp.
                        If _userPermissionListEntity.cStaffPersonList(0).isChanged OrElse _userPermissionListEntity.cStaffPersonList(0).isNew OrElse _userPermissionListEntity.cStaffPersonList(0).cClinicStaffDeletedList.Count > 0 Then
                            _userPermissionListEntity.cStaffPersonList(0).UpdateDt = Date.Now.ToLocalTime
                            Dim _loginservice As ILoginService = WorkItem.Services.Get(Of ILoginService)(True)
                            _userPermissionListEntity.cStaffPersonList(0).UpdateStfpId = _loginservice.GetStfpID()
                        End If
                    End If
                    Dim _userdataset As UserDatasetEntity = _systemAdminService.SaveUser(_staffPerson.ID, _translator.Translate(Of UserDatasetEntity)(_userPermissionListEntity))

                    ' Replaces the edited dataset with the server's copy, so later edits, the view
                    ' refresh and the WorkItem state written on close all use it.
                    _userPermissionListEntity = _translator.Translate(Of cUserDatasetEntity)(_userdataset)

                    RaiseEvent UpdateUser(Me, New EventArgs)
                    RaiseEvent UpdateBFPC(Me, New EventArgs)
                    ' Recomputed because the save has changed the update user and date.
                    GetModifiedUserName()
                    View.refreshBindData()
                    _result = True

                Catch
                    Throw
                Finally
                    RaiseEvent ShowStatusMessage(Me, New EventArgs(Of String)("Ready"))
                    Application.DoEvents()
                    UnlockMouse()
                End Try
            End If
        Else

            MessageBox.Show(_strErrorMsg.ToString(), "Information", MessageBoxButtons.OK, _
                            MessageBoxIcon.Asterisk)
            _result = False
        End If
        Return _result
    End Function

    Private _userClinicPermission As Boolean = False

    ''' <summary>
    ''' Besides being called from CloseMyView and callChecksave, this method is subscribed to Close
    ''' alongside OnClose. Without the user-details flag, a loaded dataset with pending changes
    ''' triggers a Yes/No/Cancel prompt (message 9041): Yes saves, No returns True and discards the
    ''' changes, Cancel returns False so the view stays open. With no dataset it returns True.
    ''' </summary>
    <EventSubscription("Close", Thread:=ThreadOption.UserInterface)> _
            Protected Function CheckAndSave() As Boolean
        View.SetFocus()

        Dim _result As Boolean = True
        Dim _changed As Boolean = False
        If _userClinicPermission Then
            _result = Not (_strErrorMsg IsNot Nothing AndAlso _strErrorMsg.Length > 0)

            If Not _result Then

                MessageBox.Show(_strErrorMsg.ToString(), "Information", MessageBoxButtons.OK, _
                                MessageBoxIcon.Asterisk)

            End If
        Else
            If _userPermissionListEntity IsNot Nothing Then

                _changed = Data.CheckIfSaveNeeded

                If _changed Then

                    Dim _errorMessageService As IErrorMessageService = WorkItem.Services.Get(Of IErrorMessageService)(True)
                    Dim _error As cErrorMessage = _errorMessageService.GetErrorMessage(9041)

                    Dim _iUpdate As DialogResult = MessageBox.Show(_error.PublicErrorDc, "Save Confirmation", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)

                    Select Case _iUpdate
                        Case DialogResult.Yes

                            _result = Save()

                        Case DialogResult.No

                            _result = True

                        Case DialogResult.Cancel


                            _result = False

                    End Select

                Else

                    _result = Not (_strErrorMsg IsNot Nothing AndAlso _strErrorMsg.Length > 0)

                    If Not _result Then

                        MessageBox.Show(_strErrorMsg.ToString(), "Information", MessageBoxButtons.OK, _
                                        MessageBoxIcon.Asterisk)

                    End If

                End If
            End If
        End If
        ' The flag is cleared on every path, so it affects only one check.
        _userClinicPermission = False
        Return _result

    End Function

    ''' <summary>
    ''' Closes the view, removes its Save task and system message, disposes the view if it is
    ''' disposable, and finally disposes this presenter, which must not be used afterwards.
    ''' </summary>
    Public Sub OnCloseView()
        MyBase.CloseView()
        RemoveSaveTask()
        RemoveSystemMessage()

        If TypeOf View Is IDisposable Then
            CType(View, IDisposable).Dispose()
        End If

        Dispose()
    End Sub

    Private Sub CloseMyView(ByVal e As EventArgs(Of Boolean))

        ' The result goes back through e.Data so the publisher learns whether closing went ahead.
        e.Data = CheckAndSave()

        If e.Data Then

            RaiseEvent SendToggleUserDetails(Me, New EventArgs(Of String, Boolean)("nodeUserDetails", False))
            ' Writes the current dataset, which may be the server's copy after a save, back to
            ' state for whoever reopens or reads the user.
            WorkItem.State(Constants.WorkItemStateNames.User_DatasetEntity) = _userPermissionListEntity
            OnCloseView()
        End If
    End Sub

    Protected Overrides Sub PrepareToClose()
        MyBase.PrepareToClose()
        View.PrepareToClose()
    End Sub

    <EventSubscription("CloseYourView", Thread:=ThreadOption.UserInterface)> _
    Public Sub OnCloseMyView(ByVal sender As Object, ByVal e As EventArgs(Of Boolean))

        ' Handles the CloseYourView event the same way as the Close event below.
        CloseMyView(e)
    End Sub

    'Everything works fine if this below subscription is removed but when it is kept the View Close even fires twice
    <EventSubscription("Close", Thread:=ThreadOption.UserInterface)> _
    Public Sub OnClose(ByVal sender As Object, ByVal e As EventArgs(Of Boolean))

        ' Routes the Close event through the same check-then-close path as CloseYourView.
        CloseMyView(e)
    End Sub

#End Region

End Class
