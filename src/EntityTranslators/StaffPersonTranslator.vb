' Converts staff person records both ways between the client-side cStaffPerson entity and the
' service-side StaffPerson object. ServiceToBusiness turns each received date into local time,
' keeps the raw value in an AsSaved field and records every field in OriginalValues.
' BusinessToService reverses this: for any date whose local value was left unchanged, it sends the
' raw saved value back. Audit fields going out are stamped with the staff ID given to the
' translator or, when none was given, the logged-in user's ID from LoginService. Child clinic
' staff, user clinic and BFPC lists are handed to the translator service rather than mapped here.
Imports TALMEBEX.Infrastructure.Library.EntityTranslators
Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.LoginController.Services
Imports TALMEBEX.LoginController.Interface.Services

Imports NB = TALMEBEX.SystemWide.SearchUsers.Interface.BusinessEntities
Imports WB = TALMEBEX.Services.SystemAdministration.BusinessObjects

Namespace EntityTranslators
    ''' <summary>
    ''' One instance holds the acting staff ID and, after the first lookup, a user name cache that
    ''' later ServiceToBusiness calls reuse.
    ''' </summary>
    Public Class StaffPersonTranslator
        Inherits EntityMapperTranslator(Of NB.cStaffPerson, WB.StaffPerson)

        '========================================================================
        'Variables
        '========================================================================
        Private _stfpId As Guid

        ''' <summary>
        ''' Users connected to the specific staff person. Key is the staff person ID and value is the user name.
        ''' </summary>
        Private _users As Dictionary(Of Guid, String)

        '========================================================================
        'Constructors
        '========================================================================
        Sub New()
        End Sub

        ''' <summary>
        ''' A users dictionary passed here spares the LoginService lookup in GetUserName; passing
        ''' Nothing keeps the lazy load. Passing Guid.Empty keeps the logged-in user fallback.
        ''' </summary>
        Sub New(ByVal stfpId As Guid, ByVal users As Dictionary(Of Guid, String))
            Me._stfpId = stfpId
            Me._users = users
        End Sub

        ''' <summary>
        ''' Changing this after construction affects only later BusinessToService calls; setting it
        ''' back to Guid.Empty restores the logged-in user fallback.
        ''' </summary>
        Public Overridable Property StfpID() As Guid
            Get
                Return _stfpId
            End Get
            Set(ByVal value As Guid)
                _stfpId = value
            End Set
        End Property

        ''' <summary>
        ''' If the user Id is not specified then the system will insert the logged in user ID.
        ''' </summary>
        Private Function GetStfpID() As Guid
            Dim retVal As Guid = Guid.Empty

            ' For a Guid, Nothing and Guid.Empty are the same value, so both tests catch one unset
            ' case. No result is cached, so each unset call creates a new LoginService and asks
            ' again. A new entity triggers two such calls.
            If Me._stfpId.Equals(Nothing) OrElse Me._stfpId.Equals(Guid.Empty) Then
                Dim loginService As ILoginService = New LoginService
                retVal = loginService.GetStfpID()
            Else
                retVal = Me._stfpId
            End If
            Return retVal
        End Function

        ''' <summary>
        ''' Get the user connected to the specific staff person. Allowing to have many users for a staff person 
        ''' whereas there can only be 1 user.
        ''' </summary>
        ''' <param name="id">Staff person ID</param>
        Private Function GetUserName(ByVal id As Guid) As String
            Dim retVal As String = String.Empty

            'If the users were never passed
            'To the translator then retrieve it from the database
            'Otherwise use the users passed in later
            If _users Is Nothing Then
                Dim loginService As ILoginService = New LoginService
                ' The loaded dictionary is kept in _users for later calls. If the service returns
                ' Nothing, the field stays Nothing and the next call asks again.
                _users = loginService.GetUserNames
            End If

            ' An ID with no entry yields String.Empty instead of the KeyNotFoundException the
            ' indexer would throw.
            If Not _users Is Nothing AndAlso _users.ContainsKey(id) Then
                retVal = _users(id)
            End If
            Return retVal
        End Function

        ''' <summary>
        ''' The entity will be converted to a service entity
        ''' </summary>
        ''' <param name="service">Service holding the list of translators</param>
        ''' <param name="value">Business entity value that needs to be converted</param>
        ''' <returns>Service entity</returns>
        ''' <remarks>This is a one way mapping without the original value changes and dates in local timezones.
        ''' So when a service entity is received convert the date/time to local time zone before using it in the UI</remarks>
        Protected Overrides Function BusinessToService(ByVal service As IEntityTranslatorService, ByVal value As NB.cStaffPerson) As WB.StaffPerson
            Dim retVal As New WB.StaffPerson
            With retVal
                .isNew = value.isNew
                .isChanged = value.isChanged
                .ID = value.ID
                .UserID = value.UserID
                .FirstName = value.FirstName
                .MiddleInitial = value.MiddleInitial
                .LastName = value.LastName
                .LastNameSuffix = value.LastNameSuffix
                .EmailAddress = value.EmailAddress
                .JobTitleCd = value.JobTitleCd
                .StaffTypeCd = value.StaffTypeCd
                .EncrAppPassword = value.EncrAppPassword
                ' A date left as loaded has a local value equal to its saved UTC value after
                ' ToLocalTime, so the saved value is sent back as received. For example, a saved
                ' 15:00 UTC shown as 10:00 at UTC-5 goes back as 15:00 UTC, while an edit to 11:00
                ' sends 11:00.
                If value.PWExpirationDtAsSaved.ToLocalTime.Equals(value.PWExpirationDt) Then
                    .PWExpirationDt = value.PWExpirationDtAsSaved
                Else
                    .PWExpirationDt = value.PWExpirationDt
                End If
                .PWLockedIn = value.PWLockedIn
                ' Same unchanged-date test as for the password expiration date.
                If value.LastLogonDtAsSaved.ToLocalTime.Equals(value.LastLogonDt) Then
                    .LastLogonDt = value.LastLogonDtAsSaved
                Else
                    .LastLogonDt = value.LastLogonDt
                End If
                .LogonAttemptsNr = value.LogonAttemptsNr
                .PrevPassword1 = value.PrevPassword1
                .PrevPassword2 = value.PrevPassword2
                .PrevPassword3 = value.PrevPassword3
                .PWResetIn = value.PWResetIn

                ' AndAlso binds tighter than OrElse, so the saved value is sent when both dates
                ' exist and match after conversion, or when neither exists. If only one exists,
                ' because the date was newly set or cleared, the current value is sent.
                If value.LastPWChgDt.HasValue AndAlso value.LastPWChgDtAsSaved.HasValue AndAlso value.LastPWChgDtAsSaved.Value.ToLocalTime.Equals(value.LastPWChgDt.Value) _
                    OrElse ((value.LastPWChgDt.HasValue OrElse value.LastPWChgDtAsSaved.HasValue) = False) Then
                    .LastPWChgDt = value.LastPWChgDtAsSaved
                Else
                    .LastPWChgDt = value.LastPWChgDt
                End If
                .Status = value.Status

                ' Only a new entity gets a creator from GetStfpID and the current UTC time as its
                ' insert date. Existing records keep the values they were loaded with.
                If value.isNew = True Then
                    .InsertStfpID = Me.GetStfpID
                Else
                    .InsertStfpID = value.InsertStfpID
                End If

                If value.isNew = True Then
                    .InsertDt = Date.UtcNow
                Else
                    .InsertDt = value.InsertDt
                End If

                ' New and changed entities both get a fresh modifier and UTC modify time. For a
                ' new record, the insert and modify stamps come from separate GetStfpID and
                ' Date.UtcNow calls, so the two times can differ slightly.
                If value.isChanged = True Or value.isNew = True Then
                    .ModifyStfpID = Me.GetStfpID
                Else
                    .ModifyStfpID = value.ModifyStfpID
                End If

                If value.isChanged = True Or value.isNew = True Then
                    .ModifyDt = Date.UtcNow
                Else
                    .ModifyDt = value.ModifyDt
                End If

                ' CacheNr and UpdateStfpId pass through unchanged in both directions.
                .CacheNr = value.CacheNr
                .UpdateStfpId = value.UpdateStfpId

                ' Same nullable unchanged-date test as LastPWChgDt: the saved value is sent when
                ' both dates exist and match, or when both are Nothing.
                If (value.UpdateDt IsNot Nothing AndAlso
                    value.UpdateDtAsSaved IsNot Nothing AndAlso
                    value.UpdateDtAsSaved.Value.ToLocalTime.Equals(value.UpdateDt.Value)) OrElse
                    ((value.UpdateDt IsNot Nothing OrElse value.UpdateDtAsSaved IsNot Nothing) = False) Then
                    .UpdateDt = value.UpdateDtAsSaved
                Else
                    .UpdateDt = value.UpdateDt
                End If

                ' Each child list and its deleted counterpart is converted as an array through
                ' service.Translate. Every business list must be set, because ToArray is called on
                ' it directly.
                .ClinicStaffList = service.Translate(Of WB.ClinicStaff())(value.cClinicStaffList.ToArray)
                .ClinicStaffDeletedList = service.Translate(Of WB.ClinicStaff())(value.cClinicStaffDeletedList.ToArray)

                .UserClinicsList = service.Translate(Of WB.UserClinics())(value.cUserClinicsList.ToArray)
                .UserClinicsDeletedList = service.Translate(Of WB.UserClinics())(value.cUserClinicsDeletedList.ToArray)

                .BFPCList = service.Translate(Of WB.BFPC())(value.cBFPCList.ToArray)
                .BFPCDeletedList = service.Translate(Of WB.BFPC())(value.cBFPCDeletedList.ToArray)
            End With
            Return retVal
        End Function

        ''' <summary>
        ''' The entity will be converted to a business entity
        ''' </summary>
        ''' <param name="service">Service holdign the list of translators</param>
        ''' <param name="value">Service entity value that needs to be converted</param>
        ''' <returns>Business entity</returns>
        ''' <remarks>Since the dates are always received in UTC timezone make sure to convert to local time zone so that
        ''' the data is displayed in local time zone</remarks>
        Protected Overrides Function ServiceToBusiness(ByVal service As IEntityTranslatorService, ByVal value As WB.StaffPerson) As NB.cStaffPerson
            Dim retVal As New NB.cStaffPerson
            With retVal
                ' Each field is recorded in OriginalValues under its property name right after it
                ' is set, building the snapshot of the values as loaded.
                .OriginalValues.Clear()

                .ID = value.ID
                .OriginalValues.Add("ID", value.ID)
                .UserID = value.UserID
                .OriginalValues.Add("UserID", value.UserID)
                .FirstName = value.FirstName
                .OriginalValues.Add("FirstName", value.FirstName)
                .MiddleInitial = value.MiddleInitial
                .OriginalValues.Add("MiddleInitial", value.MiddleInitial)
                .LastName = value.LastName
                .OriginalValues.Add("LastName", value.LastName)
                .LastNameSuffix = value.LastNameSuffix
                .OriginalValues.Add("LastNameSuffix", value.LastNameSuffix)
                .EmailAddress = value.EmailAddress
                .OriginalValues.Add("EmailAddress", value.EmailAddress)
                .JobTitleCd = value.JobTitleCd
                .OriginalValues.Add("JobTitleCd", value.JobTitleCd)
                .StaffTypeCd = value.StaffTypeCd
                .OriginalValues.Add("StaffTypeCd", value.StaffTypeCd)
                .EncrAppPassword = value.EncrAppPassword
                .OriginalValues.Add("EncrAppPassword", value.EncrAppPassword)
                ' Each date is split three ways: the local time goes in the main property, the raw
                ' service value in AsSaved for BusinessToService to compare against, and the date
                ' part in the Date field. OriginalValues records the local value.
                .PWExpirationDt = value.PWExpirationDt.ToLocalTime
                .PWExpirationDtAsSaved = value.PWExpirationDt
                .PWExpirationDtDate = .PWExpirationDt.Date
                .OriginalValues.Add("PWExpirationDt", .PWExpirationDt)
                .PWLockedIn = value.PWLockedIn
                .OriginalValues.Add("PWLockedIn", value.PWLockedIn)
                .LastLogonDt = value.LastLogonDt.ToLocalTime
                .LastLogonDtAsSaved = value.LastLogonDt
                .LastLogonDtDate = .LastLogonDt.Date
                .OriginalValues.Add("LastLogonDt", .LastLogonDt)
                .LogonAttemptsNr = value.LogonAttemptsNr
                .OriginalValues.Add("LogonAttemptsNr", value.LogonAttemptsNr)
                .PrevPassword1 = value.PrevPassword1
                .OriginalValues.Add("PrevPassword1", value.PrevPassword1)
                .PrevPassword2 = value.PrevPassword2
                .OriginalValues.Add("PrevPassword2", value.PrevPassword2)
                .PrevPassword3 = value.PrevPassword3
                .OriginalValues.Add("PrevPassword3", value.PrevPassword3)
                .PWResetIn = value.PWResetIn
                .OriginalValues.Add("PWResetIn", value.PWResetIn)
                ' A missing LastPWChgDt leaves the local, AsSaved and Date fields empty.
                ' BusinessToService then sees neither date set and sends Nothing back unless the
                ' user enters one.
                If value.LastPWChgDt.HasValue Then
                    .LastPWChgDt = value.LastPWChgDt.Value.ToLocalTime
                    .LastPWChgDtAsSaved = value.LastPWChgDt
                    .LastPWChgDtDate = .LastPWChgDt.Value.Date
                Else
                    .LastPWChgDt = value.LastPWChgDt
                    .LastPWChgDtAsSaved = value.LastPWChgDt
                    .LastPWChgDtDate = Nothing
                End If
                .OriginalValues.Add("LastPWChgDt", .LastPWChgDt)
                .Status = value.Status
                .OriginalValues.Add("Status", value.Status)
                .InsertStfpID = value.InsertStfpID
                .OriginalValues.Add("InsertStfpID", value.InsertStfpID)
                ' InsertDt is kept as received, with a separate local copy for display.
                ' BusinessToService returns it unchanged for existing records.
                .InsertDt = value.InsertDt
                .OriginalValues.Add("InsertDt", value.InsertDt)
                .LocalInsertDt = value.InsertDt.ToLocalTime
                .ModifyStfpID = value.ModifyStfpID
                .OriginalValues.Add("ModifyStfpID", value.ModifyStfpID)
                ' Resolves the modifier's user name, loading the name dictionary on first use if
                ' none was given at construction. An unknown ID gives an empty name.
                .ModifiedUserName = GetUserName(value.ModifyStfpID)
                .ModifyDt = value.ModifyDt
                .OriginalValues.Add("ModifyDt", value.ModifyDt)
                ' ModifiedDate formats the raw value and LocalModifiedDate the converted one, so
                ' the two can show different days when the offset crosses midnight. The / in the
                ' pattern is the current culture's date separator.
                .ModifiedDate = value.ModifyDt.ToString("MM/dd/yyyy")
                .LocalModifiedDt = value.ModifyDt.ToLocalTime
                .LocalModifiedDate = value.ModifyDt.ToLocalTime.ToString("MM/dd/yyyy")
                .CacheNr = value.CacheNr
                .OriginalValues.Add("CacheNr", value.CacheNr)
                .UpdateStfpId = value.UpdateStfpId
                .OriginalValues.Add("UpdateStfpId", value.UpdateStfpId)

                ' Same Nothing handling as LastPWChgDt, leaving all three update date fields empty
                ' when the service sends none.
                If value.UpdateDt IsNot Nothing Then
                    .UpdateDt = value.UpdateDt.Value.ToLocalTime
                    .UpdateDtAsSaved = value.UpdateDt
                    .UpdateDtDate = .UpdateDt.Value.Date
                Else
                    .UpdateDt = value.UpdateDt
                    .UpdateDtAsSaved = value.UpdateDt
                    .UpdateDtDate = Nothing
                End If
                .OriginalValues.Add("UpdateDt", .UpdateDt)

                ' Each translated array is wrapped in a ClientList, the list type
                ' BusinessToService later reads back with ToArray.
                Dim clinicStaffList As NB.cClinicStaff() = service.Translate(Of NB.cClinicStaff())(value.ClinicStaffList)
                .cClinicStaffList = New Infrastructure.Interface.BusinessEntities.ClientList(Of NB.cClinicStaff)(clinicStaffList)
                Dim clinicStaffDeletedList As NB.cClinicStaff() = service.Translate(Of NB.cClinicStaff())(value.ClinicStaffDeletedList)
                .cClinicStaffDeletedList = New Infrastructure.Interface.BusinessEntities.ClientList(Of NB.cClinicStaff)(clinicStaffDeletedList)

                Dim userClinicsList As NB.cUserClinics() = service.Translate(Of NB.cUserClinics())(value.UserClinicsList)
                .cUserClinicsList = New Infrastructure.Interface.BusinessEntities.ClientList(Of NB.cUserClinics)(userClinicsList)
                Dim userClinicsDeletedList As NB.cUserClinics() = service.Translate(Of NB.cUserClinics())(value.UserClinicsDeletedList)
                .cUserClinicsDeletedList = New Infrastructure.Interface.BusinessEntities.ClientList(Of NB.cUserClinics)(userClinicsDeletedList)

                Dim bfpcList As NB.cBFPC() = service.Translate(Of NB.cBFPC())(value.BFPCList)
                .cBFPCList = New Infrastructure.Interface.BusinessEntities.ClientList(Of NB.cBFPC)(bfpcList)
                Dim bfpcDeletedList As NB.cBFPC() = service.Translate(Of NB.cBFPC())(value.BFPCDeletedList)
                .cBFPCDeletedList = New Infrastructure.Interface.BusinessEntities.ClientList(Of NB.cBFPC)(bfpcDeletedList)

            End With

            Return retVal
        End Function

    End Class

End Namespace
