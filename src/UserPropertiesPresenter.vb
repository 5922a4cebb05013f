Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Services.SystemAdministration.BusinessObjects
Imports TALMEBEX.SystemAdminProxyService
Imports TALMEBEX.SystemWide.SearchUsers.Interface.BusinessEntities
Imports TALMEBEX.UserController.Interface
Imports TALMEBEX.CodeController.Interface
Imports TALMEBEX.CodeController.Interface.BusinessEntities
Imports TALMEBEX.CodeController.Interface.Services
Imports TALMEBEX.LAClinicCountiesController.Interface
Imports TALMEBEX.LAClinicCountiesController.Interface.Services
Imports TALMEBEX.ErrorMessageController.Interface
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports TALMEBEX.ErrorMessageController.Interface.Services
Imports TALMEBEX.UserController.Interface.Services
Imports Microsoft.Practices.EnterpriseLibrary.Validation
Imports TALMEBEX.SystemParameterController.Interface.Services
Imports System.Text
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.LAClinicCountiesController.Interface.BusinessEntities
Imports TALMEBEX.SystemParameterController.Interface.BusinessEntities
Imports System.Net.Mail
Imports System.Windows.Forms
Imports TALMEBEX.LoginController.Interface.Services
Imports TALMEBEX.SecurityController.Interface.Services

