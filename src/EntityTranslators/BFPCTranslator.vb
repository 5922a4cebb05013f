' Copies a parent record and its two detail lists between the client entity and the service
' object, in both directions. ServiceToBusiness shows RecordedDt and the audit dates in local time
' and keeps the stored RecordedDt in RecordedDtAsSaved. It snapshots the loaded values in
' OriginalValues and sends both detail lists through the translator service. BusinessToService
' reverses this: it returns an untouched RecordedDt exactly as stored, stamps the audit fields for
' new or changed records, and translates both client lists back to BFPCDetail arrays. The staff id
' and user names come from the constructor when supplied, otherwise from the login service.
Imports TALMEBEX.Services.SystemAdministration.BusinessObjects

Namespace EntityTranslators

    Public Class BFPCTranslator
        Inherits Infrastructure.Library.EntityTranslators.EntityMapperTranslator(Of [Interface].BusinessEntities.cBFPC, BFPC)

#Region "Property"
        ''' <summary>
        ''' Map from id to user name for ModifiedUserName. It stays Nothing until supplied or loaded
        ''' by GetUserName.
        ''' </summary>
        Private _users As Dictionary(Of Guid, String)
        ''' <summary>
        ''' Staff id for the audit stamps. An empty value means GetStfpID asks the login service on
        ''' each call.
        ''' </summary>
        Private _stfpId As Guid

        ''' <summary>
        ''' Both the id and the map start unset, so each is fetched from the login service when
        ''' first needed.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' A non-empty id and a non-null map let this translator work without any login service
        ''' call.
        ''' </summary>
        Public Sub New(ByVal stfpId As Guid, ByVal users As Dictionary(Of Guid, String))
            _stfpId = stfpId
            _users = users
        End Sub

        ''' <summary>
        ''' A non-empty value set here replaces the login service's id in later audit stamps.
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
        ''' Uses the stored id when set; otherwise it gets the id from a new login service each time
        ''' and does not cache it.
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
        ''' The map is loaded at most once while non-null. A missing map or a missing id gives an
        ''' empty string, never an exception.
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
                                                        ByVal value As [Interface].BusinessEntities.cBFPC) As BFPC
            Dim serviceBfpc As New BFPC() ' Instantiate the service BFPC.

            serviceBfpc.isNew = value.isNew
            serviceBfpc.isChanged = value.isChanged

            serviceBfpc.ID = value.ID
            serviceBfpc.Stfp_ID = value.Stfp_ID

            ' RecordedDt is a plain DateTime, and Equals compares ticks only, not Kind. Example: a
            ' stored 14:00 UTC is shown at UTC-5 as 09:00; if it still reads 09:00, the stored
            ' 14:00 UTC goes back. If it was edited to 10:00, that local 10:00 is sent
            ' unconverted.
            If value.RecordedDtAsSaved.ToLocalTime.Equals(value.RecordedDt) Then
                'Data has not been changed by the user.
                serviceBfpc.RecordedDt = value.RecordedDtAsSaved

            Else
                'Data has been changed by the user.
                serviceBfpc.RecordedDt = value.RecordedDt
            End If

            ' The code, phone, address and note fields are copied unchanged in both directions.
            serviceBfpc.LanguageCd = value.LanguageCd
            serviceBfpc.EducationLevelCd = value.EducationLevelCd
            serviceBfpc.BreastFeedingEdCd = value.BreastFeedingEdCd
            serviceBfpc.PrimaryAreaCode = value.PrimaryAreaCode
            serviceBfpc.PrimaryPhoneNr = value.PrimaryPhoneNr
            serviceBfpc.PrimaryPhoneTypeCd = value.PrimaryPhoneTypeCd
            serviceBfpc.AlternateAreaCode = value.AlternateAreaCode
            serviceBfpc.AlternatePhoneNr = value.AlternatePhoneNr
            serviceBfpc.AlternatePhoneTypeCd = value.AlternatePhoneTypeCd
            serviceBfpc.City = value.City
            serviceBfpc.ZipCode = value.ZipCode
            serviceBfpc.Notes = value.Notes

            ' Only a new record takes the current staff id and UTC time as its creator stamp.
            ' Other records keep the loaded stamp.
            If value.isNew Then
                serviceBfpc.InsertStfpID = GetStfpID()
            Else
                serviceBfpc.InsertStfpID = value.InsertStfpID
            End If

            If value.isNew Then
                serviceBfpc.InsertDt = DateTime.UtcNow
            Else
                serviceBfpc.InsertDt = value.InsertDt
            End If

            ' Any new or changed record is restamped as modified now, and an unchanged record
            ' keeps its loaded modify stamp.
            If value.isChanged Or value.isNew Then
                serviceBfpc.ModifyStfpID = GetStfpID()
            Else
                serviceBfpc.ModifyStfpID = value.ModifyStfpID
            End If

            If value.isChanged Or value.isNew Then
                serviceBfpc.ModifyDt = DateTime.UtcNow
            Else
                serviceBfpc.ModifyDt = value.ModifyDt
            End If

            ' ToArray is called on each client list, so both lists must be non-null, even when
            ' they are empty, before translating.
            serviceBfpc.BFPCDetailList = service.Translate(Of BFPCDetail())(value.cBFPCDetailList.ToArray())
            ' Deleted detail rows are translated the same way and sent in their own array.
            serviceBfpc.BFPCDetailDeletedList = service.Translate(Of BFPCDetail())(value.cBFPCDetailDeletedList.ToArray())

            Return serviceBfpc
        End Function

        ' ------------------------------------------------------
        ' Overrides the ServiceToBusiness method for translating 
        ' service values into client values.
        ' ------------------------------------------------------
        Protected Overrides Function ServiceToBusiness(ByVal service As Infrastructure.Interface.Services.IEntityTranslatorService,
                                                       ByVal value As BFPC) As [Interface].BusinessEntities.cBFPC
            Dim clientBfpc As New [Interface].BusinessEntities.cBFPC() ' Instantiate the client BFPC.


            ' Empties the snapshot so it lists only the loaded values added below.
            clientBfpc.OriginalValues.Clear()

            clientBfpc.ID = value.ID
            clientBfpc.OriginalValues.Add("ID", value.ID)
            clientBfpc.Stfp_ID = value.Stfp_ID
            clientBfpc.OriginalValues.Add("Stfp_ID", value.Stfp_ID)

            ' The stored UTC value is shown in local time, and RecordedDtAsSaved keeps the stored
            ' value for the comparison in BusinessToService.
            clientBfpc.RecordedDt = value.RecordedDt.ToLocalTime
            clientBfpc.RecordedDtAsSaved = value.RecordedDt
            ' The date part of the local time shown. For example, 02:00 UTC shown at UTC-5 falls
            ' on the previous day.
            clientBfpc.RecordedDtDate = clientBfpc.RecordedDt.Date
            ' The snapshot holds the local value, matching what the user sees.
            clientBfpc.OriginalValues.Add("RecordedDt", clientBfpc.RecordedDt)
            clientBfpc.LanguageCd = value.LanguageCd
            clientBfpc.OriginalValues.Add("LanguageCd", value.LanguageCd)
            clientBfpc.EducationLevelCd = value.EducationLevelCd
            clientBfpc.OriginalValues.Add("EducationLevelCd", value.EducationLevelCd)

            clientBfpc.BreastFeedingEdCd = value.BreastFeedingEdCd
            clientBfpc.OriginalValues.Add("BreastFeedingEdCd", value.BreastFeedingEdCd)
            clientBfpc.PrimaryAreaCode = value.PrimaryAreaCode
            clientBfpc.OriginalValues.Add("PrimaryAreaCode", value.PrimaryAreaCode)
            clientBfpc.PrimaryPhoneNr = value.PrimaryPhoneNr
            clientBfpc.OriginalValues.Add("PrimaryPhoneNr", value.PrimaryPhoneNr)
            clientBfpc.PrimaryPhoneTypeCd = value.PrimaryPhoneTypeCd
            clientBfpc.OriginalValues.Add("PrimaryPhoneTypeCd", value.PrimaryPhoneTypeCd)
            clientBfpc.AlternateAreaCode = value.AlternateAreaCode
            clientBfpc.OriginalValues.Add("AlternateAreaCode", value.AlternateAreaCode)

            clientBfpc.AlternatePhoneNr = value.AlternatePhoneNr
            clientBfpc.OriginalValues.Add("AlternatePhoneNr", value.AlternatePhoneNr)
            clientBfpc.AlternatePhoneTypeCd = value.AlternatePhoneTypeCd
            clientBfpc.OriginalValues.Add("AlternatePhoneTypeCd", value.AlternatePhoneTypeCd)
            clientBfpc.City = value.City
            clientBfpc.OriginalValues.Add("City", value.City)
            clientBfpc.ZipCode = value.ZipCode
            clientBfpc.OriginalValues.Add("ZipCode", value.ZipCode)
            clientBfpc.Notes = value.Notes
            clientBfpc.OriginalValues.Add("Notes", value.Notes)

            clientBfpc.InsertStfpID = value.InsertStfpID
            clientBfpc.OriginalValues.Add("InsertStfpID", value.InsertStfpID)

            clientBfpc.InsertDt = value.InsertDt
            clientBfpc.OriginalValues.Add("InsertDt", value.InsertDt)
            ' InsertDt is not nullable, so it is converted without a check.
            clientBfpc.LocalInsertDt = value.InsertDt.ToLocalTime

            clientBfpc.ModifyStfpID = value.ModifyStfpID
            clientBfpc.OriginalValues.Add("ModifyStfpID", value.ModifyStfpID)
            ' Gives an empty string when the modifier's id is not in the map.
            clientBfpc.ModifiedUserName = GetUserName(value.ModifyStfpID)

            clientBfpc.ModifyDt = value.ModifyDt
            clientBfpc.OriginalValues.Add("ModifyDt", value.ModifyDt)
            ' Formatted from UTC, so it can name a different day than LocalModifiedDate: 02:00 UTC
            ' on the 3rd shows as the 2nd at UTC-5. The slash follows the current culture's date
            ' separator.
            clientBfpc.ModifiedDate = value.ModifyDt.ToString("MM/dd/yyyy")
            clientBfpc.LocalModifiedDt = value.ModifyDt.ToLocalTime
            clientBfpc.LocalModifiedDate = value.ModifyDt.ToLocalTime.ToString("MM/dd/yyyy")

            Dim bfpcDetailList() As [Interface].BusinessEntities.cBFPCDetail
            ' Service detail rows are translated back to client entities and wrapped in a
            ' ClientList.
            bfpcDetailList = service.Translate(Of [Interface].BusinessEntities.cBFPCDetail())(value.BFPCDetailList)
            clientBfpc.cBFPCDetailList = New Infrastructure.Interface.BusinessEntities.ClientList(Of [Interface].BusinessEntities.cBFPCDetail)(bfpcDetailList)


            Dim bfpcDetailDeletedList() As [Interface].BusinessEntities.cBFPCDetail
            ' Deleted rows come back in their own ClientList, kept apart from the live ones.
            bfpcDetailDeletedList = service.Translate(Of [Interface].BusinessEntities.cBFPCDetail())(value.BFPCDetailDeletedList)
            clientBfpc.cBFPCDetailDeletedList = New Infrastructure.Interface.BusinessEntities.ClientList(Of [Interface].BusinessEntities.cBFPCDetail)(bfpcDetailDeletedList)


            Return clientBfpc
        End Function


#End Region

    End Class

End Namespace
