Imports System.ComponentModel
Imports TALMEBEX.SystemWide.SearchUsers
Imports TALMEBEX.SystemWide.SearchUsers.Interface.BusinessEntities

Public Class SearchUsersTests
    ''' <summary>
    ''' Every criterion is set on each call, so nothing from an earlier search carries over, and
    ''' agency 0 means no agency filter. Rows are read from the binding source, so they follow its
    ''' current sort.
    ''' </summary>
    Private Shared Function Search(view As SearchUsers, Optional userID As String = "", Optional firstName As String = "", Optional lastName As String = "", Optional agency As Integer = 0) As cStaffPersonSearchResult()
        view.txtUserID.Text = userID
        view.txtFirstName.Text = firstName
        view.txtLastName.Text = lastName
        view.cboLocalAgency.SelectedValue = agency
        view.btnSearch.PerformClick()
        Return view.bsSearchResult.Cast(Of cStaffPersonSearchResult)().ToArray()
    End Function

    <Fact>
    Public Sub SearchingByLastNameFillsTheGridWithTheMatchingUser()
        Using run As New HostRun
            Dim view As SearchUsers = run.View(Of SearchUsers)()
            ' "sm" is matched case-insensitively against the start of the last name and hits
            ' exactly one user.
            Search(view, lastName:="sm")
            Dim row As DataGridViewRow = view.grdSearchResults.Rows.Cast(Of DataGridViewRow)().Single()
            ' The first five cells are expected to be user ID, full name, locked shown as Yes, the
            ' agency numbers joined by commas, and status.
            Assert.Equal({"bsmith", "Bob R Smith", "Yes", "1,2", "Active"}, row.Cells.Cast(Of DataGridViewCell)().Take(5).Select(Function(cell) CStr(cell.FormattedValue)).ToArray())
            ' Status fills what the 790 wide grid leaves: less row headers 21, columns 690, borders 2.
            Assert.Equal(77, view.grdSearchResults.Columns("Status").Width)
            Assert.Empty(run.Messages())
        End Using
    End Sub

    <Fact>
    Public Sub EachCriterionNarrowsTheSearchAndAnEmptyResultSaysWhy()
        Using run As New HostRun
            Dim view As SearchUsers = run.View(Of SearchUsers)()
            ' An agency alone is enough of a criterion; it matches the users who have a clinic in
            ' that agency.
            Assert.Equal({"cjones"}, Search(view, agency:=3).Select(Function(r) r.UserId))
            ' "DL" matches dlee because case is ignored, and all given criteria must hold
            ' together.
            Assert.Equal({"dlee"}, Search(view, userID:="DL", firstName:="d", agency:=1).Select(Function(r) r.UserId))
            ' With every criterion empty no rows come back, and message 9030 is shown rather than
            ' 9032.
            Assert.Empty(Search(view))
            ' The message list holds only the latest message, so each search replaces the one
            ' before.
            Assert.Equal({run.Data.Messages(9030)}, run.Messages())
            Assert.Empty(Search(view, firstName:="zz"))
            Assert.Equal({run.Data.Messages(9032)}, run.Messages())
            ' Each criterion matches on its own, but bsmith has no clinic in agency 3, so together
            ' they give no row.
            Assert.Empty(Search(view, userID:="bsmith", agency:=3))
            Assert.Equal({run.Data.Messages(9032)}, run.Messages())
        End Using
    End Sub

    <Fact>
    Public Sub AColumnHeaderSortsAscendingThenDescendingAndAnotherColumnStartsAscending()
        Using run As New HostRun
            Dim view As SearchUsers = run.View(Of SearchUsers)()
            Search(view, agency:=1)
            ' Row index -1 makes the click land on the column's header cell.
            Dim clickHeader = Sub(column As Integer) HostRun.Raise(view.grdSearchResults, "OnColumnHeaderMouseClick", New DataGridViewCellMouseEventArgs(column, -1, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
            Dim userIDs = Function() view.bsSearchResult.Cast(Of cStaffPersonSearchResult)().Select(Function(r) r.UserId).ToArray()
            clickHeader(0)
            Assert.Equal({"bsmith", "dlee", "ewhite", "jadmin"}, userIDs())
            Assert.Equal(SortOrder.Ascending, view.grdSearchResults.Columns(0).HeaderCell.SortGlyphDirection)
            clickHeader(0)
            Assert.Equal({"jadmin", "ewhite", "dlee", "bsmith"}, userIDs())
            Assert.Equal(SortOrder.Descending, view.grdSearchResults.Columns(0).HeaderCell.SortGlyphDirection)
            ' A different column starts ascending again instead of carrying on the other column's
            ' direction; with this data names sort in the same order as user IDs.
            clickHeader(1)
            Assert.Equal({"bsmith", "dlee", "ewhite", "jadmin"}, userIDs())
            clickHeader(1)
            Assert.Equal({"jadmin", "ewhite", "dlee", "bsmith"}, userIDs())
        End Using
    End Sub

    <Fact>
    Public Sub TheUserIDLinkOpensTheUsersPropertiesAndTurnsOnUserDetails()
        Using run As New HostRun
            Dim view As SearchUsers = run.View(Of SearchUsers)()
            Search(view, userID:="dlee")
            view.grdSearchResults.CurrentCell = view.grdSearchResults(0, 0)
            HostRun.Raise(view.grdSearchResults, "OnCellClick", New DataGridViewCellEventArgs(0, 0))
            Dim properties As NewUserorSearchResults = run.View(Of NewUserorSearchResults)()
            Assert.Equal("Dana", properties.txtFirstName.Text)
            Assert.Equal("dlee", properties.txtUserID.Text)
            Assert.True(view.IsDisposed)
            ' NodeOn counts a node as on when its Tag is Nothing, so opening a user is expected to
            ' clear the Tag of User Details.
            Assert.True(run.NodeOn("nodeUserDetails"))
        End Using
    End Sub

    <Fact>
    Public Sub WithoutUserPropertiesAccessTheLinkIsRefused()
        Using run As New HostRun
            run.Data.Permissions("User Properties") = Tuple.Create(False, False)
            Dim view As SearchUsers = run.View(Of SearchUsers)()
            Search(view, userID:="dlee")
            view.grdSearchResults.CurrentCell = view.grdSearchResults(0, 0)
            Dim shown As List(Of String) = HostRun.Answering(Sub() HostRun.Raise(view.grdSearchResults, "OnCellClick", New DataGridViewCellEventArgs(0, 0)))
            Assert.Equal({"You don't have Permissions to view this user's properties"}, shown)
            Assert.Same(view, run.View(Of SearchUsers)())
        End Using
    End Sub
End Class
