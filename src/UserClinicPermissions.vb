' Edits which roles a staff user holds at each of their clinics, in a form hosted inside another
' window. The presenter supplies the data, whose first staff person is the user being edited, plus
' the user's local agencies and each agency's clinic list, reached by indexing the presenter with
' the agency's position. Choosing an agency and then a clinic binds the role checklist to that
' clinic's staff-role list. Checking or unchecking a role adds or removes cClinicStaffRole entries
' on the selected clinic, or on every clinic of every agency while assign-to-all is on, and
' presenter validation follows each change. A removed role that was already saved goes to the
' clinic's deleted list and comes back from it if checked again, so a save sees only real changes.
Imports TALMEBEX.LAClinicCountiesController.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure
Imports TALMEBEX.Infrastructure.Interface

Imports TALMEBEX.SystemWide.SearchUsers.Interface.BusinessEntities
Imports Microsoft.Practices.ObjectBuilder
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

<Microsoft.Practices.CompositeUI.SmartParts.SmartPart()> _
Partial Public Class UserClinicPermissions
    Inherits TALMEBEX.Infrastructure.Layout.BaseClass_Form
    Implements IUserClinicPermissions
#Region "Private Variables"
    Private _presenter As UserClinicPermissionsPresenter
    Private _clnstfpList As New cClinicStaff
    Private _clnstfRoleList As New cClinicStaffRole
    Private _clinicID As Guid
    ''' <summary>
    ''' Set in ItemCheck when a role is checked while a clinic is selected.
    ''' chklstAssignedRoles_SelectedValueChanged consumes it and does the actual assignment once the
    ''' new check state is in place.
    ''' </summary>
    Private _checkedItem As Boolean = False
    ''' <summary>
    ''' While True, checking assign-to-all neither validates nor reassigns. chkAssignRoles_Click
    ''' instead removes the roles recorded in _unCheckedIndex from every clinic and then clears this
    ''' flag.
    ''' </summary>
    Private _unCheckedItem As Boolean = False
    Private _blnStfpClnRole As Boolean
    Private _isValid As Boolean = True
    Private _checkedRole As ClientList(Of cAvailableRole)
    Private _userclinicList As New ClientList(Of cClinicList)
    ''' <summary>
    ''' Checklist positions of the roles unchecked so far, kept in order and with duplicates.
    ''' chkAssignRoles_Click replays them.
    ''' </summary>
    Private _unCheckedIndex As New ArrayList
    Private _checkedIndex As New ArrayList
    Private _roleItem As New ClientList(Of cAvailableRole)
    Private _cacheNumber As Integer
#End Region

    Sub New()

        InitializeComponent()
        Me.TopLevel = False
        ' The role list's Click and SelectedValueChanged both end in
        ' chklstAssignedRoles_SelectedValueChanged, whose flag keeps a role from being assigned
        ' twice.
        AddHandler Me.cboClinic.SelectedIndexChanged, AddressOf cboClinic_SelectedIndexChanged
        AddHandler Me.chklstAssignedRoles.SelectedValueChanged, AddressOf chklstAssignedRoles_SelectedValueChanged
        AddHandler Me.chklstAssignedRoles.Click, AddressOf chklstAssignedRoles_Click
        AddHandler Me.btnPrintUserPermissions.Click, AddressOf btnPrintUserPermissions_Click
        AddHandler Me.bsUserCliniPermissions.ListChanged, AddressOf bsUserCliniPermissions_ListChanged
    End Sub
    <CreateNew()> _
    Public WriteOnly Property Presenter() As UserClinicPermissionsPresenter
        Set(ByVal value As UserClinicPermissionsPresenter)
            _presenter = value
            ' Gives the presenter its view. This must happen before OnLoad, which calls the
            ' presenter and would fail on a Nothing reference.
            _presenter.View = Me
        End Set
    End Property

