' Copies a record of ids and a status between the client entity and the service object, in both
' directions. ServiceToBusiness copies the fields, snapshots them in OriginalValues, and adds
' local-time and formatted audit dates and the modifier's name. BusinessToService copies the same
' fields back and refreshes the audit stamps only for new or changed records. The staff id and
' user names come from the constructor when given, otherwise from the login service.
Imports TALMEBEX.Services.SystemAdministration.BusinessObjects

Namespace EntityTranslators

    Public Class ClinicStaffRoleTranslator
        Inherits Infrastructure.Library.EntityTranslators.EntityMapperTranslator(Of [Interface].BusinessEntities.cClinicStaffRole, ClinicStaffRole)

#Region "Property"
        ''' <summary>
        ''' Map from id to user name. It is Nothing until supplied or loaded once by GetUserName.
        ''' </summary>
        Private _users As Dictionary(Of Guid, String)
        ''' <summary>
        ''' Staff id used for the audit stamps. While empty, it is looked up from the login service
        ''' on every use.
        ''' </summary>
        Private _stfpId As Guid

        ''' <summary>
        ''' Nothing is preset, so the login service supplies the staff id and the names on demand.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Passing both values avoids login service lookups, as long as the map is not Nothing and
        ''' the id is not empty.
        ''' </summary>
        Public Sub New(ByVal stfpId As Guid, ByVal users As Dictionary(Of Guid, String))
            _stfpId = stfpId
            _users = users
        End Sub

        ''' <summary>
        ''' Setting a non-empty id here overrides the login service in later audit stamps.
        ''' </summary>
        Public Overridable Property StfpID() As Guid
            Get
                Return _stfpId
            End Get
            Set(ByVal value As Guid)
                _stfpId = value
            End Set
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Not cached: with an empty stored id, each call creates a new login service and asks it
        ''' for the id again.
        ''' </summary>
        Private Function GetStfpID() As Guid
            Dim uniqueKey As Guid = Guid.Empty
            If _stfpId.Equals(Nothing) OrElse _stfpId.Equals(Guid.Empty) Then
                Dim loginService As LoginController.Interface.Services.ILoginService = New LoginController.Services.LoginService
                uniqueKey = loginService.GetStfpID
            Else
                uniqueKey = _stfpId
            End If
            Return uniqueKey
        End Function

        ''' <summary>
        ''' Loads the map only while it is Nothing. Returns an empty string when the map is still
        ''' Nothing or does not hold the id.
        ''' </summary>
        Private Function GetUserName(id As Guid) As String
            Dim result As String = String.Empty
            If _users Is Nothing Then
                Dim loginService As LoginController.Interface.Services.ILoginService = New LoginController.Services.LoginService
                _users = loginService.GetUserNames()
            End If
            If _users IsNot Nothing AndAlso _users.ContainsKey(id) Then
                result = _users(id)
            End If
            Return result
        End Function

        ' ------------------------------------------------------
        ' Overrides the BusinessToService method for translating 
        ' client values into service values.
        ' ------------------------------------------------------
        Protected Overrides Function BusinessToService(ByVal service As Infrastructure.Interface.Services.IEntityTranslatorService,
                                                        ByVal value As [Interface].BusinessEntities.cClinicStaffRole) As ClinicStaffRole
            Dim serviceClinicStaffRole As New ClinicStaffRole() ' Instantiate the service ClinicStaffRole.

            serviceClinicStaffRole.isNew = value.isNew
            serviceClinicStaffRole.isChanged = value.isChanged

            ' The ids and the status pass through unchanged. Only the audit fields below depend on
            ' the isNew and isChanged flags.
            serviceClinicStaffRole.ID = value.ID
            serviceClinicStaffRole.ClnStfp_ID = value.ClnStfp_ID
            serviceClinicStaffRole.Role_ID = value.Role_ID
            serviceClinicStaffRole.Status = value.Status


            ' A new record is stamped as created now, by the current staff id. An existing record
            ' keeps its loaded insert stamp.
            If value.isNew Then
                serviceClinicStaffRole.InsertStfpID = GetStfpID()
            Else
                serviceClinicStaffRole.InsertStfpID = value.InsertStfpID
            End If

            If value.isNew Then
                serviceClinicStaffRole.InsertDt = DateTime.UtcNow
            Else
                serviceClinicStaffRole.InsertDt = value.InsertDt
            End If

            ' With Or, either flag restamps the modifier and the UTC time. When neither flag is
            ' set, the loaded values pass through.
            If value.isChanged Or value.isNew Then
                serviceClinicStaffRole.ModifyStfpID = GetStfpID()
            Else
                serviceClinicStaffRole.ModifyStfpID = value.ModifyStfpID
            End If

            If value.isChanged Or value.isNew Then
                serviceClinicStaffRole.ModifyDt = DateTime.UtcNow
            Else
                serviceClinicStaffRole.ModifyDt = value.ModifyDt
            End If


            Return serviceClinicStaffRole
        End Function

        ' ------------------------------------------------------
        ' Overrides the ServiceToBusiness method for translating 
        ' service values into client values.
        ' ------------------------------------------------------
        Protected Overrides Function ServiceToBusiness(ByVal service As Infrastructure.Interface.Services.IEntityTranslatorService,
                                                       ByVal value As ClinicStaffRole) As [Interface].BusinessEntities.cClinicStaffRole
            Dim clientClinicStaffRole As New [Interface].BusinessEntities.cClinicStaffRole() ' Instantiate the client ClinicStaffRole.

            ' Empties the snapshot, which then holds exactly the loaded values added below.
            clientClinicStaffRole.OriginalValues.Clear()

            clientClinicStaffRole.ID = value.ID
            clientClinicStaffRole.OriginalValues.Add("ID", value.ID)
            clientClinicStaffRole.ClnStfp_ID = value.ClnStfp_ID
            clientClinicStaffRole.OriginalValues.Add("ClnStfp_ID", value.ClnStfp_ID)
            clientClinicStaffRole.Role_ID = value.Role_ID
            clientClinicStaffRole.OriginalValues.Add("Role_ID", value.Role_ID)
            clientClinicStaffRole.Status = value.Status
            clientClinicStaffRole.OriginalValues.Add("Status", value.Status)

            clientClinicStaffRole.InsertStfpID = value.InsertStfpID
            clientClinicStaffRole.OriginalValues.Add("InsertStfpID", value.InsertStfpID)

            clientClinicStaffRole.InsertDt = value.InsertDt
            clientClinicStaffRole.OriginalValues.Add("InsertDt", value.InsertDt)
            ' The stored InsertDt is kept as is, and only this display copy is converted to local
            ' time.
            clientClinicStaffRole.LocalInsertDt = value.InsertDt.ToLocalTime


            clientClinicStaffRole.ModifyStfpID = value.ModifyStfpID
            clientClinicStaffRole.OriginalValues.Add("ModifyStfpID", value.ModifyStfpID)
            ' An id that is not in the map gives an empty string.
            clientClinicStaffRole.ModifiedUserName = GetUserName(value.ModifyStfpID)

            clientClinicStaffRole.ModifyDt = value.ModifyDt
            clientClinicStaffRole.OriginalValues.Add("ModifyDt", value.ModifyDt)
            ' Taken from the UTC value, so near midnight it can differ by a day from
            ' LocalModifiedDate. The slash uses the current culture's date separator.
            clientClinicStaffRole.ModifiedDate = value.ModifyDt.ToString("MM/dd/yyyy")
            clientClinicStaffRole.LocalModifiedDt = value.ModifyDt.ToLocalTime
            clientClinicStaffRole.LocalModifiedDate = value.ModifyDt.ToLocalTime.ToString("MM/dd/yyyy")

            Return clientClinicStaffRole
        End Function

#End Region

    End Class

End Namespace
