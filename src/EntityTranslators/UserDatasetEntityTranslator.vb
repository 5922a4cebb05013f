Imports TALMEBEX.Infrastructure.Library.EntityTranslators
Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Imports NB = TALMEBEX.SystemWide.SearchUsers.Interface.BusinessEntities
Imports WB = TALMEBEX.Services.SystemAdministration.BusinessObjects

Namespace EntityTranslators
    ''' <summary>
    ''' Maps a user dataset, its staff persons and the roles that may be given, between client
    ''' and service entities. Each list goes through the translator service.
    ''' </summary>
    Public Class UserDatasetEntityTranslator
        Inherits EntityMapperTranslator(Of NB.cUserDatasetEntity, WB.UserDatasetEntity)

        ''' <summary>
        ''' Each client list becomes an array that the translator service converts element by
        ''' element, using the translators registered for StaffPerson and AvailableRole. The service
        ''' throws when one of those is missing.
        ''' </summary>
        Protected Overrides Function BusinessToService(ByVal service As IEntityTranslatorService, ByVal value As NB.cUserDatasetEntity) As WB.UserDatasetEntity
            Dim retVal As New WB.UserDatasetEntity
            With retVal
                .StaffPersonList = service.Translate(Of WB.StaffPerson())(value.cStaffPersonList.ToArray)
                .AvailableRoleList = service.Translate(Of WB.AvailableRole())(value.cAvailableRoleList.ToArray)
            End With
            Return retVal
        End Function

        ''' <summary>
        ''' The reverse direction runs each service array through the translator service and wraps
        ''' the translated array in a new ClientList.
        ''' </summary>
        Protected Overrides Function ServiceToBusiness(ByVal service As IEntityTranslatorService, ByVal value As WB.UserDatasetEntity) As NB.cUserDatasetEntity
            Dim retVal As New NB.cUserDatasetEntity
            With retVal
                .cStaffPersonList = New ClientList(Of NB.cStaffPerson)(service.Translate(Of NB.cStaffPerson())(value.StaffPersonList))
                .cAvailableRoleList = New ClientList(Of NB.cAvailableRole)(service.Translate(Of NB.cAvailableRole())(value.AvailableRoleList))
            End With
            Return retVal
        End Function
    End Class

    ''' <summary>Maps a set of user search results between client and service entities.</summary>
    Public Class UserSearchResultsDatasetEntityTranslator
        Inherits EntityMapperTranslator(Of NB.cUserSearchResultsDatasetEntity, WB.UserSearchResultsDatasetEntity)

        ''' <summary>
        ''' The search results go through the translator service as an array, so a
        ''' StaffPersonSearchResult translator must also be registered.
        ''' </summary>
        Protected Overrides Function BusinessToService(ByVal service As IEntityTranslatorService, ByVal value As NB.cUserSearchResultsDatasetEntity) As WB.UserSearchResultsDatasetEntity
            Dim retVal As New WB.UserSearchResultsDatasetEntity
            retVal.StaffPersonSearchResultList = service.Translate(Of WB.StaffPersonSearchResult())(value.cStaffPersonSearchResultList.ToArray)
            Return retVal
        End Function

        Protected Overrides Function ServiceToBusiness(ByVal service As IEntityTranslatorService, ByVal value As WB.UserSearchResultsDatasetEntity) As NB.cUserSearchResultsDatasetEntity
            Dim retVal As New NB.cUserSearchResultsDatasetEntity
            ' The translated array is wrapped in a new ClientList rather than added to the list
            ' this instance created.
            retVal.cStaffPersonSearchResultList = New ClientList(Of NB.cStaffPersonSearchResult)(service.Translate(Of NB.cStaffPersonSearchResult())(value.StaffPersonSearchResultList))
            Return retVal
        End Function
    End Class
End Namespace
