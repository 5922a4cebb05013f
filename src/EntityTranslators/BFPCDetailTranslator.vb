' Copies a detail record between the client entity and the service object, in both directions.
' ServiceToBusiness shows stored UTC dates in local time and keeps each stored value in a matching
' AsSaved property. It also records the loaded values in OriginalValues. BusinessToService later
' compares against the AsSaved copies, so an untouched date goes back exactly as stored, and it
' stamps the audit fields from the current staff id and UTC clock. The staff id and the name map
' come from the constructor, or from the login service when they were not supplied.
Imports TALMEBEX.Services.SystemAdministration.BusinessObjects


Namespace EntityTranslators

    Public Class BFPCDetailTranslator
        Inherits Infrastructure.Library.EntityTranslators.EntityMapperTranslator(Of [Interface].BusinessEntities.cBFPCDetail, BFPCDetail)


#Region "Property"
        ''' <summary>
        ''' Staff id stamped into the insert and modify audit fields. While it is empty, GetStfpID
        ''' asks the login service on every call.
        ''' </summary>
        Private _stfpId As Guid
        ''' <summary>
        ''' Map from id to user name for ModifiedUserName. It is Nothing until it is passed in or
        ''' loaded by GetUserName.
        ''' </summary>
        Private _users As Dictionary(Of Guid, String)

        ''' <summary>
        ''' Leaves the id empty and the map Nothing, so both are fetched from the login service when
        ''' first needed.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' With a non-empty id and a non-null map, neither helper calls the login service.
        ''' </summary>
        Public Sub New(ByVal stfpId As Guid, ByVal users As Dictionary(Of Guid, String))
            _stfpId = stfpId
            _users = users
        End Sub

        ''' <summary>
        ''' Setting a non-empty value makes later BusinessToService calls stamp this id instead of
        ''' the login service's.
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
        ''' Returns the stored id when one is set. Otherwise it asks a new login service and does
        ''' not keep the answer, so translating a new record calls the service twice (insert and
        ''' modify stamps).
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
        ''' Loads the map from the login service only while it is Nothing. Returns the mapped name,
        ''' or an empty string when the map is still Nothing or lacks the id.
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
                                                        ByVal value As [Interface].BusinessEntities.cBFPCDetail) As BFPCDetail
            Dim serviceDetail As New BFPCDetail() ' Instantiate the service BFPCDetail.


            serviceDetail.isNew = value.isNew
            serviceDetail.isChanged = value.isChanged

            serviceDetail.ID = value.ID
            serviceDetail.BFPeerCounselor_ID = value.BFPeerCounselor_ID

            ' Example: a stored 14:00 UTC is shown at UTC-5 as 09:00; if the field still reads
            ' 09:00, the stored 14:00 UTC is sent back. An edited value, or a date cleared to
            ' Nothing, is sent as the client holds it.
            If (Not value.EffectiveDt Is Nothing AndAlso Not value.EffectiveDtAsSaved Is Nothing) AndAlso _
              (value.EffectiveDtAsSaved.Value.ToLocalTime() = value.EffectiveDt.Value) Then

                'Data has not been changed by the user.
                serviceDetail.EffectiveDt = value.EffectiveDtAsSaved

            ElseIf value.EffectiveDt IsNot Nothing OrElse value.EffectiveDtAsSaved IsNot Nothing Then
                'Data has been changed by the user.
                serviceDetail.EffectiveDt = value.EffectiveDt
            Else
                ' Reached only when both values are Nothing, so the date stays Nothing.
                serviceDetail.EffectiveDt = value.EffectiveDtAsSaved
            End If

            ' Follows the same three-way rule as EffectiveDt: an unchanged value sends the saved
            ' copy, while an edited or cleared value sends the client's value.
            If (Not value.DeactivationDt Is Nothing AndAlso Not value.DeactivationDtAsSaved Is Nothing) AndAlso _
                          (value.DeactivationDtAsSaved.Value.ToLocalTime() = value.DeactivationDt.Value) Then
                'Data has not been changed by the user.
                serviceDetail.DeactivationDt = value.DeactivationDtAsSaved

            ElseIf value.DeactivationDt IsNot Nothing OrElse value.DeactivationDtAsSaved IsNot Nothing Then
                'Data has been changed by the user.
                serviceDetail.DeactivationDt = value.DeactivationDt
            Else
                serviceDetail.DeactivationDt = value.DeactivationDtAsSaved
            End If

            ' A new record gets the current staff id and UTC time as its creator stamp. An
            ' existing record keeps the stamp it was loaded with.
            If value.isNew Then
                serviceDetail.InsertStfpID = GetStfpID()
            Else
                serviceDetail.InsertStfpID = value.InsertStfpID
            End If

            If value.isNew Then
                serviceDetail.InsertDt = DateTime.UtcNow
            Else
                serviceDetail.InsertDt = value.InsertDt
            End If

            ' Or evaluates both flags. Any new or changed record is restamped as modified now by
            ' the current staff id, and an unchanged record passes its loaded stamp through.
            If value.isChanged Or value.isNew Then
                serviceDetail.ModifyStfpID = GetStfpID()
            Else
                serviceDetail.ModifyStfpID = value.ModifyStfpID
            End If

            If value.isChanged Or value.isNew Then
                serviceDetail.ModifyDt = DateTime.UtcNow
            Else
                serviceDetail.ModifyDt = value.ModifyDt
            End If

            Return serviceDetail
        End Function

        ' ------------------------------------------------------
        ' Overrides the ServiceToBusiness method for translating 
        ' service values into client values.
        ' ------------------------------------------------------
        Protected Overrides Function ServiceToBusiness(ByVal service As Infrastructure.Interface.Services.IEntityTranslatorService,
                                                       ByVal value As BFPCDetail) As [Interface].BusinessEntities.cBFPCDetail
            Dim clientBfpcDetail As New [Interface].BusinessEntities.cBFPCDetail() ' Instantiate the client BFPCDetail.


            ' Empties the snapshot so it holds only the values added below, as loaded from the
            ' service.
            clientBfpcDetail.OriginalValues.Clear()

            clientBfpcDetail.ID = value.ID
            clientBfpcDetail.OriginalValues.Add("ID", value.ID)
            clientBfpcDetail.BFPeerCounselor_ID = value.BFPeerCounselor_ID
            clientBfpcDetail.OriginalValues.Add("BFPeerCounselor_ID", value.BFPeerCounselor_ID)


            ' A stored date is shown in local time, while AsSaved keeps the stored value for
            ' BusinessToService to compare against.
            If value.EffectiveDt IsNot Nothing Then
                clientBfpcDetail.EffectiveDt = value.EffectiveDt.Value.ToLocalTime
                clientBfpcDetail.EffectiveDtAsSaved = value.EffectiveDt
                ' The date part of the local value shown. For example, 02:00 UTC is shown at
                ' UTC-5 as 21:00 on the previous day, and this takes that day.
                clientBfpcDetail.EffectiveDtDate = clientBfpcDetail.EffectiveDt.Value.Date

            Else
                ' With no stored date, the shown value, the saved copy and the date part are all
                ' Nothing.
                clientBfpcDetail.EffectiveDt = value.EffectiveDt
                clientBfpcDetail.EffectiveDtAsSaved = value.EffectiveDt

                clientBfpcDetail.EffectiveDtDate = Nothing
            End If
            ' The snapshot records the local value, the same form the user sees and edits.
            clientBfpcDetail.OriginalValues.Add("EffectiveDt", clientBfpcDetail.EffectiveDt)

            If value.DeactivationDt IsNot Nothing Then
                clientBfpcDetail.DeactivationDt = value.DeactivationDt.Value.ToLocalTime
                clientBfpcDetail.DeactivationDtAsSaved = value.DeactivationDt
                clientBfpcDetail.DeactivationDtDate = clientBfpcDetail.DeactivationDt.Value.Date

            Else
                clientBfpcDetail.DeactivationDt = value.DeactivationDt
                clientBfpcDetail.DeactivationDtAsSaved = value.DeactivationDt
                clientBfpcDetail.DeactivationDtDate = Nothing
            End If
            clientBfpcDetail.OriginalValues.Add("DeactivationDt", clientBfpcDetail.DeactivationDt)

            clientBfpcDetail.InsertStfpID = value.InsertStfpID
            clientBfpcDetail.OriginalValues.Add("InsertStfpID", value.InsertStfpID)

            clientBfpcDetail.InsertDt = value.InsertDt
            clientBfpcDetail.OriginalValues.Add("InsertDt", value.InsertDt)
            ' InsertDt and ModifyDt are plain DateTime values and are converted without a Nothing
            ' check.
            clientBfpcDetail.LocalInsertDt = value.InsertDt.ToLocalTime

            clientBfpcDetail.ModifyStfpID = value.ModifyStfpID
            clientBfpcDetail.OriginalValues.Add("ModifyStfpID", value.ModifyStfpID)

            ' An id that is not in the map gives an empty name.
            clientBfpcDetail.ModifiedUserName = GetUserName(value.ModifyStfpID)

            clientBfpcDetail.ModifyDt = value.ModifyDt
            clientBfpcDetail.OriginalValues.Add("ModifyDt", value.ModifyDt)
            ' Formatted from the UTC value, unlike LocalModifiedDate: 02:00 UTC on the 3rd gives
            ' the 3rd here but the 2nd at UTC-5. The slash is replaced by the current culture's
            ' date separator.
            clientBfpcDetail.ModifiedDate = value.ModifyDt.ToString("MM/dd/yyyy")
            clientBfpcDetail.LocalModifiedDt = value.ModifyDt.ToLocalTime
            clientBfpcDetail.LocalModifiedDate = value.ModifyDt.ToLocalTime.ToString("MM/dd/yyyy")


            Return clientBfpcDetail
        End Function


#End Region

    End Class

End Namespace
