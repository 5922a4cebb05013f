Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.Infrastructure.Library.EntityTranslators
Imports TALMEBEX.SystemWide.SearchUsers.Interface.BusinessEntities

Imports LoginServiceInterface = TALMEBEX.LoginController.Interface.Services
Imports LoginServiceProxy = TALMEBEX.LoginController.Services
Imports WB = TALMEBEX.Services.SystemAdministration.BusinessObjects

Namespace EntityTranslators
    ''' <summary>
    ''' Maps a single role-unit link, made of a role id, a unit id and a business service code,
    ''' between client and service forms; unlike the role translator it has no nested lists.
    ''' </summary>
    Public Class AvailableRoleUnitTranslator
        Inherits EntityMapperTranslator(Of cAvailableRoleUnit, TALMEBEX.Services.SystemAdministration.BusinessObjects.AvailableRoleUnit)

#Region " Properties "
        ''' <summary>
        ''' Staff id override read by GetStfpID; Guid.Empty means ask the login service.
        ''' </summary>
        Private _stfpId As Guid
        ''' <summary>
        ''' Cached id-to-name map, filled from the login service when first needed if it was not
        ''' passed in.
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

#Region " Private "
        ''' <summary>
        ''' Falls back to a fresh login service call each time the stored id is empty; the fetched
        ''' id is not cached.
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
        ''' Loads the name map once, then returns the name for id, or String.Empty when the id is
        ''' absent.
        ''' </summary>
        Private Function GetUserName(ByVal id As Guid) As String
            Dim wk_string As String = String.Empty
            'Set the Users list
            If _users Is Nothing Then
                Dim loginService As LoginServiceInterface.ILoginService = New LoginServiceProxy.LoginService
                _users = loginService.GetUserNames
            End If
            ' Checked again because the service may have returned Nothing.
            If Not _users Is Nothing AndAlso _users.ContainsKey(id) Then
                wk_string = _users(id)
            End If
            Return wk_string
        End Function

#End Region

#Region " Mapping "
        ''' <summary>
        ''' Copies the tracking flags and the three key fields; no field here needs the translator
        ''' service because none of them is nested.
        ''' </summary>
        Protected Overrides Function BusinessToService(ByVal service As IEntityTranslatorService, ByVal value As cAvailableRoleUnit) _
            As WB.AvailableRoleUnit

            Dim wk_RoleUnit As New WB.AvailableRoleUnit

            With value
                wk_RoleUnit.isNew = .isNew
                wk_RoleUnit.isChanged = .isChanged
                wk_RoleUnit.Role_ID = .Role_ID
                wk_RoleUnit.Unit_ID = .Unit_ID
                wk_RoleUnit.BusinessServiceCd = .BusinessServiceCd
            End With
            Return wk_RoleUnit
        End Function
        ''' <summary>
        ''' Creates the client entity, clears its OriginalValues, then records each of the three
        ''' loaded values as it sets it.
        ''' </summary>
        Protected Overrides Function ServiceToBusiness(ByVal service As IEntityTranslatorService, ByVal value As WB.AvailableRoleUnit) As cAvailableRoleUnit

            Dim wk_RoleUnit As New cAvailableRoleUnit

            With wk_RoleUnit
                'orginial values
                .OriginalValues.Clear()

                .Role_ID = value.Role_ID
                ' Each key is the property's own name, so a lookup by property name finds the
                ' value the property was loaded with.
                .OriginalValues.Add("Role_ID", value.Role_ID)

                .Unit_ID = value.Unit_ID
                .OriginalValues.Add("Unit_ID", value.Unit_ID)

                .BusinessServiceCd = value.BusinessServiceCd
                .OriginalValues.Add("BusinessServiceCd", value.BusinessServiceCd)

            End With

            Return wk_RoleUnit
        End Function
#End Region

    End Class
End Namespace
