' Replacement of the System Administration server: searches, loads and saves users in
' StandInData, and sends the account e-mail into a pickup folder.
Imports System.IO
Imports System.Net.Mail
Imports TALMEBEX.Services.SystemAdministration.BusinessObjects

Namespace TALMEBEX.StandIns
    Public Class SystemAdminProxyService
        Inherits StandInService
        Implements Global.TALMEBEX.SystemAdminProxyService.ISystemAdminProxyService

        Private ReadOnly _pickupFolder As String

        ''' <param name="pickupFolder">Where sent e-mails are written, one .eml file each.</param>
        Public Sub New(data As StandInData, pickupFolder As String)
            MyBase.New(data)
            _pickupFolder = pickupFolder
        End Sub

        Public Function SearchStaffPersons(userID As String, firstName As String, lastName As String) As UserSearchResultsDatasetEntity Implements Global.TALMEBEX.SystemAdminProxyService.ISystemAdminProxyService.SearchStaffPersons
            Return SearchStaffPersons(userID, firstName, lastName, 0)
        End Function

        ''' <summary>Case-insensitive starts-with on each criterion given; no criterion at all gives no rows.</summary>
        Public Function SearchStaffPersons(userID As String, firstName As String, lastName As String, localAgencyID As Integer) As UserSearchResultsDatasetEntity Implements Global.TALMEBEX.SystemAdminProxyService.ISystemAdminProxyService.SearchStaffPersons
            Dim matches As Func(Of String, String, Boolean) = Function(value, criterion) String.IsNullOrEmpty(criterion) OrElse (value IsNot Nothing AndAlso value.StartsWith(criterion, StringComparison.OrdinalIgnoreCase))
            Dim rows As New List(Of StaffPersonSearchResult)
            If Not (String.IsNullOrEmpty(userID) AndAlso String.IsNullOrEmpty(firstName) AndAlso String.IsNullOrEmpty(lastName) AndAlso localAgencyID = 0) Then
                For Each person As StaffPerson In _data.Staff
                    Dim agencies As List(Of Integer) = AgencyNumbers(person)
                    If matches(person.UserID, userID) AndAlso matches(person.FirstName, firstName) AndAlso matches(person.LastName, lastName) AndAlso
                       (localAgencyID = 0 OrElse agencies.Contains(localAgencyID)) Then
                        rows.Add(New StaffPersonSearchResult With {.ID = person.ID, .UserId = person.UserID, .FirstName = person.FirstName,
                            .MiddleInitial = person.MiddleInitial, .LastName = person.LastName, .LastNameSuffix = person.LastNameSuffix,
                            .LockedIn = person.PWLockedIn, .Status = person.Status, .LocalAgencies = String.Join(",", agencies)})
                    End If
                Next
            End If
            Return New UserSearchResultsDatasetEntity With {.StaffPersonSearchResultList = rows.ToArray()}
        End Function

        Private Function AgencyNumbers(person As StaffPerson) As List(Of Integer)
            Return _data.Agencies.Where(Function(agency) agency.cClinicListList.Any(Function(clinic) person.ClinicStaffList.Any(Function(row) row.Cln_ID = clinic.ID))).
                Select(Function(agency) agency.FFLocalAgencyID).OrderBy(Function(number) number).ToList()
        End Function

        ''' <summary>The user with clinic staff, roles, user clinics and BFPC, and every role that may be given.</summary>
        Public Function GetUser(id As Guid) As UserDatasetEntity Implements Global.TALMEBEX.SystemAdminProxyService.ISystemAdminProxyService.GetUser
            Return New UserDatasetEntity With {.StaffPersonList = _data.Staff.Where(Function(person) person.ID = id).ToArray(), .AvailableRoleList = _data.Roles.ToArray()}
        End Function

        Public Function GetNewUser() As UserDatasetEntity Implements Global.TALMEBEX.SystemAdminProxyService.ISystemAdminProxyService.GetNewUser
            Return New UserDatasetEntity With {.StaffPersonList = {}, .AvailableRoleList = _data.Roles.ToArray()}
        End Function

        ''' <summary>Applies the new, changed and deleted rows at every depth, then returns the user as saved.</summary>
        Public Function SaveUser(id As Guid, user As UserDatasetEntity) As UserDatasetEntity Implements Global.TALMEBEX.SystemAdminProxyService.ISystemAdminProxyService.SaveUser
            Dim saved As StaffPerson() = Merge(_data.Staff.ToArray(), user.StaffPersonList, Nothing, Function(row) row.ID,
                Sub(existing, incoming, kept)
                    kept.ClinicStaffList = Merge(existing?.ClinicStaffList, incoming.ClinicStaffList, incoming.ClinicStaffDeletedList, Function(row) row.ID,
                        Sub(existingClinic, incomingClinic, keptClinic)
                            keptClinic.ClinicStaffRoleList = Merge(existingClinic?.ClinicStaffRoleList, incomingClinic.ClinicStaffRoleList, incomingClinic.ClinicStaffRoleDeletedList, Function(row) row.ID, Nothing)
                            keptClinic.ClinicStaffRoleDeletedList = {}
                        End Sub)
                    kept.UserClinicsList = Merge(existing?.UserClinicsList, incoming.UserClinicsList, incoming.UserClinicsDeletedList, Function(row) row.ID, Nothing)
                    kept.BFPCList = Merge(existing?.BFPCList, incoming.BFPCList, incoming.BFPCDeletedList, Function(row) row.ID,
                        Sub(existingBfpc, incomingBfpc, keptBfpc)
                            keptBfpc.BFPCDetailList = Merge(existingBfpc?.BFPCDetailList, incomingBfpc.BFPCDetailList, incomingBfpc.BFPCDetailDeletedList, Function(row) row.ID, Nothing)
                            keptBfpc.BFPCDetailDeletedList = {}
                        End Sub)
                    kept.ClinicStaffDeletedList = {}
                    kept.UserClinicsDeletedList = {}
                    kept.BFPCDeletedList = {}
                End Sub)
            _data.Staff.Clear()
            _data.Staff.AddRange(saved)
            Return GetUser(id)
        End Function

        ''' <summary>
        ''' The stored rows less the deleted ones, with each incoming row that is new or changed
        ''' taking the place of its stored row; children merges the lists below a row.
        ''' </summary>
        Private Shared Function Merge(Of T As ServiceEntity)(stored As T(), incoming As T(), deleted As T(), id As Func(Of T, Guid), children As Action(Of T, T, T)) As T()
            Dim result As List(Of T) = If(stored, {}).ToList()
            For Each row As T In If(deleted, {})
                result.RemoveAll(Function(entry) id(entry) = id(row))
            Next
            For Each row As T In If(incoming, {})
                Dim index As Integer = result.FindIndex(Function(entry) id(entry) = id(row))
                Dim existing As T = If(index >= 0, result(index), Nothing)
                Dim kept As T = If(row.isNew OrElse row.isChanged OrElse existing Is Nothing, row, existing)
                If children IsNot Nothing Then children(existing, row, kept)
                kept.isNew = False
                kept.isChanged = False
                If index >= 0 Then result(index) = kept Else result.Add(kept)
            Next
            Return result.ToArray()
        End Function

        ''' <summary>Sends the message through System.Net.Mail into the pickup folder; True once it is written.</summary>
        Public Function SendEmail(message As EMailMessage) As Boolean Implements Global.TALMEBEX.SystemAdminProxyService.ISystemAdminProxyService.SendEmail
            Directory.CreateDirectory(_pickupFolder)
            Using mail As New MailMessage With {.From = New MailAddress(message.FromAddress), .Subject = message.Subject, .Body = message.Body, .IsBodyHtml = True}
                For Each address As String In message.ToAddresses
                    mail.To.Add(address)
                Next
                Using client As New SmtpClient(message.MailServerName) With {.DeliveryMethod = SmtpDeliveryMethod.SpecifiedPickupDirectory, .PickupDirectoryLocation = Path.GetFullPath(_pickupFolder)}
                    client.Send(mail)
                End Using
            End Using
            Return True
        End Function
    End Class
End Namespace
