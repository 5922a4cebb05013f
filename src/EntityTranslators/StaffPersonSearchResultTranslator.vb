' Converts staff person search results between the client-side cStaffPersonSearchResult and the
' service-side StaffPersonSearchResult. Going to the service, it copies the change flags and every
' field one to one. Coming back, it copies the same fields and records each in OriginalValues as
' the baseline for later change detection. It also has an inserter id, with a fallback to the
' login service, and a lazily loaded user-name map, but neither conversion calls them.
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
    Public Class StaffPersonSearchResultTranslator
        Inherits EntityMapperTranslator(Of cStaffPersonSearchResult, StaffPersonSearchResult)

        ''' <summary>
        ''' Inserter id; while it is Guid.Empty, GetStfpID fetches the current user's id from the
        ''' login service.
        ''' </summary>
        Private _stfpId As Guid
        ''' <summary>
        ''' User id to name map, supplied by the constructor or loaded once by GetUserName.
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
        ''' Returns the configured id, or the login service's current user id when the field is
        ''' Guid.Empty; the fallback is fetched again on every call.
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
        ''' Fetches the map only while _users is Nothing; an unknown id, or a Nothing reply from the
        ''' service, yields an empty string.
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

        Protected Overrides Function BusinessToService(ByVal service As IEntityTranslatorService, ByVal value As cStaffPersonSearchResult) As StaffPersonSearchResult
            Dim obj As New StaffPersonSearchResult

            ' The isNew and isChanged flags travel to the service but are not read back in
            ' ServiceToBusiness.
            obj.isNew = value.isNew
            obj.isChanged = value.isChanged
            obj.ID = value.ID
            obj.UserId = value.UserId
            obj.FirstName = value.FirstName
            obj.MiddleInitial = value.MiddleInitial
            obj.LastName = value.LastName
            obj.LastNameSuffix = value.LastNameSuffix
            obj.LockedIn = value.LockedIn
            obj.Status = value.Status
            obj.LocalAgencies = value.LocalAgencies

            Return obj
        End Function

        Protected Overrides Function ServiceToBusiness(ByVal service As IEntityTranslatorService, ByVal value As StaffPersonSearchResult) As cStaffPersonSearchResult
            Dim obj As New cStaffPersonSearchResult

            ' Empties the baseline so it matches exactly the field values loaded below.
            obj.OriginalValues.Clear()

            obj.ID = value.ID
            obj.OriginalValues.Add("ID", value.ID)
            obj.UserId = value.UserId
            obj.OriginalValues.Add("UserId", value.UserId)
            obj.FirstName = value.FirstName
            obj.OriginalValues.Add("FirstName", value.FirstName)
            obj.MiddleInitial = value.MiddleInitial
            obj.OriginalValues.Add("MiddleInitial", value.MiddleInitial)
            obj.LastName = value.LastName
            obj.OriginalValues.Add("LastName", value.LastName)
            obj.LastNameSuffix = value.LastNameSuffix
            obj.OriginalValues.Add("LastNameSuffix", value.LastNameSuffix)
            obj.LockedIn = value.LockedIn
            obj.OriginalValues.Add("LockedIn", value.LockedIn)
            obj.Status = value.Status
            obj.OriginalValues.Add("Status", value.Status)
            obj.LocalAgencies = value.LocalAgencies
            obj.OriginalValues.Add("LocalAgencies", value.LocalAgencies)

            Return obj
        End Function

    End Class
End Namespace