#Region " On Load "

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        Me._presenter.OnViewReady()
        MyBase.OnLoad(e)
    End Sub

    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        MyBase.OnShown(e)
        ' Edit rights come from the presenter by unit name. When it returns Nothing, the controls
        ' keep their designer state.
        Dim thisUnit As IUnitAccess = _presenter.Setsecurity("User Clinic Permissions")
        If thisUnit IsNot Nothing Then
            Me._canEdit = thisUnit.CanEdit
            Me.chkAssignRoles.Enabled = _canEdit
            Me.chklstAssignedRoles.ReadOnly = Not _canEdit
            Me.MakeReadOnly(Not _canEdit)
            Me.chkAssignRoles.Focus()
        End If
    End Sub

#End Region

#Region " Close "


    Public Sub SetFocus() Implements IUserClinicPermissions.SetFocus
        Me.txtFocus.Focus()
    End Sub

#End Region

#Region " get Data "

    Private ReadOnly Property currentEntity() As cStaffPerson Implements IUserClinicPermissions.currentEntity
        Get
            ' Gives Nothing when the binding source has no current item, and the print handler
            ' checks for that.
            Return CType(Me.bsUserCliniPermissions.Current, cStaffPerson)
        End Get
    End Property



#End Region

#Region " Read Only "

    Protected Overrides Sub MakeReadOnly(ByVal value As Boolean)
        Me.chkAssignRoles.Enabled = Not value
        Me.chklstAssignedRoles.ReadOnly = value
    End Sub

#End Region

