Imports System.IO
Imports TALMEBEX.StandIns
Imports TALMEBEX.SystemWide.SearchUsers
Imports TALMEBEX.SystemWide.SearchUsers.Interface.BusinessEntities

Public Class UserClinicPermissionsTests
    ''' <summary>
    ''' A user must be opened before navigating, because the permissions view shows the user already
    ''' opened. Without one the view opens empty, as
    ''' WithNoUserChosenTheViewOpensEmptyAndSavesNothing checks.
    ''' </summary>
    Private Shared Function Open(run As HostRun, userID As String) As UserClinicPermissions
        run.OpenUser(userID)
        run.Shell.Navigate("User Clinic Permissions")
        Return run.View(Of UserClinicPermissions)()
    End Function

    ''' <summary>
    ''' Uses the list's own GetItemText, so the strings are what the control displays. It works on
    ''' Items and on CheckedItems alike.
    ''' </summary>
    Private Shared Function Texts(list As ListControl, items As IEnumerable) As String()
        Return items.Cast(Of Object)().Select(Function(item) list.GetItemText(item)).ToArray()
    End Function

    ''' <summary>Checks or unchecks a role as a click on it does.</summary>
    Private Shared Sub ClickRole(view As UserClinicPermissions, name As String)
        ' The role is found by its displayed text. A name not in the list gives index -1, which
        ' SetItemChecked rejects.
        Dim index As Integer = Texts(view.chklstAssignedRoles, view.chklstAssignedRoles.Items).ToList().IndexOf(name)
        ' Setting the check in code raises no click, so OnClick is raised next for the view's
        ' handler to see the new state.
        view.chklstAssignedRoles.SetItemChecked(index, Not view.chklstAssignedRoles.GetItemChecked(index))
        HostRun.Raise(view.chklstAssignedRoles, "OnClick", EventArgs.Empty)
    End Sub

    Private Shared Function RolesOf(run As HostRun, userID As String, clinicKey As String) As String()
        ' Reads the saved store, not the view, and sorts the role names so their order does not
        ' matter.
        Dim clinic = run.Staff(userID).ClinicStaffList.Single(Function(c) c.Cln_ID = StandInData.KeyID(clinicKey))
        Return clinic.ClinicStaffRoleList.Select(Function(r) run.Data.Roles.Single(Function(role) role.ID = r.Role_ID).Name).OrderBy(Function(n) n).ToArray()
    End Function

    <Fact>
    Public Sub RolesPerClinicAreCheckedUncheckedAndSaved()
        Using run As New HostRun
            Dim view As UserClinicPermissions = Open(run, "bsmith")
            Assert.Equal("bsmith", view.lblUserIDData.Text)
            ' The opened user's clinics lie in two agencies. The first agency is selected and
            ' shows its one clinic and that clinic's checked role.
            Assert.Equal({"1 - North County WIC", "2 - Valley WIC"}, Texts(view.cboLocalAgency, view.cboLocalAgency.Items))
            Assert.Equal({"101 - Main Street"}, Texts(view.cboClinic, view.cboClinic.Items))
            Assert.Equal({"Clerk"}, Texts(view.chklstAssignedRoles, view.chklstAssignedRoles.CheckedItems))
            ' Selecting the second agency reloads the clinic list and the checked roles for that
            ' agency's clinic.
            view.cboLocalAgency.SelectedIndex = 1
            Assert.Equal({"201 - Riverside"}, Texts(view.cboClinic, view.cboClinic.Items))
            Assert.Equal({"Certifier"}, Texts(view.chklstAssignedRoles, view.chklstAssignedRoles.CheckedItems))
            ClickRole(view, "Nutritionist")
            ClickRole(view, "Certifier")
            ' Before the save, unchecking a role that was already saved puts it on the clinic's
            ' deleted-role list.
            Dim clinic As cClinicStaff = view.bsUserCliniPermissions.Cast(Of cStaffPerson)().Single().cClinicStaffList.Single(Function(c) c.Cln_ID = StandInData.KeyID("c201"))
            Assert.Equal({StandInData.KeyID("certifier")}, clinic.cClinicStaffRoleDeletedList.Select(Function(r) r.Role_ID))
            run.Save()
            ' Only the edited clinic changed, and the other clinic keeps its role.
            Assert.Equal({"Nutritionist"}, RolesOf(run, "bsmith", "c201"))
            Assert.Equal({"Clerk"}, RolesOf(run, "bsmith", "c101"))
            ' After the save the view reloads. The modified-by label shows the signed-in user, the
            ' date label shows today, and the checks show the saved roles.
            Assert.Equal("Jane Admin", view.Controls("lblModifiedUser").Text)
            Assert.Equal(Date.Today, DateTimeOffset.Parse(view.Controls("lblmodifiedDate").Text).Date)
            Assert.Equal({"Nutritionist"}, Texts(view.chklstAssignedRoles, view.chklstAssignedRoles.CheckedItems))
        End Using
    End Sub

    <Fact>
    Public Sub AssignToAllGivesEveryClinicTheCheckedRolesButNotTwoOfOneService()
        Using run As New HostRun
            Dim view As UserClinicPermissions = Open(run, "bsmith")
            ' Nutritionist is checked for the first clinic. Assign to all then applies the checked
            ' roles to every clinic and disables the clinic choice.
            ClickRole(view, "Nutritionist")
            HostRun.Raise(view.chkAssignRoles, "OnClick", EventArgs.Empty)
            Assert.False(view.cboClinic.Enabled)
            run.Save()
            Assert.Equal({"Clerk", "Nutritionist"}, RolesOf(run, "bsmith", "c101"))
            Assert.Equal({"Clerk", "Nutritionist"}, RolesOf(run, "bsmith", "c201"))
            ' With Assign to all still on, checking Certifier is refused at once with message 2006
            ' filled with Clerk. Saving then shows the same message in a dialog and writes
            ' nothing.
            ClickRole(view, "Certifier")
            Assert.Equal({String.Format(run.Data.Messages(2006), "Clerk")}, run.Messages())
            Dim shown As List(Of String) = HostRun.Answering(AddressOf run.Save)
            Assert.Equal(String.Format(run.Data.Messages(2006), "Clerk"), shown.Single().Trim())
            Assert.Equal({"Clerk", "Nutritionist"}, RolesOf(run, "bsmith", "c101"))
        End Using
    End Sub

    <Fact>
    Public Sub PrintSendsTheUsersPermissionsReportRequest()
        Using run As New HostRun
            Dim view As UserClinicPermissions = Open(run, "bsmith")
            ' Printing writes the request to reports.log in the run folder: report number 1, with
            ' the user ID and the staff key as parameters.
            view.btnPrintUserPermissions.PerformClick()
            Dim log As String = File.ReadAllText(Path.Combine(run.Folder, "reports.log"))
            Assert.Contains("report 1: ", log)
            Assert.Contains("UserID=bsmith", log)
            Assert.Contains("StfpID=" & StandInData.KeyID("bsmith").ToString(), log)
        End Using
    End Sub

    <Fact>
    Public Sub LeavingWithUnsavedRolesAsksToSave()
        Using run As New HostRun
            Dim view As UserClinicPermissions = Open(run, "bsmith")
            ClickRole(view, "Nutritionist")
            ' Leaving with a changed role asks message 9041, and Cancel keeps the same view open.
            Assert.Equal({run.Data.Messages(9041)}, HostRun.Answering(Sub() run.Shell.Navigate("Search Users"), DialogResult.Cancel))
            Assert.Same(view, run.View(Of UserClinicPermissions)())
            ' No leaves without saving, so the store keeps only the original role.
            HostRun.Answering(Sub() run.Shell.Navigate("Search Users"), DialogResult.No)
            Assert.Equal({"Clerk"}, RolesOf(run, "bsmith", "c101"))
            ' The user is opened again and the view fetched anew before the next change, which Yes
            ' then saves.
            view = Open(run, "bsmith")
            ClickRole(view, "Nutritionist")
            HostRun.Answering(Sub() run.Shell.Navigate("Search Users"), DialogResult.Yes)
            Assert.Equal({"Clerk", "Nutritionist"}, RolesOf(run, "bsmith", "c101"))
        End Using
    End Sub

    <Fact>
    Public Sub WithNoUserChosenTheViewOpensEmptyAndSavesNothing()
        Using run As New HostRun
            ' No user was opened, so the agency list is empty and Save must complete without
            ' error.
            run.Shell.Navigate("User Clinic Permissions")
            Dim view As UserClinicPermissions = run.View(Of UserClinicPermissions)()
            Assert.Empty(view.cboLocalAgency.Items)
            run.Save()
        End Using
    End Sub

    <Fact>
    Public Sub AUserNeverUpdatedOpensEastOfUtc()
        ' Runs in a zone ahead of UTC. The test passes if the view opens and loads the user.
        HostRun.InTimeZone("Europe/Berlin",
            Sub()
                Using run As New HostRun
                    Assert.Equal("bsmith", Open(run, "bsmith").lblUserIDData.Text)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub OnlyClinicsThatHaveNotEndedAreOffered()
        Using run As New HostRun
            ' For this user the first agency offers no clinic at all, while the second agency
            ' offers one.
            Dim view As UserClinicPermissions = Open(run, "ewhite")
            Assert.Equal({"1 - North County WIC", "2 - Valley WIC"}, Texts(view.cboLocalAgency, view.cboLocalAgency.Items))
            Assert.Empty(view.cboClinic.Items)
            view.cboLocalAgency.SelectedIndex = 1
            Assert.Equal({"201 - Riverside"}, Texts(view.cboClinic, view.cboClinic.Items))
        End Using
    End Sub

    <Fact>
    Public Sub AClinicWithoutARoleIsReported()
        Using run As New HostRun
            Dim properties As NewUserorSearchResults = run.OpenUser("ewhite")
            ' Nodes.Find matches node names, which hold the clinic key as text, and also searches
            ' child nodes.
            Dim node As TreeNode = properties.treOrganizationClinics.Nodes.Find(StandInData.KeyID("c301").ToString(), True).Single()
            ' A clinic is checked in the properties view without being given a role, so moving to
            ' permissions reports message 2007 with the user ID.
            node.Checked = True
            HostRun.Raise(properties.treOrganizationClinics, "OnAfterCheck", New TreeViewEventArgs(node, TreeViewAction.ByMouse))
            run.Shell.Navigate("User Clinic Permissions")
            Assert.Equal({String.Format(run.Data.Messages(2007), "ewhite")}, run.Messages())
        End Using
    End Sub
End Class
