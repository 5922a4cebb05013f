' A Windows Forms view for searching staff users: the Search button copies the text boxes and
' agency choice into a presenter and asks it to run the search, and BindData then binds the
' presenter's results and local agency list to the grid and combo box. The presenter is injected
' through the Presenter property, which also points its View back at this form, and must be set
' before OnLoad calls OnViewReady. Clicking a column header sorts the presenter's result list in
' place and rebinds it; clicking a user ID cell loads that user through the presenter.
Imports System.Collections
Imports TALMEBEX.SystemWide.SearchUsers.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Control


<Microsoft.Practices.CompositeUI.SmartParts.SmartPart()> _
Public Class SearchUsers
    Inherits Infrastructure.Layout.BaseClass_Form
    Implements ISearchUsers

    Dim _presenter As SearchUsersPresenter
    ''' <summary>
    ''' Records whether the last sort applied was ascending, so a repeat click on the same header
    ''' can flip it.
    ''' </summary>
    Dim ascending As Boolean = False
    ''' <summary>
    ''' Every sorted header's DataPropertyName is appended here and never removed; only the last two
    ''' entries are compared.
    ''' </summary>
    Dim clickeditems As New ArrayList()

#Region "Custom Control Properties"
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' A non-top-level form can be hosted as a child control inside another container.
        Me.TopLevel = False

    End Sub
    <Microsoft.Practices.ObjectBuilder.CreateNew()> _
    Public WriteOnly Property Presenter() As SearchUsersPresenter
        Set(ByVal value As SearchUsersPresenter)
            _presenter = value
            ' Links the presenter back to this form so it can reach the view.
            _presenter.View = Me
        End Set
    End Property

#End Region

#Region "Event Handlers"
    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        MyBase.OnShown(e)
        ' Search stays disabled while SendKeys.Flush processes the queued messages, and is
        ' re-enabled once focus is on the user ID box.
        btnSearch.Enabled = False
        System.Windows.Forms.SendKeys.Flush()
        ' Added SetFocus code to fix view shows up disabled in layout. Isolated to this view
        txtUserID.Focus()
        btnSearch.Enabled = True
    End Sub
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' The grid style is set before the base OnLoad raises Load and before the presenter
        ' readies the view.
        grdSearchResults.SetGridStyle()
        MyBase.OnLoad(e)

        _presenter.OnViewReady()
    End Sub
    Public Sub BindData() Implements ISearchUsers.BindData

        ' With no results yet the grid binding is left alone, but the agency list is rebound on
        ' every call.
        If _presenter.data IsNot Nothing Then
            bsSearchResult.DataSource = _presenter.data
            ' Mono drops the designer's DataMember while the data source is still a Type.
            bsSearchResult.DataMember = "cStaffPersonSearchResultList"
        End If
        With cboLocalAgency
            .DisplayMember = "LocalAgency_FFID_Name"
            .ValueMember = "FFLocalAgencyID"
            .DataSource = _presenter.localAgencyData.cLocalAgencyList
        End With
        ' Makes the first row current after binding; skipped on an empty grid, where Item(0, 0)
        ' does not exist.
        If grdSearchResults.Rows.Count > 0 Then
            grdSearchResults.CurrentCell = grdSearchResults.Item(0, 0)
        End If
    End Sub
    Public Sub setFocus() Implements ISearchUsers.setFocus
        txtFocus.Focus()
    End Sub
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        ' Empty boxes reach the presenter as Nothing rather than an empty string; the agency value
        ' is passed as is, even when nothing is selected.
        If String.IsNullOrEmpty(txtUserID.Text) Then _presenter.userID = Nothing Else _presenter.userID = txtUserID.Text
        If String.IsNullOrEmpty(txtFirstName.Text) Then _presenter.FirstName = Nothing Else _presenter.FirstName = txtFirstName.Text
        If String.IsNullOrEmpty(txtLastName.Text) Then _presenter.LastName = Nothing Else _presenter.LastName = txtLastName.Text
        _presenter.LocalAgencyID = cboLocalAgency.SelectedValue
        _presenter.SearchResult()

    End Sub


#End Region
    Private Sub grdSearchResults_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles grdSearchResults.ColumnHeaderMouseClick
        'sort behavior previously with binding source
        Dim sortColumn As Integer = 0
        Dim firstColumn As String = String.Empty
        Dim secondColumn As String
        Dim sortDirection As ComponentModel.ListSortDirection

        If grdSearchResults.RowCount > 0 Then
            sortColumn = e.ColumnIndex
            firstColumn = grdSearchResults.Columns(sortColumn).DataPropertyName 'get the first click item
            secondColumn = grdSearchResults.Columns(sortColumn).DataPropertyName 'get the second click item
            clickeditems.Add(secondColumn) ' add to the list

            Dim counterClicked As Integer = clickeditems.Count ' determine the items count
            ' Example: LastName clicked twice gives Ascending then Descending, a third time
            ' Ascending again; switching to FirstName always starts Ascending.
            If counterClicked >= 2 Then
                firstColumn = clickeditems(counterClicked - 2).ToString()
                If firstColumn = secondColumn Then
                    If ascending = False Then
                        sortDirection = ComponentModel.ListSortDirection.Ascending
                    Else
                        sortDirection = ComponentModel.ListSortDirection.Descending
                    End If
                Else
                    sortDirection = ComponentModel.ListSortDirection.Ascending
                End If
            Else 'first time click items
                sortDirection = ComponentModel.ListSortDirection.Ascending
            End If
            Dim col As String = grdSearchResults.Columns(e.ColumnIndex).DataPropertyName.Trim


            _presenter.data.cStaffPersonSearchResultList.SortList(col, sortDirection)


            ' Saved for the next click on the same header.
            ascending = sortDirection = ComponentModel.ListSortDirection.Ascending

            bsSearchResult.ResetBindings(False)

            ' Ascending (0) and Descending (1) plus one map to the SortOrder glyph values
            ' Ascending (1) and Descending (2).
            grdSearchResults.Columns(e.ColumnIndex).HeaderCell.SortGlyphDirection = sortDirection + 1
            grdSearchResults.Refresh()
        End If

    End Sub


    Private Sub grdSearchResults_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles grdSearchResults.CellClick
        'set currentRecord from;
        If e.RowIndex >= 0 Then
            If e.ColumnIndex >= 0 Then
                ' Only cells in the user ID column act, matched by header text.
                If grdSearchResults.Columns(e.ColumnIndex).HeaderText = UserIdDataGridViewTextBoxColumn.HeaderText Then
                    Dim cs As cStaffPersonSearchResult
                    cs = bsSearchResult.Current()
                    _presenter.GetCurrentUser(cs.ID)
                    ' The comma-separated agency list becomes an array of IDs; the user is loaded
                    ' before the properties event is raised for it.
                    _presenter.userLAFFID = cs.LocalAgencies.Split(",")
                    _presenter.raiseEventUserProperties(cs.ID)
                End If
            End If
        End If
    End Sub

End Class