#Region " Unbind "

    ''' <summary>
    ''' Remove boundObjects so there aren't events that might fire.
    ''' </summary>
    Private Sub PrepareToClose() Implements IUserClinicPermissions.PrepareToClose
        ' Events are switched off before the source is dropped, so
        ' bsUserCliniPermissions_ListChanged cannot run validation during teardown.
        If Me.bsUserCliniPermissions IsNot Nothing Then
            Me.bsUserCliniPermissions.RaiseListChangedEvents = False
            Me.bsUserCliniPermissions = Nothing
        End If
        If Me.extBase IsNot Nothing Then
            Me.extBase.CleanUp()
            Me.extBase.Dispose()
            Me.extBase = Nothing
        End If
    End Sub

#End Region

#Region " Bind check listbox roles"

    ''' <summary>
    ''' Binds the available roles and the clinic's assigned roles to the chklstAssignedRoles listbox.
    ''' </summary>
    ''' <param name="clinicID">The clinicID to be bound to the chklstAssignedRoles listbox.</param>
    Private Sub BindChkLstBox(ByVal clinicID As String)
        Try
            Me.chklstAssignedRoles.ClearSelected()
            Me.chklstAssignedRoles.DisplayMember = "Name"
            Me.chklstAssignedRoles.ValueMember = "ID"
            Me.chklstAssignedRoles.ValueMemberOnSelected = "Role_ID"
            ' With no clinic ID, the list shows the user's first clinic assignment. This needs at
            ' least one staff person with one clinic staff entry, or the indexing throws.
            If String.IsNullOrEmpty(clinicID) Then
                Me.chklstAssignedRoles.SetBindingSource(Of cAvailableRole, cClinicStaffRole)( _
                _presenter.Data.cAvailableRoleList, _
                _presenter.Data.cStaffPersonList(0).cClinicStaffList(0).cClinicStaffRoleList)
            Else
                Dim clinicGuid As New Guid(clinicID)
                Dim clnstf As cClinicStaff
                ' Each matching entry rebinds in turn, so a clinic listed twice ends on its last
                ' entry. With no match, the checklist keeps its previous binding.
                For Each clnstf In _presenter.Data.cStaffPersonList(0).cClinicStaffList
                    If clnstf.Cln_ID = clinicGuid Then
                        Me.chklstAssignedRoles.SetBindingSource(Of cAvailableRole, cClinicStaffRole)( _
                      _presenter.Data.cAvailableRoleList, _
                      clnstf.cClinicStaffRoleList)
                    End If
                Next
            End If

        Catch ex As Exception
            ' A bare Throw rethrows the original exception with its stack.
            Throw
        End Try

    End Sub

#End Region

#Region "bind local agency"

    Public Sub BindLocalAgency()

        ' With no agencies, neither combo is bound, so the loops over agency items elsewhere do
        ' nothing.
        If _presenter.userLocalAgency.Count > 0 Then
            Me.cboLocalAgency.DisplayMember = "LocalAgency_FFID_Name"
            Me.cboLocalAgency.ValueMember = "ID"
            Me.cboLocalAgency.DataSource = _presenter.userLocalAgency
            Me.cboClinic.DisplayMember = "ClinicFFID_ClinicName"
            Me.cboClinic.ValueMember = "ID"
            ' Indexing the presenter with an agency position gives that agency's clinics, and
            ' position 0 belongs to the first agency in the combo.
            Me.cboClinic.DataSource = _presenter(0)
            If _presenter(0).Count > 0 Then
                Me.cboClinic.SelectedIndex = 0
            End If
        End If
    End Sub

#End Region


#Region "Assign Roles To All Clinics Click Events, CheckStateChanged Events, and Methods"

    Private Sub chkAssignRoles_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAssignRoles.CheckStateChanged
        ' Clinic choice is locked while assign-to-all is on, since edits then apply to every
        ' clinic.
        Me.cboLocalAgency.Enabled = Not chkAssignRoles.Checked
        Me.cboClinic.Enabled = Not chkAssignRoles.Checked
        If chkAssignRoles.Checked AndAlso _unCheckedItem = False Then
            Dim checkedRoles As ClientList(Of cAvailableRole)
            Dim validation As Boolean
            checkedRoles = Me.chklstAssignedRoles.GetSelectedList(Of cAvailableRole)()
            ' Validation gets no clinic staff, only the checked roles. If it fails, nothing is
            ' assigned, but the combos stay disabled.
            validation = CBool(_presenter.Validate(Nothing, checkedRoles))
            If validation = True Then
                ' Unchecked roles are removed first and checked ones added after. For example,
                ' with A checked and B unchecked, a clinic holding only B ends up holding only A.
                UnAssignRolesToAll()
                AssignRolesToAll()
            End If
        End If
    End Sub

    Private Sub chkAssignRoles_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAssignRoles.Click

        If chkAssignRoles.Checked AndAlso _unCheckedItem = True Then
            ' Each recorded position is replayed across every clinic of every agency.
            For Each index As Integer In _unCheckedIndex
                For i As Integer = 0 To Me.cboLocalAgency.Items.Count - 1
                    For Each clinicItem As cClinicList In _presenter(i)
                        unAsssignRoles(index, clinicItem.ID)
                    Next
                Next
            Next
            _unCheckedItem = False
        End If

    End Sub

#End Region


#Region "Role Checked Item Methods"

    Private Sub chklstAssignedRoles_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles chklstAssignedRoles.ItemCheck

        ' e.Index identifies the role, so removal works here from the position alone. Adding is
        ' left to chklstAssignedRoles_SelectedValueChanged, which reads the checked list after the
        ' change.
        If e.NewValue = CheckState.Unchecked Then
            unAsssignRoles(e.Index, Me.cboClinic.SelectedValue)
            _unCheckedIndex.Add(e.Index)

            If chkAssignRoles.Checked Then
                For i As Integer = 0 To Me.cboLocalAgency.Items.Count - 1
                    For Each clinicItem As cClinicList In _presenter(i)
                        unAsssignRoles(e.Index, clinicItem.ID)
                    Next
                Next

            End If
            _checkedItem = False
        End If
        ' A check made with no clinic selected sets no flag, so nothing is assigned for it.
        If e.NewValue = CheckState.Checked AndAlso Me.cboClinic.SelectedIndex >= 0 Then
            _checkedItem = True
        End If
    End Sub

#End Region

#Region " Clinic Selected Index Changed Events "
    Private Sub cboLocalAgency_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLocalAgency.SelectedValueChanged

        ' Setting the clinic source and index can also raise cboClinic_SelectedIndexChanged, so
        ' the roles may be bound more than once. The final call here makes sure the list follows
        ' the chosen clinic.
        Me.cboClinic.DataSource = _presenter(Me.cboLocalAgency.SelectedIndex)

        If _presenter(Me.cboLocalAgency.SelectedIndex).Count > 0 Then
            Me.cboClinic.SelectedIndex = 0
        End If

        If Not Me.cboClinic.SelectedValue Is Nothing Then
            BindChkLstBox(Me.cboClinic.SelectedValue.ToString)
        End If

    End Sub

#End Region
#Region "Assign roles to clinics"
    Public Sub AssignRolesToAll()
        For i As Integer = 0 To Me.cboLocalAgency.Items.Count - 1
            ' Assignroles skips clinics where the user has no staff entry, so only the user's own
            ' clinics gain roles.
            For Each clinicItem As cClinicList In _presenter(i)
                Assignroles(clinicItem.ID)
            Next
        Next
    End Sub

#End Region
#Region "Bind data, handlers and role assignment"
    ''' <summary>
    ''' The UI output key of the user permissions report.
    ''' </summary>
    Private Const UserPermissionsReport As Byte = 1

    Public Sub Binddata() Implements IUserClinicPermissions.Binddata
        Me.bsUserCliniPermissions.DataSource = _presenter.Data
        ' Mono drops the designer's DataMember while the data source is still a Type.
        Me.bsUserCliniPermissions.DataMember = "cStaffPersonList"
        BindLocalAgency()
    End Sub

    ''' <summary>
    ''' Binds the saved user again, keeping the agency and clinic shown.
    ''' </summary>
    Public Sub refreshBindData() Implements IUserClinicPermissions.refreshBindData
        ' The positions are read first because rebinding the clinic combo resets its selection.
        Dim agencyIndex As Integer = Me.cboLocalAgency.SelectedIndex
        Dim clinicIndex As Integer = Me.cboClinic.SelectedIndex
        Me.bsUserCliniPermissions.DataSource = _presenter.Data
        Me.bsUserCliniPermissions.DataMember = "cStaffPersonList"
        If agencyIndex < 0 Then Return
        Me.cboClinic.DataSource = _presenter(agencyIndex)
        ' A stale position is ignored. For example, clinicIndex 3 with only 2 clinics now listed
        ' leaves the combo where binding put it.
        If clinicIndex >= 0 AndAlso clinicIndex < Me.cboClinic.Items.Count Then Me.cboClinic.SelectedIndex = clinicIndex
        If Me.cboClinic.SelectedValue IsNot Nothing Then BindChkLstBox(Me.cboClinic.SelectedValue.ToString)
    End Sub

    ''' <summary>
    ''' The user's assignment to the clinic, Nothing when the clinic is not assigned.
    ''' </summary>
    Private Function ClinicStaffOf(ByVal clinicID As Guid) As cClinicStaff
        ' Looks only at the first staff person, the user being edited, and throws if that list is
        ' empty.
        Return _presenter.Data.cStaffPersonList(0).cClinicStaffList.FirstOrDefault(Function(c) c.Cln_ID = clinicID)
    End Function

    Private Sub cboClinic_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.cboClinic.SelectedValue IsNot Nothing Then BindChkLstBox(Me.cboClinic.SelectedValue.ToString)
    End Sub

    ''' <summary>
    ''' Runs once a role's check has changed: a newly checked role is given to the clinic (to every
    ''' clinic while assign-to-all is on), then the roles are checked against the rules.
    ''' </summary>
    Private Sub chklstAssignedRoles_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The flag is cleared before assigning, so the Click call that follows a value change
        ' finds it False and does not assign again. Validation still runs on both calls.
        If _checkedItem Then
            _checkedItem = False
            If chkAssignRoles.Checked Then
                AssignRolesToAll()
            ElseIf Me.cboClinic.SelectedValue IsNot Nothing Then
                Assignroles(CType(Me.cboClinic.SelectedValue, Guid))
            End If
        End If
        Dim clinicStaff As cClinicStaff = Nothing
        ' Validation gets Nothing for the clinic staff when no clinic is selected or the user has
        ' no entry for that clinic.
        If Me.cboClinic.SelectedValue IsNot Nothing Then clinicStaff = ClinicStaffOf(CType(Me.cboClinic.SelectedValue, Guid))
        _presenter.Validate(clinicStaff, Me.chklstAssignedRoles.GetSelectedList(Of cAvailableRole)())
    End Sub

    Private Sub chklstAssignedRoles_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        chklstAssignedRoles_SelectedValueChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Saves first when needed, then asks for the user's permissions report.
    ''' </summary>
    Private Sub btnPrintUserPermissions_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' When callChecksave returns False, no report is requested.
        If currentEntity Is Nothing OrElse Not _presenter.callChecksave() Then Return
        Dim parameters As New Hashtable
        parameters.Add("StfpID", currentEntity.ID)
        parameters.Add("UserID", currentEntity.UserID)
        _presenter.GenerateReport(UserPermissionsReport, parameters)
    End Sub

    Private Sub bsUserCliniPermissions_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs)
        ' Once the user is bound, a clinic without a role is reported.
        If e.ListChangedType <> System.ComponentModel.ListChangedType.Reset Then Return
        Dim person As cStaffPerson = Me.bsUserCliniPermissions.List.OfType(Of cStaffPerson)().FirstOrDefault()
        ' Only the user's first clinic assignment is checked, and no role list is passed.
        If person IsNot Nothing Then _presenter.Validate(person.cClinicStaffList.FirstOrDefault(), Nothing)
    End Sub

    ''' <summary>
    ''' Takes every role that is not checked off every clinic of the user.
    ''' </summary>
    Public Sub UnAssignRolesToAll()
        ' Checked roles are skipped, and each unchecked one is removed from every clinic of every
        ' agency.
        For index As Integer = 0 To Me.chklstAssignedRoles.Items.Count - 1
            If Me.chklstAssignedRoles.GetItemChecked(index) Then Continue For
            For i As Integer = 0 To Me.cboLocalAgency.Items.Count - 1
                For Each clinicItem As cClinicList In _presenter(i)
                    unAsssignRoles(index, clinicItem.ID)
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Takes the role at the list index off the clinic; a saved role goes to the deleted list.
    ''' </summary>
    Public Sub unAsssignRoles(ByVal index As Integer, ByVal clinicID As Guid)
        Dim role As cAvailableRole = CType(Me.chklstAssignedRoles.Items(index), cAvailableRole)
        Dim clinicStaff As cClinicStaff = ClinicStaffOf(clinicID)
        If clinicStaff Is Nothing Then Return
        ' The matches are copied with ToArray so the role list can change inside the loop.
        For Each assigned As cClinicStaffRole In clinicStaff.cClinicStaffRoleList.Where(Function(r) r.Role_ID = role.ID).ToArray()
            clinicStaff.cClinicStaffRoleList.Remove(assigned)
            ' A role added in this session is simply dropped, while a saved one waits on the
            ' deleted list for the save. For example, unchecking saved role R moves R from the
            ' role list to the deleted list.
            If Not assigned.isNew Then clinicStaff.cClinicStaffRoleDeletedList.Add(assigned)
        Next
    End Sub

    ''' <summary>
    ''' Gives the clinic every checked role it lacks; a role taken off before comes back from the
    ''' deleted list.
    ''' </summary>
    Public Sub Assignroles(ByVal clinicID As Guid)
        Dim clinicStaff As cClinicStaff = ClinicStaffOf(clinicID)
        If clinicStaff Is Nothing Then Return
        For Each role As cAvailableRole In Me.chklstAssignedRoles.GetSelectedList(Of cAvailableRole)()
            ' A role the clinic already holds is left alone, so repeated calls add no duplicates.
            If clinicStaff.cClinicStaffRoleList.Any(Function(r) r.Role_ID = role.ID) Then Continue For
            Dim removed As cClinicStaffRole = clinicStaff.cClinicStaffRoleDeletedList.FirstOrDefault(Function(r) r.Role_ID = role.ID)
            If removed IsNot Nothing Then
                ' Restoring the deleted record, with its saved ID, cancels the pending delete
                ' instead of adding a second record for the same role.
                clinicStaff.cClinicStaffRoleDeletedList.Remove(removed)
                clinicStaff.cClinicStaffRoleList.Add(removed)
            Else
                ' A new entry gets a fresh Guid and isNew True, so removing it later drops it
                ' without touching the deleted list.
                clinicStaff.cClinicStaffRoleList.Add(New cClinicStaffRole With {.isNew = True, .ID = Guid.NewGuid(), .ClnStfp_ID = clinicStaff.ID, .Role_ID = role.ID, .Status = "A"})
            End If
        Next
    End Sub
#End Region
End Class
