' Edits one staff person inside a host container: name fields, status, job title and staff type
' lists, and the clinics the person is assigned to, shown as a check-box tree of agencies and
' their clinics. A presenter is injected through the Presenter setter and linked back as its view,
' and every handler reads data from it or passes work to it. OnLoad readies the presenter and
' builds the tree, BindData attaches the person list, and OnShown applies edit rights. Checking
' clinics goes through AssignClincs, which moves cClinicStaff records between the person's
' assigned list and deleted list, and removeItem reverses those moves.
Imports TALMEBEX.Infrastructure.Layout
Imports TALMEBEX.Infrastructure.Control
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.SystemWide.SearchUsers.Interface.BusinessEntities

Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.CompositeUI.SmartParts
Imports Microsoft.Practices.ObjectBuilder

<SmartPart()> _
Partial Public Class NewUserorSearchResults
    Inherits BaseClass_Form
    Implements IUserProperties
#Region "private variables"
    ''' <summary>
    ''' Set once through the Presenter property; every handler reads it, so it must be assigned
    ''' before the form loads.
    ''' </summary>
    Private _presenter As UserPropertiesPresenter
    Dim _bsjobDescription As New BindingSource
    Dim _bsStaffStatus As New BindingSource
    Dim _bsStaffType As New BindingSource
    Dim _bsTreeViewData As New BindingSource
    Private _readOnly As Boolean = True
    Private _clinic As New cClinicStaff
    ''' <summary>
    ''' Holds the last answer to the peer-counselor deactivation question asked in
    ''' cboStatus_SelectedValueChanged.
    ''' </summary>
    Private _deactivateBFPC As Boolean = False
    Dim _clinicIDAdded As New ArrayList
    Dim _itemAdded As Boolean
    Private _clinicStfp As New ClientList(Of cClinicStaff)
