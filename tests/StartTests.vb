Imports TALMEBEX.SystemWide.SearchUsers

Public Class StartTests
    <Fact>
    Public Sub TheHostLoadsTheModuleAndShowsSearchUsersWithItsAgencies()
        ' Each test builds a new host, which is disposed at End Using.
        Using run As New HostRun
            Dim view As SearchUsers = run.View(Of SearchUsers)()
            ' GetItemText gives the text each entry displays, so the check covers what the combo
            ' shows, including the blank first entry.
            Dim agencies As String() = view.cboLocalAgency.Items.Cast(Of Object)().Select(Function(item) view.cboLocalAgency.GetItemText(item)).ToArray()
            Assert.Equal({"", "1 - North County WIC", "2 - Valley WIC", "3 - Coast WIC"}, agencies)
        End Using
    End Sub
End Class
