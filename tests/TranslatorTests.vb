Imports Microsoft.Practices.CompositeUI
Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.Services.SystemAdministration.BusinessObjects
Imports TALMEBEX.StandIns
Imports NB = TALMEBEX.SystemWide.SearchUsers.Interface.BusinessEntities

Public Class TranslatorTests
    ''' <summary>The translator service as the host builds it, with the module's translators registered by ModuleInit.</summary>
    Private Shared Function Translators() As IEntityTranslatorService
        ' Each call builds a new root WorkItem and a new translator service, so each caller gets
        ' its own service instance.
        Dim root As New WorkItem
        ' The service is added before ModuleInit is created and loaded, so that Load finds the
        ' service it registers the module's translators into.
        root.Services.Add(Of IEntityTranslatorService)(New TALMEBEX.Infrastructure.Library.EntityTranslators.EntityTranslatorService)
        root.Items.AddNew(Of TALMEBEX.SystemWide.SearchUsers.ModuleInit)().Load()
        ' The service returned is the instance added above, which now holds the module's
        ' translators.
        Return root.Services.Get(Of IEntityTranslatorService)()
    End Function

    <Fact>
    Public Sub AUserGoesToTheScreenAndBackWithItsValuesAndSavedDates()
        Dim service As IEntityTranslatorService = Translators()
        Dim data As StandInData = StandInData.Current
        ' Single fails the test unless exactly one staff record has this user ID.
        Dim saved As StaffPerson = data.Staff.Single(Function(p) p.UserID = "dlee")
        ' The clinic list is replaced by one clinic whose dates carry DateTimeKind.Utc, so the
        ' round trip of a UTC end date can be compared further down.
        saved.UserClinicsList = {New UserClinics With {.ID = Guid.NewGuid(), .FFClinicID = 102, .FFLocalAgencyID = 1, .Name = "Harbor",
            .StatusEffectiveDt = New Date(2025, 6, 1, 12, 0, 0, DateTimeKind.Utc), .StatusEndDt = New Date(2027, 1, 1, 0, 0, 0, DateTimeKind.Utc), .StfP_ID = saved.ID}}
        ' The server-side dataset carries the person and every role in the data, which the client
        ' side needs to turn role IDs into names.
        Dim user As New UserDatasetEntity With {.StaffPersonList = {saved}, .AvailableRoleList = data.Roles.ToArray()}

        Dim client As NB.cUserDatasetEntity = service.Translate(Of NB.cUserDatasetEntity)(user)
        Dim person As NB.cStaffPerson = client.cStaffPersonList.Single()
        Assert.Equal({"dlee", "Dana", "Jr"}, {person.UserID, person.FirstName, person.LastNameSuffix})
        ' On the way to the client a date becomes local time, so the screen value equals the saved
        ' UTC value after ToLocalTime.
        Assert.Equal(saved.PWExpirationDt.ToLocalTime(), person.PWExpirationDt)
        ' Gathers the role IDs from every clinic of the person and looks each one up in the
        ' client's available-role list. The names are sorted so that clinic and role order do not
        ' matter.
        Assert.Equal({"Certifier", "Nutritionist"}, person.cClinicStaffList.SelectMany(Function(c) c.cClinicStaffRoleList).Select(Function(r) client.cAvailableRoleList.Single(Function(a) a.ID = r.Role_ID).Name).OrderBy(Function(n) n))
        Assert.Equal(4, client.cAvailableRoleList.Count)
        ' A null deactivation date must stay null on the client and must not become a default
        ' date.
        Assert.Null(person.cBFPCList.Single().cBFPCDetailList.Single().DeactivationDt)
        ' An entity that has just been translated must not report unsaved changes.
        Assert.False(client.CheckIfSaveNeeded())

        ' The role is marked as new, as the screen does when a role is checked, so the translation
        ' back can stamp it.
        person.cClinicStaffList(0).cClinicStaffRoleList.Add(New NB.cClinicStaffRole With {.isNew = True, .ID = Guid.NewGuid(), .Role_ID = data.Roles(0).ID})
        Dim back As UserDatasetEntity = service.Translate(Of UserDatasetEntity)(client)
        Dim again As StaffPerson = back.StaffPersonList.Single()
        ' After the return trip every value and date must match what was saved, so the local
        ' conversion on the way out is undone on the way back.
        Assert.Equal({saved.UserID, saved.EmailAddress, saved.Status}, {again.UserID, again.EmailAddress, again.Status})
        Assert.Equal(saved.PWExpirationDt, again.PWExpirationDt)
        Assert.Equal(saved.LastLogonDt, again.LastLogonDt)
        Assert.Equal(saved.UpdateDt, again.UpdateDt)
        Assert.Equal(saved.UserClinicsList(0).StatusEndDt, again.UserClinicsList(0).StatusEndDt)
        Assert.Equal(saved.BFPCList(0).RecordedDt, again.BFPCList(0).RecordedDt)
        Assert.Equal(saved.BFPCList(0).BFPCDetailList(0).EffectiveDt, again.BFPCList(0).BFPCDetailList(0).EffectiveDt)
        Assert.Equal(saved.ModifyDt, again.ModifyDt)
        Dim added As ClinicStaffRole = again.ClinicStaffList(0).ClinicStaffRoleList.Single(Function(r) r.isNew)
        ' On the way back the new role is stamped with the signed-in staff ID and an insert time
        ' within the last minute, measured against UtcNow. The existing role keeps its stored
        ' insert time.
        Assert.Equal(data.SignedInStaffID, added.InsertStfpID)
        Assert.InRange(added.InsertDt, Date.UtcNow.AddMinutes(-1), Date.UtcNow)
        Assert.Equal(saved.ClinicStaffList(0).ClinicStaffRoleList(0).InsertDt, again.ClinicStaffList(0).ClinicStaffRoleList(0).InsertDt)
    End Sub

    <Fact>
    Public Sub TheDateFieldsTakeTheDayOfTheLocalTimeShown()
        ' 02:00 UTC on 2 March is 21:00 on 1 March in New York.
        Dim early As New Date(2025, 3, 2, 2, 0, 0, DateTimeKind.Utc)
        ' Every date field holds the same instant, which falls on the previous calendar day in New
        ' York.
        Dim saved As New StaffPerson With {.ID = Guid.NewGuid(), .PWExpirationDt = early, .LastLogonDt = early, .LastPWChgDt = early, .UpdateDt = early,
            .UserClinicsList = {New UserClinics With {.StatusEffectiveDt = early, .StatusEndDt = early}},
            .BFPCList = {New BFPC With {.RecordedDt = early, .BFPCDetailList = {New BFPCDetail With {.EffectiveDt = early, .DeactivationDt = early}}}}}
        ' Translation runs inside the callback, so its conversion from UTC to local time uses the
        ' given zone.
        HostRun.InTimeZone("America/New_York",
            Sub()
                Dim person As NB.cStaffPerson = Translators().Translate(Of NB.cUserDatasetEntity)(New UserDatasetEntity With {.StaffPersonList = {saved}}).cStaffPersonList.Single()
                Dim clinic As NB.cUserClinics = person.cUserClinicsList.Single()
                Dim bfpc As NB.cBFPC = person.cBFPCList.Single()
                Dim detail As NB.cBFPCDetail = bfpc.cBFPCDetailList.Single()
                ' All nine day-only properties must give the local day. The nullable ones are read
                ' through Value.
                Assert.Equal(Enumerable.Repeat(New Date(2025, 3, 1), 9), {person.PWExpirationDtDate, person.LastLogonDtDate, person.LastPWChgDtDate.Value, person.UpdateDtDate.Value,
                    clinic.StatusEffectiveDtDate, clinic.StatusEndDtDate.Value, bfpc.RecordedDtDate, detail.EffectiveDtDate.Value, detail.DeactivationDtDate.Value})
            End Sub)
    End Sub

    <Fact>
    Public Sub SearchResultsGoToTheScreenAndBack()
        Dim service As IEntityTranslatorService = Translators()
        Dim found As New UserSearchResultsDatasetEntity With {.StaffPersonSearchResultList = {
            New StaffPersonSearchResult With {.ID = Guid.NewGuid(), .UserId = "bsmith", .FirstName = "Bob", .MiddleInitial = "R", .LastName = "Smith", .LockedIn = True, .Status = "Active", .LocalAgencies = "1,2"}}}
        Dim client As NB.cUserSearchResultsDatasetEntity = service.Translate(Of NB.cUserSearchResultsDatasetEntity)(found)
        Dim row As NB.cStaffPersonSearchResult = client.cStaffPersonSearchResultList.Single()
        ' FullName joins first name, middle initial and last name with single spaces, and a True
        ' lock flag is shown as Yes.
        Assert.Equal({"Bob R Smith", "Yes", "Active", "1,2"}, {row.FullName, row.UserLocked, row.UserStatus, row.LocalAgencies})
        Dim back As StaffPersonSearchResult = service.Translate(Of UserSearchResultsDatasetEntity)(client).StaffPersonSearchResultList.Single()
        ' On the way back the separate name parts, the status and the agency list are restored,
        ' and the lock flag is Boolean True again.
        Assert.Equal({"bsmith", "Bob", "R", "Smith", "Active", "1,2"}, {back.UserId, back.FirstName, back.MiddleInitial, back.LastName, back.Status, back.LocalAgencies})
        Assert.True(back.LockedIn)
    End Sub
End Class
