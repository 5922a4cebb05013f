' Converts clinic staff assignments between the client-side cClinicStaff object and the
' service-side ClinicStaff entity, in both directions. Going to the service, it copies identity
' and change flags. For new records it stamps the creating user and a UTC creation time, and it
' hands both role lists to the shared translator service. Coming back, it copies each field and
' records it in OriginalValues as the loaded baseline, adds a local-time copy of the creation
' time, and wraps the translated role arrays in ClientList. The creator id comes from the
' constructor or property, or else from the login service; the user-name map is loaded lazily and
' then kept.
Imports TALMEBEX.Infrastructure.Library.EntityTranslators
Imports TALMEBEX.SystemWide.SearchUsers.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.Services

Imports System.Runtime.InteropServices
Imports TALMEBEX.LoginController.Interface
Imports TALMEBEX.LoginController.Interface.Services
Imports TALMEBEX.Services.SystemAdministration.BusinessObjects

Namespace EntityTranslators
    Public Class ClinicStaffTranslator
        Inherits EntityMapperTranslator(Of cClinicStaff, ClinicStaff)

        ''' <summary>
        ''' Id stamped as the inserter on new records; while it is Guid.Empty, GetStfpID asks the
        ''' login service instead.
        ''' </summary>
        Private _stfpId As Guid
        ''' <summary>
        ''' User id to name map, supplied by the constructor or loaded by GetUserName on first use
        ''' and reused afterwards.
        ''' </summary>
        Private _users As Dictionary(Of Guid, String)

        Sub New()

        End Sub

        Sub New(ByVal stfpId As Guid, ByVal users As Dictionary(Of Guid, String))
            _stfpId = stfpId
            _users = users
        End Sub

        Public Overridable Property StfpID() As Guid
            Get
                Return _stfpId
            End Get
            Set(ByVal value As Guid)
                _stfpId = value
            End Set
        End Property

        ''' <summary>
        ''' Uses the configured id unless it is Guid.Empty, which is also a Guid's Nothing value;
        ''' then it asks a new LoginService for the current user's id. The fallback is not stored,
        ''' so each new record translated without a configured id makes another service call.
        ''' </summary>
        Private Function GetStfpID() As Guid
            Dim id As Guid = Guid.Empty
            If (_stfpId.Equals(Nothing) OrElse _stfpId.Equals(Guid.Empty)) Then
                Dim svc As ILoginService = New LoginController.Services.LoginService
                id = svc.GetStfpID
            Else
                id = _stfpId
            End If
            Return id
        End Function

        ''' <summary>
        ''' Loads the map only while _users is Nothing, so a Nothing reply from the service means
        ''' the next call tries again. An id missing from the map returns an empty string.
        ''' </summary>
        Private Function GetUserName(ByVal id As Guid) As String
            Dim username As String = String.Empty
            If _users Is Nothing Then
                Dim svc As ILoginService = New LoginController.Services.LoginService
                _users = svc.GetUserNames
            End If
            If _users IsNot Nothing AndAlso _users.ContainsKey(id) Then
                username = _users(id)
            End If
            Return username
        End Function

        Protected Overrides Function BusinessToService(ByVal service As IEntityTranslatorService, ByVal value As cClinicStaff) As ClinicStaff
            Dim obj As New ClinicStaff

            obj.isNew = value.isNew
            obj.isChanged = value.isChanged
            obj.ID = value.ID
            obj.Cln_ID = value.Cln_ID
            obj.StfP_ID = value.StfP_ID

            ' Only new records get the current user as inserter; existing ones send back the value
            ' they were loaded with.
            If value.isNew Then
                obj.InsertStfpID = GetStfpID()  'The current user's value.
            Else
                obj.InsertStfpID = value.InsertStfpID
            End If

            If value.isNew Then
                ' Stored in UTC, which is why ServiceToBusiness derives LocalInsertDt with
                ' ToLocalTime.
                obj.InsertDt = Date.UtcNow
            Else
                obj.InsertDt = value.InsertDt
            End If
            ' Both the active and the deleted role lists are sent, with each element converted by
            ' the service's registered translator; a Nothing list would make ToArray throw.
            obj.ClinicStaffRoleList = service.Translate(Of ClinicStaffRole())(value.cClinicStaffRoleList.ToArray())
            obj.ClinicStaffRoleDeletedList = service.Translate(Of ClinicStaffRole())(value.cClinicStaffRoleDeletedList.ToArray())

            Return obj
        End Function

        Protected Overrides Function ServiceToBusiness(ByVal service As IEntityTranslatorService, ByVal value As ClinicStaff) As cClinicStaff
            Dim obj As New cClinicStaff

            ' Starts the baseline empty so it holds exactly the values loaded below, one entry per
            ' key.
            obj.OriginalValues.Clear()

            obj.ID = value.ID
            obj.OriginalValues.Add("ID", value.ID)

            obj.Cln_ID = value.Cln_ID
            obj.OriginalValues.Add("Cln_ID", value.Cln_ID)

            obj.StfP_ID = value.StfP_ID
            obj.OriginalValues.Add("StfP_ID", value.StfP_ID)

            obj.InsertStfpID = value.InsertStfpID
            obj.OriginalValues.Add("InsertStfpID", value.InsertStfpID)

            obj.InsertDt = value.InsertDt
            obj.OriginalValues.Add("InsertDt", value.InsertDt)
            ' Display copy only: InsertDt keeps the UTC value that BusinessToService returns
            ' unchanged for existing records.
            obj.LocalInsertDt = value.InsertDt.ToLocalTime()

            ' The service's role entities are translated back and wrapped in ClientList; deleted
            ' roles stay separate from active ones.
            Dim clinicStaffRoleList() As cClinicStaffRole = service.Translate(Of cClinicStaffRole())(value.ClinicStaffRoleList)
            obj.cClinicStaffRoleList = New ClientList(Of cClinicStaffRole)(clinicStaffRoleList)
            Dim clinicStaffRoleDeletedList() As cClinicStaffRole = service.Translate(Of cClinicStaffRole())(value.ClinicStaffRoleDeletedList)
            obj.cClinicStaffRoleDeletedList = New ClientList(Of cClinicStaffRole)(clinicStaffRoleDeletedList)

            Return obj
        End Function

    End Class
End Namespace
