' Converts user clinic records both ways between the client-side cUserClinics entity and the
' service-side UserClinics object. ServiceToBusiness converts the received status dates to local
' time, keeps the raw values in AsSaved fields and records every field in OriginalValues.
' BusinessToService sends a raw saved date back whenever its local value was left unchanged. The
' staff ID and user name members use the same lookup pattern as the staff person translator.
Imports TALMEBEX.Infrastructure.Library.EntityTranslators
Imports TALMEBEX.Infrastructure.Interface.Services

Imports NB = TALMEBEX.SystemWide.SearchUsers.Interface.BusinessEntities
Imports WB = TALMEBEX.Services.SystemAdministration.BusinessObjects

Namespace EntityTranslators
    Public Class UserClinicsTranslator
        Inherits EntityMapperTranslator(Of NB.cUserClinics, WB.UserClinics)

        ''' <summary>
        ''' Staff ID that GetStfpID returns when set. Guid.Empty, the default, makes it fetch the
        ''' logged-in user's ID instead.
        ''' </summary>
        Private _stfpId As Guid

        ''' <summary>
        ''' Users connected to the specific staff person. Key is the staff person ID and value is the user name.
        ''' </summary>
        Private _users As Dictionary(Of Guid, String)

        Sub New()
        End Sub

        ''' <summary>
        ''' The given dictionary becomes the name cache for GetUserName; Nothing leaves it to be
        ''' loaded on first lookup.
        ''' </summary>
        Sub New(ByVal stfpId As Guid, ByVal users As Dictionary(Of Guid, String))
            Me._stfpId = stfpId
            Me._users = users
        End Sub

        ''' <summary>
        ''' A new value affects only later GetStfpID calls; Guid.Empty restores the logged-in user
        ''' fallback.
        ''' </summary>
        Public Overridable Property StfpID() As Guid
            Get
                Return _stfpId
            End Get
            Set(ByVal value As Guid)
                _stfpId = value
            End Set
        End Property

        ''' <remarks>
        ''' If the user Id is not specified then the system will insert the logged in user ID.
        ''' </remarks>
        Private Function GetStfpID() As Guid
            Dim retVal As Guid = Guid.Empty

            ' Nothing and Guid.Empty are the same Guid value. Each unset call creates a new
            ' LoginService and asks again, since nothing is cached.
            If Me._stfpId.Equals(Nothing) OrElse Me._stfpId.Equals(Guid.Empty) Then
                Dim loginService As LoginController.Interface.Services.ILoginService = New LoginController.Services.LoginService
                retVal = loginService.GetStfpID()
            Else
                retVal = Me._stfpId
            End If
            Return retVal
        End Function

        ''' <summary>
        ''' Get the user connected to the specific staff person
        ''' </summary>
        ''' <param name="id">Staff person ID</param>
        ''' <remarks>
        ''' Allowing to have many users for a staff person whereas there can only be 1 user.
        ''' </remarks>
        Private Function GetUserName(ByVal id As Guid) As String
            Dim retVal As String = String.Empty

            'If the users were never passed
            'To the translator then retrieve it from the database
            'Otherwise use the users passed in later
            If _users Is Nothing Then
                Dim loginService As LoginController.Interface.Services.ILoginService = New LoginController.Services.LoginService
                ' The loaded dictionary stays in _users for later calls. A Nothing result leaves
                ' the field Nothing, so the next call retries.
                _users = loginService.GetUserNames
            End If

            ' IDs without an entry give String.Empty rather than an exception from the indexer.
            If Not _users Is Nothing AndAlso _users.ContainsKey(id) Then
                retVal = _users(id)
            End If
            Return retVal
        End Function

        Protected Overrides Function BusinessToService(ByVal service As IEntityTranslatorService, ByVal value As NB.cUserClinics) As WB.UserClinics
            Dim retVal As New WB.UserClinics
            With retVal
                .isNew = value.isNew
                .isChanged = value.isChanged
                .ID = value.ID
                .LA_ID = value.LA_ID
                .FFClinicID = value.FFClinicID
                .FFLocalAgencyID = value.FFLocalAgencyID
                .Name = value.Name
                ' An unchanged StatusEffectiveDt, whose local value equals the saved UTC value
                ' after ToLocalTime, is sent back as saved. An edited one is sent as the edited
                ' value.
                If value.StatusEffectiveDtAsSaved.ToLocalTime.Equals(value.StatusEffectiveDt) Then
                    .StatusEffectiveDt = value.StatusEffectiveDtAsSaved
                Else
                    .StatusEffectiveDt = value.StatusEffectiveDt
                End If
                ' AndAlso groups before OrElse, so the saved end date is sent when both dates are
                ' set and match, or when both are Nothing. Setting or clearing the end date leaves
                ' one side Nothing and sends the current value; for example, a cleared date sends
                ' Nothing.
                If (value.StatusEndDt IsNot Nothing AndAlso value.StatusEndDtAsSaved IsNot Nothing AndAlso value.StatusEndDtAsSaved.Value.ToLocalTime.Equals(value.StatusEndDt.Value)) OrElse ((value.StatusEndDt IsNot Nothing OrElse value.StatusEndDtAsSaved IsNot Nothing) = False) Then
                    .StatusEndDt = value.StatusEndDtAsSaved
                Else
                    .StatusEndDt = value.StatusEndDt
                End If
                .StfP_ID = value.StfP_ID
            End With
            Return retVal
        End Function

        Protected Overrides Function ServiceToBusiness(ByVal service As IEntityTranslatorService, ByVal value As WB.UserClinics) As NB.cUserClinics
            Dim retVal As New NB.cUserClinics
            With retVal
                ' OriginalValues is rebuilt from scratch, one entry per field named after its
                ' property, with date entries holding the local values.
                .OriginalValues.Clear()

                .ID = value.ID
                .OriginalValues.Add("ID", value.ID)
                .LA_ID = value.LA_ID
                .OriginalValues.Add("LA_ID", value.LA_ID)
                .FFClinicID = value.FFClinicID
                .OriginalValues.Add("FFClinicID", value.FFClinicID)
                .FFLocalAgencyID = value.FFLocalAgencyID
                .OriginalValues.Add("FFLocalAgencyID", value.FFLocalAgencyID)
                .Name = value.Name
                .OriginalValues.Add("Name", value.Name)
                ' StatusEffectiveDt is not nullable, so it is always converted. StatusEndDt is
                ' converted only when present; a Nothing end date leaves all three end date fields
                ' empty.
                .StatusEffectiveDt = value.StatusEffectiveDt.ToLocalTime
                .StatusEffectiveDtAsSaved = value.StatusEffectiveDt
                .StatusEffectiveDtDate = .StatusEffectiveDt.Date
                .OriginalValues.Add("StatusEffectiveDt", .StatusEffectiveDt)
                If value.StatusEndDt IsNot Nothing Then
                    .StatusEndDt = value.StatusEndDt.Value.ToLocalTime
                    .StatusEndDtAsSaved = value.StatusEndDt
                    .StatusEndDtDate = .StatusEndDt.Value.Date
                Else
                    .StatusEndDt = value.StatusEndDt
                    .StatusEndDtAsSaved = value.StatusEndDt
                    .StatusEndDtDate = Nothing
                End If
                .OriginalValues.Add("StatusEndDt", .StatusEndDt)
                .StfP_ID = value.StfP_ID
                .OriginalValues.Add("StfP_ID", value.StfP_ID)
            End With
            Return retVal
        End Function
    End Class
End Namespace