''' <summary>
''' Drives the user properties screen: when the view is ready, it either loads the user dataset
''' placed in WorkItem state or asks the system admin proxy for a blank new user. It then translates
''' that into the client cUserDatasetEntity, fills in last-modified details and binds the view.
''' Validate gathers Enterprise Library rule failures, a duplicate-UserID check and other conditions
''' into published error messages, most of which are also kept in _strErrorMsg, which Save and
''' CheckAndSave consult before acting. Save stamps the first staff person, adjusts its cache
''' number, sends the translated dataset to SaveUser, then replaces the held entity with the
''' returned one and rebinds. Closing runs CheckAndSave, which may prompt to save or discard, then
''' stores the entity and clinic IDs back in WorkItem state and disposes the view and presenter.
''' Password reset and the account e-mail share _passWord, and the e-mail goes out only after
''' CheckAndSave reports a successful save or nothing to save.
''' </summary>
Public Class UserPropertiesPresenter
    Inherits TALMEBEX.Infrastructure.Interface.Presenter(Of IUserProperties)

    Private _systemAdminService As ISystemAdminProxyService
    Private _translator As TALMEBEX.Infrastructure.Interface.Services.IEntityTranslatorService
    Private _laService As ILocalAgencyService
    Private _systemParamService As ISystemParameterService
    Private _codeService As ICodeService
    ''' <summary>
    ''' Working dataset bound to the view and sent by Save; OnViewReady and Save set it and
    ''' _currentEntity to the same instance.
    ''' </summary>
    Private _userListEntity As cUserDatasetEntity
    Private _currentEntity As cUserDatasetEntity
    Private _jobDescription As cCodeType
    Private _staffType As cCodeType
    Private _staffStatus As cCodeType
    ''' <summary>
    ''' Text of the errors found by the latest Validate call; Save and CheckAndSave refuse to
    ''' proceed while it is non-empty, and ClearErrorMessages empties it.
    ''' </summary>
    Private _strErrorMsg As New System.Text.StringBuilder
    Private _LAID As Object
    Private _searchUserId As String
    Private _searchEmailAddress As String
    Private _blnclnID As Boolean = False
    ''' <summary>
    ''' Clinic IDs as strings, gathered by CloseMyView and handed on through WorkItem state.
    ''' </summary>
    Private _clnID As New ArrayList
    Private _userService As IUserService
    ''' <summary>
    ''' One-shot flag set by the User Details event; while set, CheckAndSave skips the save prompt,
    ''' and CheckAndSave clears it on every call.
    ''' </summary>
    Private _userClinicPermission As Boolean
    ''' <summary>
    ''' _clinicCount and _clinicStfpList hold the first staff person's clinic assignments as
    ''' GetModifiedUserName last saw them, so UpdateCacheNr can tell whether assignments changed
    ''' before a save.
    ''' </summary>
    Private _clinicCount As Integer
    Private _clinicStfpList As ClientList(Of cClinicStaff)
    Private _cacheNr As Integer
    ''' <summary>
    ''' Plain password produced by the last ResetPassword, appended to the account e-mail when not
    ''' empty.
    ''' </summary>
    Private _passWord As String
    ''' <summary>
    ''' When True for a new user, Validate adds message 2013; ResetPassword clears it.
    ''' </summary>
    Private _pwMustBeResetNewUser As Boolean = False
    ''' <summary>
    ''' Set by CheckAndSave to tell sendEmail whether it may go ahead.
    ''' </summary>
    Private _sendEmail As Boolean

    ''' <summary>
    ''' Marks the next CheckAndSave call to bypass the save prompt, for the clinic case described in
    ''' CheckAndSave.
    ''' </summary>
    <EventSubscription("User Details", Thread:=ThreadOption.UserInterface)> _
    Public Sub userDetailSelected(sender As Object, e As EventArgs)
        _userClinicPermission = True
    End Sub

    Public Property blnClnId() As Boolean
        Get
            Return _blnclnID
        End Get
        Set(value As Boolean)
            _blnclnID = value
        End Set
    End Property

    Public ReadOnly Property Data() As cUserDatasetEntity
        Get
            Return _userListEntity
        End Get
    End Property

    Public ReadOnly Property currentEntity() As cUserDatasetEntity
        Get
            Return _currentEntity
        End Get
    End Property

    ''' <summary>
    ''' Each read queries the code service again; the Active variants differ only by the extra third
    ''' True argument.
    ''' </summary>
    Public ReadOnly Property jobDescriptionAll As cCodeType
        Get
            Return _codeService.GetCodeList(83, True)
        End Get
    End Property

    Public ReadOnly Property jobDescriptionActive As cCodeType
        Get
            Return _codeService.GetCodeList(83, True, True)
        End Get
    End Property
    Public ReadOnly Property staffTypeAll As cCodeType
        Get
            Return _codeService.GetCodeList(136, True)
        End Get
    End Property

    Public ReadOnly Property staffTypeActive As cCodeType
        Get
            Return _codeService.GetCodeList(136, True, True)
        End Get
    End Property

    ''' <summary>
    ''' Queried from the local agency service on every read, with no caching.
    ''' </summary>
    Public ReadOnly Property TreeViewData() As ClientList(Of cLocalAgency)
        Get
            Return _laService.GetLocalAgencies(False, True)
        End Get

    End Property
    ''' <summary>
    ''' Filled once in OnViewReady; Nothing before the view is ready.
    ''' </summary>
    Public ReadOnly Property staffStatus As cCodeType
        Get
            Return _staffStatus
        End Get
    End Property

    Public Property LAID() As Object
        Get
            Return _LAID
        End Get
        Set(ByVal value As Object)
            _LAID = value
        End Set
    End Property
    Friend Property PWMustBeResetNewUser() As Boolean
        Get
            Return _pwMustBeResetNewUser
        End Get
        Set(ByVal value As Boolean)
            _pwMustBeResetNewUser = value
        End Set
    End Property


    Public Function CreateData() As cStaffPerson
        Return New cStaffPerson(True)
    End Function
    Public ReadOnly Property userAppSettings As TALMEBEX.Infrastructure.Interface.BusinessEntities.cUserApplicationSettings
        Get
            ' Passing True to Services.Get makes the lookup throw when the service is not
            ' registered instead of returning Nothing; the same pattern is used throughout the
            ' class.
            Dim loginService = WorkItem.Services.Get(Of ILoginService)(True)
            Return loginService.GetUserApplicationSetting
        End Get
    End Property
    Public ReadOnly Property GetSMTPClientName As cSystemParameter
        Get
            ' Read by sendEmail; its CharacterValue names the mail server.
            Return _systemParamService.GetSystemParameter("System.SMTPServerName")
        End Get
    End Property
    Public Function Setsecurity(viewName As String) As IUnitAccess
        Dim security As ISecurityService = WorkItem.Services.Get(Of ISecurityService)(True)
        Return security.GetUnitPermission(viewName)
    End Function

    ''' <summary>
    ''' The CompositeUI object builder supplies these dependencies through the ServiceDependency
    ''' attributes.
    ''' </summary>
    Public Sub New(<ServiceDependency> ByVal systemAdminService As ISystemAdminProxyService, <ServiceDependency> ByVal translator As TALMEBEX.Infrastructure.Interface.Services.IEntityTranslatorService, <ServiceDependency> codeService As ICodeService, <ServiceDependency> laService As ILocalAgencyService, <ServiceDependency> sysParamService As ISystemParameterService)
        _translator = translator
        _systemAdminService = systemAdminService
        _codeService = codeService
        _laService = laService
        _systemParamService = sysParamService
    End Sub

    ''' <summary>
    ''' Injected after construction; sendEmail uses it to look up the sender's address.
    ''' </summary>
    <ServiceDependency()> _
    Public WriteOnly Property userService As TALMEBEX.UserController.Interface.Services.IUserService
        Set(value As TALMEBEX.UserController.Interface.Services.IUserService)
            _userService = value
        End Set
    End Property

    ''' <summary>
    ''' Order matters: the entity must be loaded and GetModifiedUserName run before BindData, and
    ''' inactive-clinic pruning reads the bound view's current entity, so it comes after binding.
    ''' </summary>
    Public Overrides Sub OnViewReady()
        MyBase.OnViewReady()

        ' Highlights the user details tree node while this view is open; OnCloseView turns it off
        ' again.
        RaiseEvent SendToggleUserDetails(Me, New TALMEBEX.Infrastructure.Interface.EventArgs(Of String, Boolean)("nodeUserDetails", True))
        AddSaveTask("Save", "&Save")

        _currentEntity = CType(WorkItem.State(Constants.WorkItemStateNames.User_DatasetEntity), cUserDatasetEntity)
        If (Not _currentEntity Is Nothing) Then
            RaiseEvent ShowStatusMessage(Me, New TALMEBEX.Infrastructure.Interface.EventArgs(Of String)("Getting User..."))
            ' DoEvents lets the status text and cursor repaint before the slow service calls that
            ' follow.
            System.Windows.Forms.Application.DoEvents()
            View.SetCursor(System.Windows.Forms.Cursors.WaitCursor)
            ' Existing user path: the dataset must hold at least one staff person, since Item(0)
            ' is read without a count check.
            _userListEntity = _currentEntity
            'get userId to compare with the new one
            _searchUserId = _userListEntity.cStaffPersonList.Item(0).UserID
            _searchEmailAddress = _userListEntity.cStaffPersonList.Item(0).EmailAddress

        Else
            RaiseEvent ShowStatusMessage(Me, New TALMEBEX.Infrastructure.Interface.EventArgs(Of String)("Creating New User..."))
            System.Windows.Forms.Application.DoEvents()
            View.SetCursor(System.Windows.Forms.Cursors.WaitCursor)

            ' New user path: the server supplies a blank user dataset, which is translated into
            ' the client entity type.
            Dim newUser As UserDatasetEntity = _systemAdminService.GetNewUser()
            _userListEntity = _translator.Translate(Of cUserDatasetEntity)(newUser)
            _currentEntity = _userListEntity
        End If
        _staffStatus = _codeService.GetCodeList(135)

        GetModifiedUserName()
        ShowSystemMessage()

        View.MakeReadOnly(False)
        View.BindData()
        Dim unitSecurity As IUnitAccess = Setsecurity("User Properties")
        Dim userinfo As cStaffPerson = View.currentEntity
        ' Inactive clinics are pruned only when unit security allows editing; a Nothing security
        ' result skips the pruning.
        If Not unitSecurity Is Nothing AndAlso unitSecurity.CanEdit Then
            If Not userinfo Is Nothing Then
                removeInactiveClinicList(userinfo)

            End If
        End If

        RaiseEvent ShowStatusMessage(Me, New TALMEBEX.Infrastructure.Interface.EventArgs(Of String)("Ready"))
        System.Windows.Forms.Application.DoEvents()
        View.SetCursor(System.Windows.Forms.Cursors.Default)
    End Sub

    ''' <summary>
    ''' Works out who last changed the user and when, as the later of the staff record's own update
    ''' and any clinic assignment insert. Example: UpdateDt on day 10 by user A and a clinic row
    ''' inserted on day 12 by user B give B's name and day 12, while a row inserted on day 8 changes
    ''' nothing. It also records the clinic list that UpdateCacheNr later compares against.
    ''' </summary>
    Private Sub GetModifiedUserName()
        If _userListEntity.cStaffPersonList.Count > 0 Then
            Dim userService As UserController.Interface.Services.IUserService = WorkItem.Services.Get(Of UserController.Interface.Services.IUserService)()
            Dim modifiedUser As UserController.Interface.BusinessEntities.cStaffPerson = Nothing
            ' A missing or empty UpdateStfpId leaves modifiedUser Nothing, so the name is blanked.
            Dim tmpGuid As Guid = Guid.Empty
            If _userListEntity.cStaffPersonList.Item(0).UpdateStfpId IsNot Nothing Then
                tmpGuid = _userListEntity.cStaffPersonList.Item(0).UpdateStfpId
            End If
            If Not tmpGuid.Equals(Guid.Empty) Then
                modifiedUser = userService.GetUser(_userListEntity.cStaffPersonList.Item(0).UpdateStfpId)
            End If

            If Not modifiedUser Is Nothing Then
                _userListEntity.cStaffPersonList.Item(0).LastModifyUser = modifiedUser.FirstLastName
            Else
                _userListEntity.cStaffPersonList.Item(0).LastModifyUser = String.Empty
            End If
            If _userListEntity.cStaffPersonList.Item(0).UpdateDt IsNot Nothing Then
                _userListEntity.cStaffPersonList.Item(0).LastModifyDt = CType(_userListEntity.cStaffPersonList.Item(0).UpdateDt, DateTimeOffset)
            Else
                ' With no UpdateDt, MinValue lets any dated clinic insert count as later in the
                ' loop below.
                _userListEntity.cStaffPersonList.Item(0).LastModifyDt = DateTimeOffset.MinValue
            End If

            _clinicCount = _userListEntity.cStaffPersonList.Item(0).cClinicStaffList.Count
            _clinicStfpList = New ClientList(Of cClinicStaff)(_userListEntity.cStaffPersonList.Item(0).cClinicStaffList)

            For Each clnStfp As cClinicStaff In _userListEntity.cStaffPersonList.Item(0).cClinicStaffList

                ' Each later insert moves the baseline forward, so the loop ends holding the
                ' latest insert.
                If (clnStfp.InsertDt > _userListEntity.cStaffPersonList.Item(0).LastModifyDt) Then

                    modifiedUser = userService.GetUser(clnStfp.InsertStfpID)

                    If Not modifiedUser Is Nothing Then
                        _userListEntity.cStaffPersonList.Item(0).LastModifyUser = modifiedUser.FirstLastName
                    Else
                        _userListEntity.cStaffPersonList.Item(0).LastModifyUser = String.Empty
                    End If
                    _userListEntity.cStaffPersonList.Item(0).LastModifyDt = clnStfp.InsertDt

                End If
            Next

        End If
    End Sub

    ''' <summary>
    ''' Bumps the staff person's cache number once when clinic assignments differ from the recorded
    ''' list: either the count changed, or, with equal counts, some current Cln_ID is absent from
    ''' the recorded list. The number wraps within a byte: 7 becomes 8, 255 becomes 0. Unchanged
    ''' assignments leave it as is.
    ''' </summary>
    Private Sub UpdateCacheNr(ByVal currentStfp As cStaffPerson)
        Dim hT As New Hashtable
        Dim findList As cClinicStaff
        If _clinicCount <> _userListEntity.cStaffPersonList.Item(0).cClinicStaffList.Count Then
            If currentStfp.CacheNr = Byte.MaxValue Then
                currentStfp.CacheNr = 0
            Else
                currentStfp.CacheNr = currentStfp.CacheNr + 1
            End If
        Else

            For Each clnStfp As cClinicStaff In _userListEntity.cStaffPersonList.Item(0).cClinicStaffList
                findList = Nothing
                hT.Clear()
                ' The hashtable is the search key for FindFirstInTheList and matches on Cln_ID
                ' only.
                hT.Add("Cln_ID", clnStfp.Cln_ID)

                _clinicStfpList.FindFirstInTheList(hT, findList)
                If findList Is Nothing Then
                    If currentStfp.CacheNr = Byte.MaxValue Then
                        currentStfp.CacheNr = 0
                    Else
                        currentStfp.CacheNr = currentStfp.CacheNr + 1
                    End If
                    ' Returning at the first missing clinic keeps the increase to one per save.
                    Return
                End If

            Next
        End If
    End Sub
    ''' <summary>
    ''' Moves each clinic assignment whose clinic status, trimmed and upper-cased, is D from
    ''' cClinicStaffList into cClinicStaffDeletedList, flags InActiveClinicsAssigned, and publishes
    ''' message 2015 if any were found. Clinics the service cannot find, or whose status is blank,
    ''' stay assigned.
    ''' </summary>
    Private Sub removeInactiveClinicList(ByVal currentStaff As cStaffPerson)
        currentStaff.InActiveClinicsAssigned = False
        For index = 0 To currentStaff.cClinicStaffList.Count - 1
            Dim clnStaff As TALMEBEX.SystemWide.SearchUsers.Interface.BusinessEntities.cClinicStaff = currentStaff.cClinicStaffList.Item(index)
            Dim cln As cClinicList = _laService.GetClinic(clnStaff.Cln_ID)
            If cln IsNot Nothing Then
                If Not String.IsNullOrEmpty(cln.Status) Then
                    If cln.Status.Trim.ToUpper = "D" Then
                        currentStaff.InActiveClinicsAssigned = True
                        currentStaff.cClinicStaffDeletedList.Add(clnStaff)
                    End If
                End If
            End If
        Next
        ' Removal happens in a second pass because removing inside the indexed loop above would
        ' shift later items and skip them.
        For Each cstaff As cClinicStaff In currentStaff.cClinicStaffDeletedList
            currentStaff.cClinicStaffList.Remove(cstaff)
        Next

        If currentStaff.InActiveClinicsAssigned Then
            Dim errorMsgs As New ClientList(Of cErrorMessage)

            Dim errorMessageServiceObj As IErrorMessageService = WorkItem.Services.Get(Of IErrorMessageService)(True)
            Dim errorMsg As cErrorMessage = errorMessageServiceObj.GetErrorMessage(2015)

            errorMsg.PublicErrorDc = String.Format(errorMsg.PublicErrorDc)
            errorMsgs.Add(errorMsg)
            RaiseEvent SendMessages(Me, New TALMEBEX.Infrastructure.Interface.EventArgs(Of ClientList(Of cErrorMessage))(errorMsgs))
        End If
    End Sub

    ''' <summary>
    ''' Publishing an empty list clears the messages subscribers are showing, and emptying
    ''' _strErrorMsg lets Save proceed.
    ''' </summary>
    Public Sub ClearErrorMessages()
        Dim Messages As New ClientList(Of cErrorMessage)
        Messages.Clear()

        If _strErrorMsg IsNot Nothing Then
            _strErrorMsg.Length = 0

        End If
        RaiseEvent SendMessages(Me, New TALMEBEX.Infrastructure.Interface.EventArgs(Of ClientList(Of cErrorMessage))(Messages))

    End Sub

    ''' <summary>
    ''' Returns True only when no message was gathered. Each Enterprise Library validation result
    ''' carries an error message ID as its Message text, which is looked up and formatted with the
    ''' result's Parameters; a non-numeric Message would make Convert.ToInt32 throw.
    ''' </summary>
    Public Function Validate(ByVal item As TALMEBEX.SystemWide.SearchUsers.Interface.BusinessEntities.cStaffPerson) As Boolean


        Dim results As ValidationResults = Microsoft.Practices.EnterpriseLibrary.Validation.Validation.Validate(item)
        Dim errorMessageServiceObj As IErrorMessageService = WorkItem.Services.Get(Of IErrorMessageService)(True)
        Dim Messages As New ClientList(Of cErrorMessage)

        Dim errorMsg As cErrorMessage
        If _strErrorMsg Is Nothing Then
            _strErrorMsg = New System.Text.StringBuilder
        Else
            _strErrorMsg.Length = 0
        End If

        For Each result As WICValidationResult In results
            errorMsg = errorMessageServiceObj.GetErrorMessage(Convert.ToInt32(result.Message))
            errorMsg.PublicErrorDc = String.Format(errorMsg.PublicErrorDc, result.Parameters)
            _strErrorMsg.AppendLine(errorMsg.PublicErrorDc)

            Messages.Add(errorMsg)

        Next

        ' The duplicate UserID check runs only when a UserID has been entered.
        If Not String.IsNullOrEmpty(item.UserID) Then
            Dim OK As Boolean = ValidateUserID(item)

            If Not OK Then

                errorMsg = errorMessageServiceObj.GetErrorMessage(9006)
                errorMsg.PublicErrorDc = String.Format(errorMsg.PublicErrorDc, "User ID")
                _strErrorMsg.AppendLine(errorMsg.PublicErrorDc)
                Messages.Add(errorMsg)

            End If

        End If

        If item.isNew = True AndAlso _pwMustBeResetNewUser = True Then
            errorMsg = errorMessageServiceObj.GetErrorMessage(2013)
            _strErrorMsg.AppendLine(errorMsg.PublicErrorDc)
            Messages.Add(errorMsg)

        End If
        ' This message is published and makes the result False, but it is not added to
        ' _strErrorMsg, so on its own it does not stop Save.
        If item.InActiveClinicsAssigned Then
            Dim subErrorMsg As cErrorMessage = errorMessageServiceObj.GetErrorMessage(2015)
            subErrorMsg.PublicErrorDc = String.Format(subErrorMsg.PublicErrorDc)
            Messages.Add(subErrorMsg)

        End If
        ' The full list is published even when empty, which clears earlier messages on
        ' subscribers.
        RaiseEvent SendMessages(Me, New TALMEBEX.Infrastructure.Interface.EventArgs(Of ClientList(Of cErrorMessage))(Messages))

        Return Messages.Count = 0
    End Function

    ''' <summary>
    ''' Returns False only when a different staff person (different ID) already holds the same
    ''' UserID, compared trimmed and ignoring case; entering ' jsmith' while another user has
    ''' 'JSmith' gives False. A null user, a blank UserID, no match, or the person's own record all
    ''' give True.
    ''' </summary>
    Public Function ValidateUserID(ByVal user As TALMEBEX.SystemWide.SearchUsers.Interface.BusinessEntities.cStaffPerson) As Boolean
        Dim ok As Boolean = True

        If user IsNot Nothing Then

            If Not String.IsNullOrWhiteSpace(user.UserID) Then
                Dim memberUser As TALMEBEX.UserController.Interface.BusinessEntities.cStaffPerson = Nothing
                Dim userService As UserController.Interface.Services.IUserService = WorkItem.Services.Get(Of UserController.Interface.Services.IUserService)(True)
                memberUser = userService.GetUser(user.UserID)

                If (memberUser IsNot Nothing) Then
                    If memberUser.ID <> user.ID Then
                        ok = Not user.UserID.Trim.Equals(memberUser.UserID.Trim, StringComparison.CurrentCultureIgnoreCase)
                    End If

                End If
            End If
        End If

        Return ok

    End Function

    ''' <summary>
    ''' Asks the yes/no question from message 2003 about clinic assignments; Yes calls
    ''' View.userDeactivate and returns False, No returns True.
    ''' </summary>
    Public Function raiseMessages() As Boolean
        Dim userInputAssignedClinic As Boolean

        Dim errorMessageServiceObj As IErrorMessageService = WorkItem.Services.Get(Of IErrorMessageService)(True)
        Dim errorMsg As cErrorMessage = errorMessageServiceObj.GetErrorMessage(2003)
        errorMsg.PublicErrorDc = String.Format(errorMsg.PublicErrorDc, "clinic assignments")

        Dim intReturn = MessageBox.Show(errorMsg.PublicErrorDc, "Question", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

        Select Case intReturn
            Case Windows.Forms.DialogResult.Yes
                View.userDeactivate()

            Case Windows.Forms.DialogResult.No
                userInputAssignedClinic = True


        End Select

        Return userInputAssignedClinic
    End Function

    ''' <summary>
    ''' Shows message 2011 with the user name in an error box and always returns False, so callers
    ''' can return its result directly.
    ''' </summary>
    Public Function raiseConfirmation(ByVal userName As String) As Boolean

        Dim errorMessageServiceObj As IErrorMessageService = WorkItem.Services.Get(Of IErrorMessageService)(True)
        Dim errorMsg As cErrorMessage = errorMessageServiceObj.GetErrorMessage(2011)
        errorMsg.PublicErrorDc = String.Format(errorMsg.PublicErrorDc, userName)
        MessageBox.Show(errorMsg.PublicErrorDc, "Active BF PC", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Return False
    End Function

    ''' <summary>
    ''' Publishes the inverted value, so SetToggle(False) marks the node True.
    ''' </summary>
    Public Sub SetToggle(ByVal value As Boolean)
        RaiseEvent SendToggleUserDetails(Me, New TALMEBEX.Infrastructure.Interface.EventArgs(Of String, Boolean)("nodeUserDetails", Not value))
    End Sub

    ''' <summary>
    ''' Generates a new password through PasswordReset and stores the encrypted form on the view's
    ''' current staff person. It keeps the plain form in _passWord for the e-mail, unlocks the
    ''' account and zeroes logon attempts. When pwdReset returns an empty string, nothing on the
    ''' entity changes, but _pwMustBeResetNewUser is still cleared.
    ''' </summary>
    Public Sub ResetPassword()

        If _currentEntity IsNot Nothing Then
            RaiseEvent ShowStatusMessage(Me, New TALMEBEX.Infrastructure.Interface.EventArgs(Of String)("Generating Password..."))
            System.Windows.Forms.Application.DoEvents()
            View.SetCursor(System.Windows.Forms.Cursors.WaitCursor)

            Dim pwReset As New PasswordReset

            Dim encrAppPW As String = pwReset.pwdReset(_systemParamService)
            If Not String.IsNullOrEmpty(encrAppPW) Then
                Dim updateUserStaffPerson As cStaffPerson
                updateUserStaffPerson = View.currentEntity
                updateUserStaffPerson.EncrAppPassword = encrAppPW
                _passWord = pwReset.NewPassword
                updateUserStaffPerson.PWLockedIn = 0
                ' Fixed default expiration, used when the day-count parameter is missing, null or
                ' not positive; a value of 90 instead sets expiry to 90 days from now.
                Dim pwExpirationDt As Date = New Date(2079, 6, 6)
                Dim numOfDays As cSystemParameter = _systemParamService.GetSystemParameter("System.PasswordNumberofDaysBeforeExpires")

                If numOfDays IsNot Nothing AndAlso numOfDays.IntegerValue IsNot Nothing Then
                    If numOfDays.IntegerValue > 0 Then
                        pwExpirationDt = Date.Now.AddDays(numOfDays.IntegerValue)
                    End If

                End If
                updateUserStaffPerson.PWExpirationDt = pwExpirationDt
                updateUserStaffPerson.LogonAttemptsNr = 0

            End If
            RaiseEvent ShowStatusMessage(Me, New TALMEBEX.Infrastructure.Interface.EventArgs(Of String)("Ready"))
            System.Windows.Forms.Application.DoEvents()
            View.SetCursor(System.Windows.Forms.Cursors.Default)
            _pwMustBeResetNewUser = False

        End If

    End Sub

    ''' <summary>
    ''' Global-scope publications reach subscribers of the same topic name anywhere in the
    ''' application, not only in this work item.
    ''' </summary>
    <EventPublication("ShowMessages", PublicationScope.Global)> _
    Public Event SendMessages As EventHandler(Of TALMEBEX.Infrastructure.Interface.EventArgs(Of ClientList(Of cErrorMessage)))

    <EventPublication("Toggle Treeview Node", PublicationScope.Global)> _
    Public Event SendToggleUserDetails As EventHandler(Of TALMEBEX.Infrastructure.Interface.EventArgs(Of String, Boolean))

    <EventPublication("StatusUpdate", PublicationScope.Global)>
    Public Event ShowStatusMessage As EventHandler(Of TALMEBEX.Infrastructure.Interface.EventArgs(Of String))
    <EventPublication("UpdateUser", PublicationScope.Global)> _
    Public Event UpdateUser As EventHandler
    <EventPublication("UpdateBFPC", PublicationScope.Global)> _
    Public Event UpdateBFPC As EventHandler


    ''' <summary>
    ''' Sends the new account details to the user on screen from the logged-in staff person's e-mail
    ''' address. It first runs CheckAndSave so pending edits are settled, and mails only if that
    ''' left _sendEmail True, meaning the save succeeded or nothing needed saving.
    ''' </summary>
    Public Sub sendEmail(ByVal toUserID As String)


        Dim fromAddress As String

        Dim userLoginService As TALMEBEX.LoginController.Interface.Services.ILoginService = WorkItem.Services.Get(Of LoginController.Interface.Services.ILoginService)(True)
        Dim fromstfId As Guid = userLoginService.GetStfpID
        fromAddress = _userService.GetUserNameByStaffPersonID(fromstfId).EmailAddress


        If Not String.IsNullOrEmpty(fromAddress) Then
            Dim toStaffPerson As cStaffPerson
            toStaffPerson = View.currentEntity
            _sendEmail = False
            CheckAndSave()

            If _sendEmail Then
                RaiseEvent ShowStatusMessage(Me, New TALMEBEX.Infrastructure.Interface.EventArgs(Of String)("Sending E-Mail..."))
                System.Windows.Forms.Application.DoEvents()
                View.SetCursor(System.Windows.Forms.Cursors.WaitCursor)
                Dim errorMessageServiceObj As IErrorMessageService = WorkItem.Services.Get(Of IErrorMessageService)(True)
                Dim messages As New ClientList(Of cErrorMessage)

                Try
                    Dim message As New TALMEBEX.Services.SystemAdministration.BusinessObjects.EMailMessage
                    ' Constructing the MailAddress objects checks both addresses; a malformed,
                    ' empty or missing one throws and lands in the Catch, which shows message
                    ' 2005.
                    Dim fromAddr As New MailAddress(fromAddress)

                    Dim toAddr As New MailAddress(toStaffPerson.EmailAddress)


                    With message
                        .FromAddress = fromAddress

                        .ToAddresses = {toStaffPerson.EmailAddress}
                        .Subject = "WIC Account Information"
                        ' With a suffix, the name parts are trimmed and the suffix follows a
                        ' comma; otherwise the untrimmed names are joined with spaces.
                        If Not String.IsNullOrEmpty(toStaffPerson.LastNameSuffix) AndAlso Not String.IsNullOrEmpty(toStaffPerson.LastNameSuffix.Trim) Then
                            .Body = toStaffPerson.FirstName.Trim & " " & toStaffPerson.LastName.Trim & ",  " & toStaffPerson.LastNameSuffix.Trim & ":<br/> <br/>A WIC account has been set up for you. Your WIC account information is as follows <br/> <br/> userID is" & vbNewLine & toStaffPerson.UserID & "<br/>"
                        Else
                            .Body = toStaffPerson.FirstName & " " & toStaffPerson.LastName & " " & toStaffPerson.LastNameSuffix & ":<br/> <br/>A WIC account has been set up for you. Your  WIC account information is as follows <br/> <br/> userID is" & vbNewLine & toStaffPerson.UserID & "<br/>"
                        End If


                        ' The password is included only after a ResetPassword in this presenter
                        ' has produced one.
                        If Not String.IsNullOrEmpty(_passWord) Then
                            .Body = .Body & " password is " & vbNewLine & _passWord
                        End If

                        Dim sysParam As cSystemParameter = GetSMTPClientName
                        Dim smtpClientName As String = Nothing

                        Dim emailCheck As Boolean = False

                        ' Without a non-empty SMTP server parameter, no send is attempted and
                        ' emailCheck stays False, which gives the could-not-be-sent message.
                        If sysParam IsNot Nothing Then
                            smtpClientName = sysParam.CharacterValue
                            If Not String.IsNullOrEmpty(smtpClientName) Then
                                .MailServerName = smtpClientName
                                emailCheck = _systemAdminService.SendEmail(message)
                            End If
                        End If


                        If emailCheck Then
                            Dim errorMsg As cErrorMessage = errorMessageServiceObj.GetErrorMessage(2004)
                            MessageBox.Show(errorMsg.PublicErrorDc, "E - Mail", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            MessageBox.Show("Email could not be sent", "E - Mail", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If

                    End With

                Catch ex As Exception
                    Dim errorMsg As cErrorMessage = errorMessageServiceObj.GetErrorMessage(2005)
                    MessageBox.Show(errorMsg.PublicErrorDc, "E - Mail", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
                RaiseEvent ShowStatusMessage(Me, New TALMEBEX.Infrastructure.Interface.EventArgs(Of String)("Ready"))
                System.Windows.Forms.Application.DoEvents()
                View.SetCursor(System.Windows.Forms.Cursors.Default)

            End If

        Else
            Dim errorMessageServiceObj As IErrorMessageService = WorkItem.Services.Get(Of IErrorMessageService)(True)

            MessageBox.Show("Sender does not have an email address on record", "E - Mail", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End If
    End Sub

    ''' <summary>
    ''' Does nothing and returns True when CheckIfSaveNeeded is False. Otherwise _strErrorMsg must
    ''' be empty, so Validate must have run and passed beforehand; with errors pending, it shows
    ''' them and returns False. Service exceptions propagate to the caller after the Finally
    ''' restores the status and the mouse.
    ''' </summary>
    Protected Overrides Function Save() As Boolean
        View.setFocus()
        Dim saveUser As Boolean = True

        Dim item As cStaffPerson = View.currentEntity
        If _userListEntity.CheckIfSaveNeeded Then
            If _strErrorMsg Is Nothing OrElse _strErrorMsg.Length <= 0 Then
                Try
                    RaiseEvent ShowStatusMessage(Me, New TALMEBEX.Infrastructure.Interface.EventArgs(Of String)("Saving User ....."))
                    System.Windows.Forms.Application.DoEvents()
                    LockMouse()
                    ClearErrorMessages()
                    If _userListEntity.cStaffPersonList.Count > 0 Then
                        ' The audit stamp is set only when the first staff person changed, is new,
                        ' or had clinic assignments pruned as inactive.
                        If _userListEntity.cStaffPersonList.Item(0).ischanged OrElse _userListEntity.cStaffPersonList.Item(0).isNew OrElse _userListEntity.cStaffPersonList.Item(0).cClinicStaffDeletedList.Count > 0 Then
                            _userListEntity.cStaffPersonList.Item(0).UpdateDt = Date.Now
                            Dim logonService As TALMEBEX.LoginController.Interface.Services.ILoginService = WorkItem.Services.Get(Of TALMEBEX.LoginController.Interface.Services.ILoginService)(True)
                            _userListEntity.cStaffPersonList.Item(0).UpdateStfpId = logonService.GetStfpID

                        End If
                    End If

                    ' The cache number on the view's staff person is adjusted before
                    ' RemoveUnChanged and translation, so it is in place before the dataset is
                    ' built for SaveUser.
                    UpdateCacheNr(item)
                    _userListEntity.RemoveUnChanged()
                    Dim DatasetEntity As UserDatasetEntity = _translator.Translate(Of UserDatasetEntity)(_userListEntity)
                    Dim StaffDatasetEntity As UserDatasetEntity = _systemAdminService.SaveUser(item.ID, DatasetEntity)

                    ' The returned dataset replaces the held one, so later edits and saves work on
                    ' the server's version; GetModifiedUserName then refreshes the audit fields
                    ' and the recorded clinic list.
                    _userListEntity = _translator.Translate(Of cUserDatasetEntity)(StaffDatasetEntity)
                    _currentEntity = _userListEntity
                    RaiseEvent UpdateUser(Me, New EventArgs)
                    RaiseEvent UpdateBFPC(Me, New EventArgs)
                    GetModifiedUserName()
                    View.BindData()
                    View.MakeReadOnly(False)
                    saveUser = True
                    Me.blnClnId = False
                Catch ex As Exception
                    Throw
                Finally
                    RaiseEvent ShowStatusMessage(Me, New TALMEBEX.Infrastructure.Interface.EventArgs(Of String)("Ready"))
                    System.Windows.Forms.Application.DoEvents()
                    UnLockMouse()
                End Try
            Else
                MessageBox.Show(_strErrorMsg.ToString, "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
                saveUser = False
            End If
        End If

        Return saveUser

    End Function
    ''' <summary>
    ''' Settles unsaved changes before closing or e-mailing and returns whether the caller may
    ''' continue. Yes saves and continues only if Save succeeded, No discards through
    ''' View.removeItem and continues, and Cancel stops. In the clinic bypass branch, only pending
    ''' validation text can stop it, and _sendEmail is left unchanged.
    ''' </summary>
    <EventSubscription("Close", Thread:=ThreadOption.UserInterface)> _
    Protected Function CheckAndSave() As Boolean
        View.setFocus()
        Dim Save As Boolean = True
        Dim SaveNeeded As Boolean = False
        'User Properties:User Clinic can be saved without the user made to save general property first
        'however, the dataset will change the positon so the current item is not valid during the 
        'checkAndSave activity', Need to bypass this step for User Clinic
        If Not _userClinicPermission Then
            SaveNeeded = Data.CheckIfSaveNeeded
            If SaveNeeded Then

                Dim errorMessageServiceObj As IErrorMessageService = WorkItem.Services.Get(Of IErrorMessageService)(True)
                Dim errorMsg As cErrorMessage = errorMessageServiceObj.GetErrorMessage(9041)

                Dim intReturn = MessageBox.Show(errorMsg.PublicErrorDc, "Save Confirmation", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)

                Select Case intReturn
                    Case Windows.Forms.DialogResult.Yes
                        Save = Me.Save()
                        _sendEmail = Save
                    Case Windows.Forms.DialogResult.No
                        View.removeItem()
                        Save = True
                        _sendEmail = False
                    Case Windows.Forms.DialogResult.Cancel
                        Save = False
                        _sendEmail = False
                End Select

            Else
                Save = True
                _sendEmail = Save

            End If
        Else
            If _strErrorMsg Is Nothing OrElse _strErrorMsg.Length <= 0 Then
                Save = True
            Else
                MessageBox.Show(_strErrorMsg.ToString, "Save Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Save = False
            End If

        End If

        ' Clearing the flag here makes the bypass apply to a single call.
        _userClinicPermission = False
        Return Save

    End Function
    Protected Overrides Sub PrepareToClose()
        MyBase.PrepareToClose()
        View.PrepareToClose()

    End Sub
    ''' <summary>
    ''' Tears down in order: base close, removal of the save task and system message, tree node
    ''' toggled off, then disposal of the view and this presenter; nothing on the presenter should
    ''' be used afterward.
    ''' </summary>
    Public Sub OnCloseView()
        MyBase.CloseView()
        RemoveSaveTask()
        RemoveSystemMessage()
        RaiseEvent SendToggleUserDetails(Me, New TALMEBEX.Infrastructure.Interface.EventArgs(Of String, Boolean)("nodeUserDetails", False))


        If TypeOf View Is IDisposable Then
            CType(View, IDisposable).Dispose()
        End If
        Dispose()
    End Sub

    ''' <summary>
    ''' Reports through e.Data whether closing may proceed. On success, it appends the clinic IDs of
    ''' the view's staff person to _clnID and stores both the list and the entity in WorkItem state
    ''' before the view is closed.
    ''' </summary>
    Private Sub CloseMyView(ByVal e As TALMEBEX.Infrastructure.Interface.EventArgs(Of Boolean))
        e.Data = CheckAndSave()

        SetToggle(False)


        Dim security As IUnitAccess = Setsecurity("User Properties")

        If e.Data Then
            Dim currentPerson As cStaffPerson = View.currentEntity
            Dim clnstfp As cClinicStaff
            Dim clnID As String
            For Each clnstfp In currentPerson.cClinicStaffList
                clnID = clnstfp.Cln_ID.ToString
                _clnID.Add(clnID)

            Next
            If _currentEntity Is Nothing Then
                WorkItem.State(Constants.WorkItemStateNames.User_DatasetEntity) = Data
            Else
                WorkItem.State(Constants.WorkItemStateNames.User_DatasetEntity) = _currentEntity
            End If
            WorkItem.State(Constants.WorkItemStateNames.User_ClnID) = _clnID
            OnCloseView()



        End If
    End Sub
    ''' <summary>
    ''' The CloseYourView and Close topics both route to the same close logic.
    ''' </summary>
    <EventSubscription("CloseYourView", Thread:=ThreadOption.UserInterface)> _
    Public Sub OnCloseMyView(ByVal sender As Object, ByVal e As TALMEBEX.Infrastructure.Interface.EventArgs(Of Boolean))
        CloseMyView(e)

    End Sub
    <EventSubscription("Close", Thread:=ThreadOption.UserInterface)> _
    Public Sub OnClose(ByVal sender As Object, ByVal e As TALMEBEX.Infrastructure.Interface.EventArgs(Of Boolean))
        CloseMyView(e)

    End Sub
End Class
