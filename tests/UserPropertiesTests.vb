Imports System.IO
Imports TALMEBEX.SystemWide.SearchUsers

Public Class UserPropertiesTests
    ''' <summary>
    ''' Pairs a control with the value that HostRun.Edit enters into it.
    ''' </summary>
    Private Shared Function E(control As Control, value As Object) As Tuple(Of Control, Object)
        Return Tuple.Create(control, value)
    End Function

    <Fact>
    Public Sub ANewUserIsSavedOnceItsRequiredFieldsAreFilled()
        Using run As New HostRun
            ' A user is opened first, yet New User must still start blank with Send Email
            ' disabled.
            run.OpenUser("bsmith")
            run.Shell.Navigate("New User")
            Dim view As NewUserorSearchResults = run.View(Of NewUserorSearchResults)()
            Assert.Equal("", view.txtUserID.Text)
            Assert.False(view.btnSendEmail.Enabled)
            ' The job title list starts with a blank entry and still lists the retired title.
            Assert.Equal({"", "Director", "Nutritionist", "Clerk", "Aide (retired title)"}, view.cboJobTitle.Items.Cast(Of Object)().Select(Function(i) view.cboJobTitle.GetItemText(i)))
            Assert.Equal(3, view.treOrganizationClinics.Nodes.Count)
            ' Saving with nothing filled in shows one dialog and adds no record, so the store
            ' still holds five staff.
            Dim shown As List(Of String) = HostRun.Answering(AddressOf run.Save)
            Assert.Equal(5, run.Data.Staff.Count)
            ' The dialog text holds the first-name error, and the user ID error is listed in
            ' run.Messages as well.
            Assert.Contains("First Name is required.", shown.Single())
            Assert.Contains("User ID is required.", run.Messages())
            ' The job title is entered by its code, not by its displayed text.
            HostRun.Edit(view, E(view.txtFirstName, "Fay"), E(view.txtLastName, "Green"), E(view.txtUserID, "fgreen"), E(view.cboStatus, "Active"), E(view.cboJobTitle, "NUT"))
            ' Once the required fields are set, the save shows no dialog, stores the values and
            ' enables Send Email.
            Assert.Empty(HostRun.Answering(AddressOf run.Save))
            Dim saved = run.Staff("fgreen")
            Assert.Equal({"Fay", "Green", "Active", "NUT"}, {saved.FirstName, saved.LastName, saved.Status, saved.JobTitleCd})
            Assert.True(view.btnSendEmail.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ARetiredJobTitleIsRefusedAndTheListGoesBackToNoChoice()
        Using run As New HostRun
            run.Shell.Navigate("New User")
            Dim view As NewUserorSearchResults = run.View(Of NewUserorSearchResults)()
            ' Index 4 is the retired title, and committing it clears the selection to no value.
            view.cboJobTitle.SelectedIndex = 4
            HostRun.Raise(view.cboJobTitle, "OnSelectionChangeCommitted", EventArgs.Empty)
            Assert.Null(view.cboJobTitle.SelectedValue)
            Dim leaving As New ComponentModel.CancelEventArgs
            ' Validating does not cancel, so focus can still leave the list.
            HostRun.Raise(view.cboJobTitle, "OnValidating", leaving)
            Assert.False(leaving.Cancel)
        End Using
    End Sub

    <Fact>
    Public Sub AUserIDThatAnotherUserHoldsIsRefused()
        Using run As New HostRun
            Dim view As NewUserorSearchResults = run.OpenUser("ewhite")
            ' The ID differs from the stored one only in case yet is refused, so the check ignores
            ' case.
            HostRun.Edit(view, E(view.txtUserID, "BSMITH"))
            Dim shown As List(Of String) = HostRun.Answering(AddressOf run.Save)
            Assert.Equal("User ID is already in use.", shown.Single().Trim())
            Assert.Equal({"User ID is already in use."}, run.Messages())
            ' The refused save leaves the edited record with its old user ID.
            Assert.Equal("ewhite", run.Data.Staff.Single(Function(p) p.FirstName = "Eve").UserID)
        End Using
    End Sub

    <Fact>
    Public Sub AnEditedUserIsSavedAndShowsWhoChangedItLast()
        Using run As New HostRun
            Dim view As NewUserorSearchResults = run.OpenUser("bsmith")
            ' Before the save, the modified-date label shows the stored date in month/day/year
            ' form.
            Assert.StartsWith("03/02/2025", view.Controls("lblmodifiedDate").Text)
            HostRun.Edit(view, E(view.txtEmailAddress, "robert.smith@example.org"))
            run.Save()
            Assert.Equal("robert.smith@example.org", run.Staff("bsmith").EmailAddress)
            ' After the save the labels show the signed-in user and today's date, and the job
            ' title and staff type keep their codes.
            Assert.Equal("Jane Admin", view.Controls("lblModifiedUser").Text)
            Assert.Equal({"CLK", "FT"}, {view.cboJobTitle.SelectedValue, view.cboStaffType.SelectedValue})
            Assert.StartsWith(Date.Now.ToString("MM/dd/yyyy"), view.Controls("lblmodifiedDate").Text)
        End Using
    End Sub

    Private Shared Sub ClickNode(view As NewUserorSearchResults, clinicKey As String)
        ' Toggles the node and raises OnAfterCheck with a mouse action, so the view handles it as
        ' a user's click.
        Dim node As TreeNode = view.treOrganizationClinics.Nodes.Find(TALMEBEX.StandIns.StandInData.KeyID(clinicKey).ToString(), True).Single()
        node.Checked = Not node.Checked
        HostRun.Raise(view.treOrganizationClinics, "OnAfterCheck", New TreeViewEventArgs(node, TreeViewAction.ByMouse))
    End Sub

    Private Shared Function ClinicsOf(run As HostRun, userID As String) As Guid()
        Return run.Staff(userID).ClinicStaffList.Select(Function(c) c.Cln_ID).ToArray()
    End Function

    <Fact>
    Public Sub CheckingAClinicAssignsItAndUncheckingTakesItAway()
        Using run As New HostRun
            Dim view As NewUserorSearchResults = run.OpenUser("bsmith")
            ' Evaluated again on each call, this gives the texts of the checked child nodes under
            ' all top nodes.
            Dim checkedNodes = Function() view.treOrganizationClinics.Nodes.Cast(Of TreeNode)().SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)()).Where(Function(n) n.Checked).Select(Function(n) n.Text).ToArray()
            Assert.Equal({"101 - Main Street", "201 - Riverside"}, checkedNodes())
            ' One clinic is checked and a saved one unchecked. Only the saved one goes to the
            ' deleted list.
            ClickNode(view, "c102")
            ClickNode(view, "c101")
            Dim person As [Interface].BusinessEntities.cStaffPerson = view.bsUserProperties.Cast(Of [Interface].BusinessEntities.cStaffPerson)().Single()
            Assert.Equal({TALMEBEX.StandIns.StandInData.KeyID("c101")}, person.cClinicStaffDeletedList.Select(Function(c) c.Cln_ID))
            ' Checking it again takes it off the deleted list, and the last click removes it once
            ' more.
            ClickNode(view, "c101")
            Assert.Empty(person.cClinicStaffDeletedList)
            ClickNode(view, "c101")
            run.Save()
            ' The saved list keeps the untouched clinic first and appends the new one.
            Assert.Equal({"c201", "c102"}.Select(AddressOf TALMEBEX.StandIns.StandInData.KeyID), ClinicsOf(run, "bsmith"))
            ' The save raised the cache number by one.
            Assert.Equal(1, run.Staff("bsmith").CacheNr)
            ' The tree reloads and shows the saved assignments.
            Assert.Equal({"102 - Harbor", "201 - Riverside"}, checkedNodes())
        End Using
    End Sub

    <Fact>
    Public Sub SelectAllAssignsEveryClinicTheTreeShowsAndUncheckingTakesThemOff()
        Using run As New HostRun
            Dim view As NewUserorSearchResults = run.OpenUser("bsmith")
            ' Select All checks every clinic node, so the saved clinics match the node names
            ' exactly. Unchecking it clears them all on the next save.
            view.chkSelectAll.Checked = True
            run.Save()
            ' Node names hold the clinic keys as Guid text.
            Dim shown As Guid() = view.treOrganizationClinics.Nodes.Cast(Of TreeNode)().SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)()).Select(Function(n) New Guid(n.Name)).ToArray()
            Assert.Equal(shown.OrderBy(Function(id) id), ClinicsOf(run, "bsmith").OrderBy(Function(id) id))
            view.chkSelectAll.Checked = False
            run.Save()
            Assert.Empty(ClinicsOf(run, "bsmith"))
        End Using
    End Sub

    <Fact>
    Public Sub TheCacheNumberWrapsFrom255ToZero()
        Using run As New HostRun
            ' The value is set in the store before opening, so the view reads 255. The next save
            ' counts past 255 back to 0.
            run.Staff("ewhite").CacheNr = 255
            Dim view As NewUserorSearchResults = run.OpenUser("ewhite")
            ClickNode(view, "c301")
            run.Save()
            Assert.Equal(0, run.Staff("ewhite").CacheNr)
        End Using
    End Sub

    <Fact>
    Public Sub ResetPasswordMakesAPasswordByThePolicyAndSavesItsHashExpiryAndUnlock()
        Using run As New HostRun
            Dim view As NewUserorSearchResults = run.OpenUser("bsmith")
            Dim shown As List(Of String) = HostRun.Answering(Sub() view.btnResetPassword.PerformClick())
            ' The password is cut out of the dialog text, between the lead-in phrase and the next
            ' line break.
            Dim password As String = shown.Single().Split({"The new password is "}, StringSplitOptions.None)(1).Split({vbNewLine}, StringSplitOptions.None)(0)
            Assert.InRange(password.Length, 8, 12)
            Assert.True(password.Any(AddressOf Char.IsUpper) AndAlso password.Any(AddressOf Char.IsLower) AndAlso password.Any(AddressOf Char.IsDigit) AndAlso password.Any(Function(c) Not Char.IsLetterOrDigit(c)))
            Assert.False(view.chkPasswordLocked.Checked)
            run.Save()
            Dim saved = run.Staff("bsmith")
            ' The stored password is the MD5 hash of the password's UTF-16 bytes, turned into a
            ' string through ASCII. The save also unlocks the account, zeroes the attempt count
            ' and sets the expiry 90 days ahead, compared as local dates.
            Dim hash As Byte() = Security.Cryptography.MD5.Create().ComputeHash(Text.Encoding.Unicode.GetBytes(password))
            Assert.Equal(Text.Encoding.ASCII.GetString(hash), saved.EncrAppPassword)
            Assert.False(saved.PWLockedIn)
            Assert.Equal(0, saved.LogonAttemptsNr)
            Assert.Equal(Date.Now.AddDays(90).Date, saved.PWExpirationDt.ToLocalTime().Date)
        End Using
    End Sub

    <Fact>
    Public Sub ResetPasswordDrawsAnotherLengthWhenTheMinimumCountsDoNotFitIt()
        ' Lengths 1 to 9 with two characters of each kind: seven lengths in nine can never pass.
        ' The resets run on a thread of their own, so a reset that never ends fails the test.
        Dim failure As Exception = Nothing
        ' An assertion failure on this thread would not fail the test, so it is caught and
        ' rethrown on the test thread. IsBackground keeps a hung reset from holding the process
        ' open.
        Dim resets As New Threading.Thread(
            Sub()
                Try
                    Using run As New HostRun
                        ' Four kinds at two each need 8 characters, so only the drawn lengths 8
                        ' and 9 fit.
                        run.Data.Parameters("System.PasswordNumberofCharacters").PairMin = 1
                        run.Data.Parameters("System.PasswordNumberofCharacters").PairMax = 9
                        For Each kind As String In {"Upper", "Lower", "Numeric", "Special"}
                            run.Data.Parameters("System.PasswordMinimumNumberof" & kind & "Characters").IntegerValue = 2
                        Next
                        Dim view As NewUserorSearchResults = run.OpenUser("bsmith")
                        For attempt As Integer = 1 To 5
                            ' Each of the five resets must finish and show exactly one dialog.
                            Assert.Single(HostRun.Answering(Sub() view.btnResetPassword.PerformClick()))
                        Next
                    End Using
                Catch ex As Exception
                    failure = ex
                End Try
            End Sub) With {.IsBackground = True}
        resets.Start()
        ' Join gives up after a minute and returns False if the resets are still running.
        Assert.True(resets.Join(TimeSpan.FromMinutes(1)), "Reset Password did not end.")
        If failure IsNot Nothing Then Throw failure
    End Sub

    <Fact>
    Public Sub SendEmailSavesFirstAndWritesTheAccountMessage()
        Using run As New HostRun
            Dim view As NewUserorSearchResults = run.OpenUser("bsmith")
            HostRun.Edit(view, E(view.txtEmailAddress, "robert.smith@example.org"))
            ' With an unsaved change, Send Email first asks message 9041. Yes saves, and the send
            ' then reports message 2004.
            Dim shown As List(Of String) = HostRun.Answering(Sub() view.btnSendEmail.PerformClick(), DialogResult.Yes)
            Assert.Equal({run.Data.Messages(9041), run.Data.Messages(2004)}, shown)
            Assert.Equal("robert.smith@example.org", run.Staff("bsmith").EmailAddress)
            ' The send writes exactly one file in the mail folder, and that file names the
            ' recipient, the sender and the user ID.
            Dim mail As String = File.ReadAllText(Directory.GetFiles(Path.Combine(run.Folder, "mail")).Single())
            Assert.Contains("robert.smith@example.org", mail)
            Assert.Contains("jane.admin@example.org", mail)
            Assert.Contains("bsmith", mail)
        End Using
    End Sub

    <Fact>
    Public Sub SendEmailSaysWhyWhenItCannotSend()
        Using run As New HostRun
            Dim view As NewUserorSearchResults = run.OpenUser("ewhite")
            ' A user with no email address on record gets message 2005.
            Assert.Equal({run.Data.Messages(2005)}, HostRun.Answering(Sub() view.btnSendEmail.PerformClick()))
            HostRun.Edit(view, E(view.txtEmailAddress, "eve.white@example.org"))
            run.Save()
            ' Once an address is saved, each missing prerequisite gives its own message: first the
            ' SMTP server parameter is removed, then the sender's address.
            run.Data.Parameters.Remove("System.SMTPServerName")
            Assert.Equal({"Email could not be sent"}, HostRun.Answering(Sub() view.btnSendEmail.PerformClick()))
            run.Staff("jadmin").EmailAddress = Nothing
            Assert.Equal({"Sender does not have an email address on record"}, HostRun.Answering(Sub() view.btnSendEmail.PerformClick()))
            ' None of the failed sends created the mail folder.
            Assert.False(Directory.Exists(Path.Combine(run.Folder, "mail")))
        End Using
    End Sub

    <Fact>
    Public Sub SettingAUserInactiveAsksToRemoveTheClinics()
        Using run As New HostRun
            Dim view As NewUserorSearchResults = run.OpenUser("bsmith")
            ' Setting the status to Inactive asks message 2003 about clinic assignments. Yes
            ' unchecks every clinic node, and the save stores the status with no clinics.
            Dim shown As List(Of String) = HostRun.Answering(Sub() HostRun.Edit(view, E(view.cboStatus, "Inactive")), DialogResult.Yes)
            Assert.Equal({String.Format(run.Data.Messages(2003), "clinic assignments")}, shown)
            Assert.All(view.treOrganizationClinics.Nodes.Cast(Of TreeNode)().SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)()), Sub(n) Assert.False(n.Checked))
            run.Save()
            Assert.Equal("Inactive", run.Staff("bsmith").Status)
            Assert.Empty(run.Staff("bsmith").ClinicStaffList)
        End Using
    End Sub

    <Fact>
    Public Sub AnActivePeerCounselorCannotBeSetInactive()
        Using run As New HostRun
            Dim view As NewUserorSearchResults = run.OpenUser("dlee")
            ' For this user the change is refused with message 2011 naming the person, and the
            ' status goes back to Active.
            Dim shown As List(Of String) = HostRun.Answering(Sub() HostRun.Edit(view, E(view.cboStatus, "Inactive")))
            Assert.Equal({String.Format(run.Data.Messages(2011), "Dana Lee")}, shown)
            Assert.Equal("Active", view.cboStatus.SelectedValue)
        End Using
    End Sub

    <Fact>
    Public Sub LeavingWithUnsavedChangesAsksToSaveAndHandsTheUserOn()
        Using run As New HostRun
            Dim view As NewUserorSearchResults = run.OpenUser("bsmith")
            HostRun.Edit(view, E(view.txtFirstName, "Robert"))
            ' Leaving with an unsaved edit asks message 9041, and Cancel keeps the same view.
            Assert.Equal({run.Data.Messages(9041)}, HostRun.Answering(Sub() run.Shell.Navigate("Search Users"), DialogResult.Cancel))
            Assert.Same(view, run.View(Of NewUserorSearchResults)())
            ' No closes and disposes the view without saving, and reopening the user shows the
            ' stored value.
            HostRun.Answering(Sub() run.Shell.Navigate("Search Users"), DialogResult.No)
            Assert.True(view.IsDisposed)
            Assert.Equal("Bob", run.Staff("bsmith").FirstName)
            view = run.OpenUser("bsmith")
            Assert.Equal("Bob", view.txtFirstName.Text)
            HostRun.Edit(view, E(view.txtFirstName, "Robert"))
            ' Yes saves before leaving.
            HostRun.Answering(Sub() run.Shell.Navigate("Search Users"), DialogResult.Yes)
            Assert.Equal("Robert", run.Staff("bsmith").FirstName)
            ' Opening the user and then moving to permissions carries the user ID into that view.
            run.OpenUser("bsmith")
            run.Shell.Navigate("User Clinic Permissions")
            Assert.Equal("bsmith", run.View(Of UserClinicPermissions)().lblUserIDData.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ClosingTheWindowWithUnsavedChangesAsksToo()
        Using run As New HostRun
            Dim view As NewUserorSearchResults = run.OpenUser("bsmith")
            HostRun.Edit(view, E(view.txtFirstName, "Robert"))
            ' Closing the shell asks message 9041 as well. Cancel keeps the window visible, while
            ' Yes saves and then closes it.
            Assert.Equal({run.Data.Messages(9041)}, HostRun.Answering(AddressOf run.Shell.Close, DialogResult.Cancel))
            Assert.True(run.Shell.Visible)
            HostRun.Answering(AddressOf run.Shell.Close, DialogResult.Yes)
            Assert.False(run.Shell.Visible)
            Assert.Equal("Robert", run.Staff("bsmith").FirstName)
        End Using
    End Sub
End Class
