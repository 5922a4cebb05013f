Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.Infrastructure.Library.EntityTranslators
Imports TALMEBEX.SystemWide.SearchUsers.Interface.BusinessEntities

Imports LoginServiceInterface = TALMEBEX.LoginController.Interface.Services
Imports LoginServiceProxy = TALMEBEX.LoginController.Services
Imports WB = TALMEBEX.Services.SystemAdministration.BusinessObjects

Namespace EntityTranslators

    ''' <summary>
    ''' Converts roles in both directions between the client-side cAvailableRole and the
    ''' service-side AvailableRole, passing the nested role-unit arrays back to the translator
    ''' service for element conversion.
    ''' </summary>
    Public Class AvailableRoleTranslator
        Inherits EntityMapperTranslator(Of cAvailableRole, TALMEBEX.Services.SystemAdministration.BusinessObjects.AvailableRole)


#Region " Properties "

        ''' <summary>
        ''' Staff id override; when it is left as Guid.Empty, GetStfpID asks the login service
        ''' instead.
        ''' </summary>
        Private _stfpId As Guid
        ''' <summary>
        ''' Id-to-name lookup; Nothing means GetUserName loads it from the login service on first
        ''' use and keeps it.
        ''' </summary>
        Private _users As Dictionary(Of Guid, String)

        ' parameterless constructor
        Public Sub New()
            ' default constructor
        End Sub

        ' this constructor allows setting of the additional 
        ' properties by the default activator that is used 
        ' when no constructor is used to specify values
        Public Sub New(ByVal stfpId As Guid, ByVal users As Dictionary(Of Guid, String))
            ' initialize value
            _stfpId = stfpId
            ' The dictionary reference is stored as given, so later changes the caller makes to it
            ' are seen here.
            _users = users
        End Sub

        Public Overridable Property StfpID() As Guid
            Get
                Return _stfpId
            End Get
            Set(value As Guid)
                _stfpId = value
            End Set
        End Property

#End Region

#Region " Methods "
        ''' <summary>
        ''' Returns the stored id when one is set; otherwise it fetches the id from a new login
        ''' service on each call without caching, so repeated calls repeat the lookup.
        ''' </summary>
        Private Function GetStfpID() As Guid
            Dim wk_Guid As Guid = Guid.Empty
            If _stfpId.Equals(Nothing) OrElse _stfpId.Equals(Guid.Empty) Then
                Dim loginService As LoginServiceInterface.ILoginService = New LoginServiceProxy.LoginService
                wk_Guid = loginService.GetStfpID
            Else
                wk_Guid = _stfpId
            End If

            Return wk_Guid
        End Function
        ''' <summary>
        ''' Looks up a display name by id, loading the whole name map once on first need; an unknown
        ''' id, or a map the service returns as Nothing, yields String.Empty rather than an error.
        ''' </summary>
        Private Function GetUserName(ByVal id As Guid) As String
            Dim wk_string As String = String.Empty
            'Set the Users list
            If _users Is Nothing Then
                Dim loginService As LoginServiceInterface.ILoginService = New LoginServiceProxy.LoginService
                _users = loginService.GetUserNames
            End If
            ' Checked again because the service call above may return Nothing.
            If Not _users Is Nothing AndAlso _users.ContainsKey(id) Then
                wk_string = _users(id)
            End If
            Return wk_string
        End Function
#End Region

#Region " Mapping "
        ''' <summary>
        ''' Copies the tracking flags, ID and Name, then has the service translate both role-unit
        ''' lists; each list must be non-Nothing because ToArray is called on it directly.
        ''' </summary>
        Protected Overrides Function BusinessToService(ByVal service As IEntityTranslatorService, ByVal value As cAvailableRole) _
            As WB.AvailableRole

            Dim wk_role As New WB.AvailableRole

            With value
                wk_role.isNew = .isNew
                wk_role.isChanged = .isChanged
                wk_role.ID = .ID
                wk_role.Name = .Name
                ' Both lists are turned into arrays first because the service translation takes an
                ' array of role units.
                wk_role.AvailableRoleUnitList = service.Translate(Of TALMEBEX.Services.SystemAdministration.BusinessObjects.AvailableRoleUnit())(.cAvailableRoleUnitList.ToArray)
                wk_role.AvailableRoleUnitDeletedList = _
                service.Translate(Of TALMEBEX.Services.SystemAdministration.BusinessObjects.AvailableRoleUnit())(.cAvailableRoleUnitDeletedList.ToArray)

            End With
            Return wk_role
        End Function
        ''' <summary>
        ''' Builds a fresh client role and records each loaded scalar in OriginalValues as its
        ''' baseline; the new and changed flags are not copied here and keep the entity's defaults.
        ''' </summary>
        Protected Overrides Function ServiceToBusiness(ByVal service As IEntityTranslatorService, ByVal value As WB.AvailableRole) As cAvailableRole

            Dim wk_role As New cAvailableRole

            Dim wk_RoleUnitList() As cAvailableRoleUnit
            Dim wk_RoleUnitDeletedList() As cAvailableRoleUnit


            With wk_role

                'orginial values
                .OriginalValues.Clear()

                .ID = value.ID
                ' The Clear above means each Add starts from an empty collection, so adding a key
                ' cannot run into a leftover entry.
                .OriginalValues.Add("ID", value.ID)

                .Name = value.Name
                .OriginalValues.Add("Name", value.Name)


                ' Nested units go back through the translator service and are wrapped in
                ' ClientList instances for the client entity.
                wk_RoleUnitList = service.Translate(Of cAvailableRoleUnit())(value.AvailableRoleUnitList)
                .cAvailableRoleUnitList = New TALMEBEX.Infrastructure.Interface.BusinessEntities.ClientList(Of cAvailableRoleUnit)(wk_RoleUnitList)

                wk_RoleUnitDeletedList = service.Translate(Of cAvailableRoleUnit())(value.AvailableRoleUnitDeletedList)
                .cAvailableRoleUnitDeletedList = New TALMEBEX.Infrastructure.Interface.BusinessEntities.ClientList(Of cAvailableRoleUnit)(wk_RoleUnitDeletedList)


            End With

            Return wk_role
        End Function
#End Region

    End Class
End Namespace
