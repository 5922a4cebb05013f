Imports Microsoft.Practices.CompositeUI
Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.SystemWide.SearchUsers.EntityTranslators

''' <summary>
''' The class the host loads the module through: it registers the module's entity translators and
''' starts the controller that shows the module's views.
''' </summary>
Public Class ModuleInit
    Private ReadOnly _rootWorkItem As WorkItem

    Public Sub New(<ServiceDependency()> ByVal rootWorkItem As WorkItem)
        _rootWorkItem = rootWorkItem
    End Sub

    Public Sub Load()
        Dim translator As IEntityTranslatorService = _rootWorkItem.Services.Get(Of IEntityTranslatorService)(True)
        For Each entityTranslator As IEntityTranslator In New IEntityTranslator() {
            New UserDatasetEntityTranslator, New UserSearchResultsDatasetEntityTranslator, New StaffPersonTranslator,
            New StaffPersonSearchResultTranslator, New ClinicStaffTranslator, New ClinicStaffRoleTranslator, New UserClinicsTranslator,
            New BFPCTranslator, New BFPCDetailTranslator, New AvailableRoleTranslator, New AvailableRoleUnitTranslator}
            translator.RegisterEntityTranslator(entityTranslator)
        Next
        _rootWorkItem.Items.AddNew(Of ModuleController)()
    End Sub
End Class