#End Region
    ''' <summary>
    ''' With TopLevel False the form can be placed as a child inside another container; WinForms
    ''' refuses to add a top-level form as a child control.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Me.TopLevel = False
    End Sub
    ''' <summary>
    ''' ObjectBuilder creates a new presenter when it builds this form and passes it in here;
    ''' setting View lets the presenter call back through IUserProperties.
    ''' </summary>
    <CreateNew()> _
Public WriteOnly Property Presenter() As UserPropertiesPresenter
        Set(ByVal value As UserPropertiesPresenter)
            _presenter = value
            _presenter.View = Me

        End Set
    End Property
    ''' <summary>
    ''' BindTreeview reads the presenter's TreeViewData and Data, so it runs after OnViewReady.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        _presenter.OnViewReady()
        MyBase.OnLoad(e)
        BindTreeview()
        Me.txtFirstName.Focus()
    End Sub
    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        MyBase.OnShown(e)
        txtFirstName.Focus()
        ' When Setsecurity returns Nothing, MakeReadOnly is not called and the controls keep their
        ' current state; otherwise edit rights decide read-only.
        Dim _unit As TALMEBEX.Infrastructure.Interface.IUnitAccess = _presenter.Setsecurity("User Properties")
        If _unit IsNot Nothing Then
            _canEdit = _unit.CanEdit
            MakeReadOnly(Not _canEdit)
        End If
        If treOrganizationClinics.TopNode IsNot Nothing Then
            ' Scrolls the first agency into view after the tree has been filled.
            treOrganizationClinics.Nodes(0).EnsureVisible()
            treOrganizationClinics.Refresh()
        End If
    End Sub
    Private ReadOnly Property currentEntity() As TALMEBEX.SystemWide.SearchUsers.Interface.BusinessEntities.cStaffPerson Implements IUserProperties.currentEntity

        Get

            ' Returns Nothing when the binding source has no current item, which is why callers
            ' test for Nothing.
            Return bsUserProperties.Current
        End Get
    End Property
    Public Sub setFocus() Implements IUserProperties.setFocus
        txtFocus.Focus()
    End Sub
    Public Sub SetCursor(ByVal theCursor As System.Windows.Forms.Cursor) Implements IUserProperties.SetCursor
        Me.Cursor = theCursor
    End Sub
    Public Sub BindData() Implements IUserProperties.BindData
        ' When no staff person is loaded, AddNew creates a blank record through the AddingNew
        ' handler, and e-mail stays disabled for that record. DataMember is set again because
        ' Mono drops the designer's one while the data source is still a Type.
        If _presenter.currentEntity IsNot Nothing AndAlso _presenter.currentEntity.cStaffPersonList.Count <> 0 Then
            bsUserProperties.DataSource = _presenter.Data
            bsUserProperties.DataMember = "cStaffPersonList"
            Me.hpHelp.SetHelpKeyword(Me, "/System_Administration_Panels/System_Wide_Panels/User_Properties_Panel.htm")
        Else
            bsUserProperties.DataSource = _presenter.Data
            bsUserProperties.DataMember = "cStaffPersonList"
            bsUserProperties.AddNew()
            btnSendEmail.Enabled = False
            Me.hpHelp.SetHelpKeyword(Me, "/System_Administration_Panels/System_Wide_Panels/New_User_Panel.htm")
        End If

        ' The code lists are loaded before BindCombobox so the combo boxes have items as soon as
        ' they are bound.
        Me._bsjobDescription.DataSource = _presenter.jobDescriptionAll.cCodeList
        Me._bsStaffStatus.DataSource = _presenter.staffStatus.cCodeList
        Me._bsStaffType.DataSource = _presenter.staffTypeAll.cCodeList
        BindCombobox()
        Me.txtFirstName.Focus()
    End Sub
    Private Sub PrepareToClose() Implements IUserProperties.PrepareToClose
        If bsUserProperties IsNot Nothing Then
            ' Event raising is switched off first so the ListChanged handler does not validate
            ' while the form is being torn down.
            bsUserProperties.RaiseListChangedEvents = False
            bsUserProperties = Nothing
        End If
        If extBase IsNot Nothing Then
            extBase.CleanUp()
            extBase.Dispose()
            extBase = Nothing
        End If

    End Sub
    Private Sub BindCombobox()
        Me.cboStatus.DisplayMember = "LongDc"
        Me.cboStatus.ValueMember = "AssignedCd"
        ' DataSource is set after DisplayMember and ValueMember, so the list shows LongDc text
        ' from its first binding.
        Me.cboStatus.DataSource = _bsStaffStatus

        Me.cboJobTitle.DisplayMember = "LongDc"
        Me.cboJobTitle.ValueMember = "AssignedCd"
        ' Job title and staff type each take the full code list and the active code list
        ' separately.
        Me.cboJobTitle.MyList = _bsjobDescription
        Me.cboJobTitle.MyActiveList = _presenter.jobDescriptionActive.cCodeList

        Me.cboStaffType.DisplayMember = "LongDc"
        Me.cboStaffType.ValueMember = "AssignedCd"
        Me.cboStaffType.MyList = _bsStaffType
        Me.cboStaffType.MyActiveList = _presenter.staffTypeActive.cCodeList

    End Sub
    Private Sub BindTreeview()
        Try
            treOrganizationClinics.ReadOnly = False
            ' Clearing the selection and binding Nothing removes old checks before the tree is
            ' rebuilt from new data.
            treOrganizationClinics.ClearSelection()
            treOrganizationClinics.BindData(Nothing, "", 0)
            treOrganizationClinics.CheckBoxes = True

            ' Group nests clinics under each agency through the cClinicListList relation;
            ' Group.Group set to Nothing stops the tree at two levels.
            treOrganizationClinics.Group = New TALMEBEX.Infrastructure.Control.Group
            treOrganizationClinics.Group.RelationName = "cClinicListList"
            treOrganizationClinics.Group.DisplayMember = "ClinicFFID_ClinicName"
            treOrganizationClinics.Group.ValueMember = "ID"
            treOrganizationClinics.Group.Group = Nothing
            treOrganizationClinics.DisplayMember = "LocalAgency_FFID_Name"
            treOrganizationClinics.ValueMember = "ID"
            treOrganizationClinics.DataSource = _presenter.TreeViewData
            treOrganizationClinics.ReadOnly = False
            If _presenter.Data.cStaffPersonList.Count > 0 Then
                ' Checks come from the clinic assignments of the first person in the list only,
                ' matched by Cln_ID.
                treOrganizationClinics.BindData(_presenter.Data.cStaffPersonList(0).cClinicStaffList, "Cln_ID", 0)
            End If
        Catch ex As Exception
            ' The tree may be empty or only partly checked: the user is told.
            MessageBox.Show(ex.Message, "Clinic Assignments", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#Region "bindsourceevents"
    Private Sub bsUserProperties_AddingNew(ByVal sender As Object, ByVal e As System.ComponentModel.AddingNewEventArgs) Handles bsUserProperties.AddingNew
        ' AddNew in BindData gets its record from the presenter rather than from a default
        ' constructor.
        e.NewObject = _presenter.CreateData()
        txtFirstName.Focus()
    End Sub
    Private Sub bsUserProperties_PositionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles bsUserProperties.PositionChanged
        Dim pos As Integer = bsUserProperties.Position
        ' Resetting the item at the new position makes the bound controls read the values of the
        ' new current person.
        bsUserProperties.ResetItem(pos)

    End Sub
#End Region
#Region "view members"
    ''' <summary>
    ''' The status code that makes a user inactive.
    ''' </summary>
    Private Const InactiveStatus As String = "Inactive"

    Protected Overrides Sub MakeReadOnly(ByVal value As Boolean) Implements IUserProperties.MakeReadOnly
        ' The six text boxes are locked or unlocked together.
        For Each box As TextBox In New TextBox() {txtFirstName, txtMiddleInitial, txtLastName, txtLastNameSuffix, txtEmailAddress, txtUserID}
            box.ReadOnly = value
        Next
        cboStatus.ReadOnly = value
        cboJobTitle.ReadOnly = value
        cboStaffType.ReadOnly = value
        chkPasswordLocked.Enabled = Not value
        btnResetPassword.Enabled = Not value
        treOrganizationClinics.ReadOnly = value
        chkSelectAll.Enabled = Not value
        ' A user not yet saved gets no account e-mail.
        btnSendEmail.Enabled = Not value AndAlso currentEntity IsNot Nothing AndAlso Not currentEntity.isNew
    End Sub

    ''' <summary>
    ''' Takes every clinic off the user, as the deactivation question asks.
    ''' </summary>
    Public Sub userDeactivate() Implements IUserProperties.userDeactivate
        ' ToArray takes a copy because AssignClincs removes from cClinicStaffList during the loop;
        ' removeOnly True means nothing is ever added here.
        For Each clinic As cClinicStaff In currentEntity.cClinicStaffList.ToArray()
            AssignClincs(clinic.Cln_ID, True)
        Next
        ' Clears every check in the tree to match the now empty assignment list.
        treOrganizationClinics.BindData(Nothing, "", 0)
    End Sub

    ''' <summary>
    ''' Drops the unsaved changes: the loaded values come back and so do the clinics as loaded.
    ''' </summary>
    Public Sub removeItem() Implements IUserProperties.removeItem
        ' Example: loaded clinics A and B; the user unchecks saved B, which goes to the deleted
        ' list, and checks C, which is added as new. The loop below removes C, the next one moves
        ' B back, and the deleted list is then emptied.
        Dim person As cStaffPerson = currentEntity
        If person Is Nothing Then Return
        Dim personProperties As System.ComponentModel.PropertyDescriptorCollection = System.ComponentModel.TypeDescriptor.GetProperties(person)
        ' Each stored original value is written back through the property of the same name.
        For Each original As KeyValuePair(Of String, Object) In person.OriginalValues
            personProperties(original.Key).SetValue(person, original.Value)
        Next
        For Each clinic As cClinicStaff In person.cClinicStaffList.Where(Function(c) c.isNew).ToArray()
            person.cClinicStaffList.Remove(clinic)
        Next
        For Each clinic As cClinicStaff In person.cClinicStaffDeletedList.ToArray()
            person.cClinicStaffList.Add(clinic)
        Next
        person.cClinicStaffDeletedList.Clear()
    End Sub

    ''' <summary>
    ''' Assigns the clinic to the user when it is not assigned, else takes it away; with
    ''' removeOnly it is only taken away. A saved assignment taken away goes to the deleted list,
    ''' and comes back from there when the clinic is assigned again.
    ''' </summary>
    Private Sub AssignClincs(ByVal clinicID As Guid, ByVal removeOnly As Boolean)
        Dim person As cStaffPerson = currentEntity
        If person Is Nothing Then Return
        ' Example: toggling saved clinic X moves it to the deleted list; toggling X again brings
        ' back that same object with its ID. A new assignment toggled off is simply dropped
        ' because it is new.
        Dim assigned As cClinicStaff = person.cClinicStaffList.FirstOrDefault(Function(c) c.Cln_ID = clinicID)
        If assigned IsNot Nothing Then
            person.cClinicStaffList.Remove(assigned)
            If Not assigned.isNew Then person.cClinicStaffDeletedList.Add(assigned)
        ElseIf Not removeOnly Then
            Dim removed As cClinicStaff = person.cClinicStaffDeletedList.FirstOrDefault(Function(c) c.Cln_ID = clinicID)
            If removed IsNot Nothing Then
                person.cClinicStaffDeletedList.Remove(removed)
                person.cClinicStaffList.Add(removed)
            Else
                ' A clinic never assigned gets a new record with a fresh ID, marked new and tied
                ' to the person's ID.
                person.cClinicStaffList.Add(New cClinicStaff With {.isNew = True, .ID = Guid.NewGuid(), .Cln_ID = clinicID, .StfP_ID = person.ID})
            End If
        End If
    End Sub

    Private Sub bsUserProperties_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles bsUserProperties.ListChanged
        ' The user added or changed is validated; other changes come while the list is swapped.
        If (e.ListChangedType <> System.ComponentModel.ListChangedType.ItemAdded AndAlso e.ListChangedType <> System.ComponentModel.ListChangedType.ItemChanged) OrElse e.NewIndex < 0 Then Return
        Dim person As cStaffPerson = TryCast(bsUserProperties(e.NewIndex), cStaffPerson)
        If person IsNot Nothing Then _presenter.Validate(person)
    End Sub

    Private Sub btnResetPassword_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnResetPassword.Click
        _presenter.ResetPassword()
        ' The whole record is shown again: Mono refreshes no control for a changed current item.
        bsUserProperties.ResetBindings(False)
    End Sub

    Private Sub btnSendEmail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSendEmail.Click
        ' EndEdit commits pending control edits to the person before the presenter sends the
        ' e-mail, which uses the user ID as typed.
        bsUserProperties.EndEdit()
        _presenter.sendEmail(txtUserID.Text)
    End Sub

    ''' <summary>
    ''' When the user sets an active user inactive: an active peer counselor is refused and keeps
    ''' the status; otherwise the clinic assignments may be removed.
    ''' </summary>
    Private Sub cboStatus_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboStatus.SelectedValueChanged
        Dim person As cStaffPerson = currentEntity
        ' Acts only when the new selection is Inactive, compared without case, and the person's
        ' stored Status is not already Inactive. Example: Status "Active" and the user picks
        ' "inactive".
        If person Is Nothing OrElse Not String.Equals(CStr(cboStatus.SelectedValue), InactiveStatus, StringComparison.OrdinalIgnoreCase) _
            OrElse String.Equals(person.Status, InactiveStatus, StringComparison.OrdinalIgnoreCase) Then Return
        ' A peer-counselor detail counts as active when it has no deactivation date or one later
        ' than now.
        If person.cBFPCList.Any(Function(b) b.cBFPCDetailList.Any(Function(d) Not d.DeactivationDt.HasValue OrElse d.DeactivationDt.Value > Date.Now)) Then
            _deactivateBFPC = _presenter.raiseConfirmation(person.FirstName & " " & person.LastName)
            If Not _deactivateBFPC Then
                ' Setting the value back raises this handler again, but it returns at once because
                ' the person's status is not Inactive.
                cboStatus.SelectedValue = person.Status
                Return
            End If
        End If
        ' The clinic assignment message is raised only when the person has at least one clinic.
        If person.cClinicStaffList.Count > 0 Then _presenter.raiseMessages()
    End Sub
#End Region
#Region "treeview"

    Private Sub treOrganizationClinics_NodeChecked(ByVal sender As Object, ByVal e As TALMEBEX.Infrastructure.Interface.EventArgs(Of String, Boolean)) Handles treOrganizationClinics.NodeChecked
        ' e.First carries the clinic ID as text; a string that is not in GUID format makes the
        ' Guid constructor throw.
        Dim guClnId As Guid = New Guid(e.First)
        AssignClincs(guClnId, False)
    End Sub
    ''' <summary>
    ''' Checking Select All assigns the user every clinic the tree shows and unchecking takes them
    ''' off, as checking each agency node does.
    ''' </summary>
    Private Sub chkSelectAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSelectAll.CheckedChanged
        For Each agency As TreeNode In treOrganizationClinics.Nodes
            agency.Checked = chkSelectAll.Checked
            ' Only clinics whose check differs from Select All are changed, because AssignClincs
            ' toggles: an already matching clinic passed to it would be switched the wrong way.
            For Each clinic As TreeNode In agency.Nodes.Cast(Of TreeNode)().Where(Function(n) n.Checked <> chkSelectAll.Checked)
                clinic.Checked = chkSelectAll.Checked
                ' Each clinic node's Name holds its clinic ID.
                AssignClincs(New Guid(clinic.Name), False)
            Next
        Next
    End Sub
    Private Sub treOrganizationClinics_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles treOrganizationClinics.MouseClick
        _readOnly = False
    End Sub
    Private Sub treOrganizationClinics_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles treOrganizationClinics.MouseDown
        _readOnly = False
    End Sub

    Private Sub treOrganizationClinics_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles treOrganizationClinics.NodeMouseClick

        _readOnly = False
        ' Clicking a node sets the presenter's blnClnId flag and moves focus to txtFocus.
        _presenter.blnClnId = True
        txtFocus.Focus()
    End Sub
    Private Sub treOrganizationClinics_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles treOrganizationClinics.KeyPress
        _readOnly = False
    End Sub

#End Region
End Class
