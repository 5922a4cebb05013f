<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserClinicPermissions
    Inherits TALMEBEX.Infrastructure.Layout.BaseClass_Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents lblLocalAgency As System.Windows.Forms.Label
    Friend WithEvents lblClinic As System.Windows.Forms.Label
    Friend WithEvents cboLocalAgency As TALMEBEX.Infrastructure.Control.WICComboBox
    Friend WithEvents lblUserID As System.Windows.Forms.Label
    Friend WithEvents chklstAssignedRoles As TALMEBEX.Infrastructure.Control.WICCheckedListBox
    Friend WithEvents btnPrintUserPermissions As System.Windows.Forms.Button
    Friend WithEvents lblAssignedRoles As System.Windows.Forms.Label
    Friend WithEvents lblUserIDData As System.Windows.Forms.Label
    Friend WithEvents cboClinic As TALMEBEX.Infrastructure.Control.WICComboBox
    Friend WithEvents extBase As TALMEBEX.Infrastructure.Control.WICExtender
    Friend WithEvents chkAssignRoles As System.Windows.Forms.CheckBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.lblUserID = New System.Windows.Forms.Label
        Me.lblClinic = New System.Windows.Forms.Label
        Me.lblLocalAgency = New System.Windows.Forms.Label
        Me.cboLocalAgency = New TALMEBEX.Infrastructure.Control.WICComboBox
        Me.bsLocalAgencies = New System.Windows.Forms.BindingSource(Me.components)
        Me.bsUserCliniPermissions = New System.Windows.Forms.BindingSource(Me.components)
        Me.cboClinic = New TALMEBEX.Infrastructure.Control.WICComboBox
        Me.chklstAssignedRoles = New TALMEBEX.Infrastructure.Control.WICCheckedListBox
        Me.btnPrintUserPermissions = New System.Windows.Forms.Button
        Me.lblAssignedRoles = New System.Windows.Forms.Label
        Me.lblUserIDData = New System.Windows.Forms.Label
        Me.extBase = New TALMEBEX.Infrastructure.Control.WICExtender
        Me.chkAssignRoles = New System.Windows.Forms.CheckBox
        Me.bsRoleName = New System.Windows.Forms.BindingSource(Me.components)
        Me.bsClinic = New System.Windows.Forms.BindingSource(Me.components)
        Me.hpHelp = New System.Windows.Forms.HelpProvider
        CType(Me.bsLocalAgencies, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsUserCliniPermissions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsRoleName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsClinic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblmodifiedDate
        '
        Me.lblmodifiedDate.DataBindings.Add(New TALMEBEX.Infrastructure.Control.WicBinding("Text", Me.bsUserCliniPermissions, "LastModifyDt", True))
        Me.extBase.SetRequired(Me.lblmodifiedDate, False)
        '
        'lblModifiedUser
        '
        Me.lblModifiedUser.DataBindings.Add(New TALMEBEX.Infrastructure.Control.WicBinding("Text", Me.bsUserCliniPermissions, "LastModifyUser", True))
        Me.extBase.SetRequired(Me.lblModifiedUser, False)
        '
        'txtFocus
        '
        Me.extBase.SetCanBeNegative(Me.txtFocus, False)
        Me.extBase.SetIntegerLength(Me.txtFocus, CType(0, Byte))
        Me.extBase.SetValueType(Me.txtFocus, TALMEBEX.Infrastructure.Control.AcceptedType.NoValue)
        '
        'lblUserID
        '
        Me.lblUserID.AutoSize = True
        Me.lblUserID.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUserID.Location = New System.Drawing.Point(261, 33)
        Me.lblUserID.Name = "lblUserID"
        Me.extBase.SetRequired(Me.lblUserID, False)
        Me.lblUserID.Size = New System.Drawing.Size(47, 13)
        Me.lblUserID.TabIndex = 18
        Me.lblUserID.Text = "User ID:"
        '
        'lblClinic
        '
        Me.lblClinic.Location = New System.Drawing.Point(433, 106)
        Me.lblClinic.Name = "lblClinic"
        Me.extBase.SetRequired(Me.lblClinic, False)
        Me.lblClinic.Size = New System.Drawing.Size(31, 13)
        Me.lblClinic.TabIndex = 3
        Me.lblClinic.Text = "Clinic"
        Me.lblClinic.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLocalAgency
        '
        Me.lblLocalAgency.Location = New System.Drawing.Point(394, 77)
        Me.lblLocalAgency.Name = "lblLocalAgency"
        Me.extBase.SetRequired(Me.lblLocalAgency, False)
        Me.lblLocalAgency.Size = New System.Drawing.Size(70, 13)
        Me.lblLocalAgency.TabIndex = 4
        Me.lblLocalAgency.Text = "Local Agency"
        Me.lblLocalAgency.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboLocalAgency
        '
        Me.cboLocalAgency.AllowNull = False
        Me.cboLocalAgency.DataBindings.Add(New TALMEBEX.Infrastructure.Control.WicBinding("SelectedValue", Me.bsLocalAgencies, "Name", True))
        Me.cboLocalAgency.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLocalAgency.FormattingEnabled = True
        Me.cboLocalAgency.Location = New System.Drawing.Point(466, 74)
        Me.cboLocalAgency.MyActiveList = Nothing
        Me.cboLocalAgency.MyList = Nothing
        Me.cboLocalAgency.Name = "cboLocalAgency"
        Me.cboLocalAgency.ReadOnly = False
        Me.cboLocalAgency.Size = New System.Drawing.Size(276, 21)
        Me.cboLocalAgency.TabIndex = 1
        Me.cboLocalAgency.Type = TALMEBEX.Infrastructure.Control.AcceptedType.NoValue
        '
        'bsLocalAgencies
        '
        Me.bsLocalAgencies.DataMember = "cLocalAgencyList"
        Me.bsLocalAgencies.DataSource = GetType(TALMEBEX.LAClinicCountiesController.Interface.BusinessEntities.cLocalAgenciesEntity)
        '
        'bsUserCliniPermissions
        '
        Me.bsUserCliniPermissions.DataMember = "cStaffPersonList"
        Me.bsUserCliniPermissions.DataSource = GetType(TALMEBEX.SystemWide.SearchUsers.Interface.BusinessEntities.cUserDatasetEntity)
        '
        'cboClinic
        '
        Me.cboClinic.AllowNull = False
        Me.cboClinic.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboClinic.FormattingEnabled = True
        Me.cboClinic.Location = New System.Drawing.Point(466, 101)
        Me.cboClinic.MyActiveList = Nothing
        Me.cboClinic.MyList = Nothing
        Me.cboClinic.Name = "cboClinic"
        Me.cboClinic.ReadOnly = False
        Me.cboClinic.Size = New System.Drawing.Size(276, 21)
        Me.cboClinic.TabIndex = 2
        Me.cboClinic.Type = TALMEBEX.Infrastructure.Control.AcceptedType.NoValue
        '
        'chklstAssignedRoles
        '
        Me.chklstAssignedRoles.CheckedMember = Nothing
        Me.chklstAssignedRoles.CheckOnClick = True
        Me.chklstAssignedRoles.DisplayMember = Nothing
        Me.chklstAssignedRoles.DisplayMemberOnSelected = Nothing
        Me.chklstAssignedRoles.FormattingEnabled = True
        Me.chklstAssignedRoles.Location = New System.Drawing.Point(264, 186)
        Me.chklstAssignedRoles.Name = "chklstAssignedRoles"
        Me.chklstAssignedRoles.ReadOnly = False
        Me.chklstAssignedRoles.Size = New System.Drawing.Size(299, 259)
        Me.chklstAssignedRoles.TabIndex = 4
        Me.chklstAssignedRoles.ValueMember = Nothing
        Me.chklstAssignedRoles.ValueMemberOnSelected = Nothing
        '
        'btnPrintUserPermissions
        '
        Me.btnPrintUserPermissions.Location = New System.Drawing.Point(21, 160)
        Me.btnPrintUserPermissions.Name = "btnPrintUserPermissions"
        Me.btnPrintUserPermissions.Size = New System.Drawing.Size(125, 23)
        Me.btnPrintUserPermissions.TabIndex = 3
        Me.btnPrintUserPermissions.Text = "&Print User Permissions"
        Me.btnPrintUserPermissions.UseVisualStyleBackColor = True
        '
        'lblAssignedRoles
        '
        Me.lblAssignedRoles.AutoSize = True
        Me.lblAssignedRoles.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAssignedRoles.Location = New System.Drawing.Point(261, 170)
        Me.lblAssignedRoles.Name = "lblAssignedRoles"
        Me.extBase.SetRequired(Me.lblAssignedRoles, False)
        Me.lblAssignedRoles.Size = New System.Drawing.Size(92, 13)
        Me.lblAssignedRoles.TabIndex = 11
        Me.lblAssignedRoles.Text = "Assigned Roles"
        '
        'lblUserIDData
        '
        Me.lblUserIDData.DataBindings.Add(New TALMEBEX.Infrastructure.Control.WicBinding("Text", Me.bsUserCliniPermissions, "UserID", True))
        Me.lblUserIDData.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUserIDData.Location = New System.Drawing.Point(305, 33)
        Me.lblUserIDData.Name = "lblUserIDData"
        Me.extBase.SetRequired(Me.lblUserIDData, False)
        Me.lblUserIDData.Size = New System.Drawing.Size(258, 21)
        Me.lblUserIDData.TabIndex = 12
        '
        'chkAssignRoles
        '
        Me.chkAssignRoles.AutoSize = True
        Me.chkAssignRoles.Location = New System.Drawing.Point(21, 73)
        Me.chkAssignRoles.Name = "chkAssignRoles"
        Me.chkAssignRoles.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkAssignRoles.Size = New System.Drawing.Size(330, 17)
        Me.chkAssignRoles.TabIndex = 0
        Me.chkAssignRoles.Text = "Assign the roles below to all assigned Local Agencies and Clinics"
        Me.chkAssignRoles.UseVisualStyleBackColor = True
        '
        'bsRoleName
        '
        Me.bsRoleName.DataMember = "cAvailableRoleList"
        Me.bsRoleName.DataSource = GetType(TALMEBEX.SystemWide.SearchUsers.Interface.BusinessEntities.cUserDatasetEntity)
        '
        'bsClinic
        '
        Me.bsClinic.DataMember = "cClinicListList"
        Me.bsClinic.DataSource = Me.bsLocalAgencies
        '
        'hpHelp
        '
        Me.hpHelp.HelpNamespace = "TALMEBEX_Help.chm"
        '
        'UserClinicPermissions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(800, 500)
        Me.Controls.Add(Me.chklstAssignedRoles)
        Me.Controls.Add(Me.chkAssignRoles)
        Me.Controls.Add(Me.lblUserIDData)
        Me.Controls.Add(Me.lblAssignedRoles)
        Me.Controls.Add(Me.btnPrintUserPermissions)
        Me.Controls.Add(Me.cboClinic)
        Me.Controls.Add(Me.cboLocalAgency)
        Me.Controls.Add(Me.lblLocalAgency)
        Me.Controls.Add(Me.lblClinic)
        Me.Controls.Add(Me.lblUserID)
        Me.HeaderText = "User Clinic Permissions"
        Me.hpHelp.SetHelpKeyword(Me, "/System_Administration_Panels/System_Wide_Panels/User_Clinic_Permissions_Panel.h" & _
                "tm")
        Me.hpHelp.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "UserClinicPermissions"
        Me.hpHelp.SetShowHelp(Me, True)
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Controls.SetChildIndex(Me.txtFocus, 0)
        Me.Controls.SetChildIndex(Me.lblUserID, 0)
        Me.Controls.SetChildIndex(Me.lblmodifiedDate, 0)
        Me.Controls.SetChildIndex(Me.lblModifiedUser, 0)
        Me.Controls.SetChildIndex(Me.lblClinic, 0)
        Me.Controls.SetChildIndex(Me.lblLocalAgency, 0)
        Me.Controls.SetChildIndex(Me.cboLocalAgency, 0)
        Me.Controls.SetChildIndex(Me.cboClinic, 0)
        Me.Controls.SetChildIndex(Me.btnPrintUserPermissions, 0)
        Me.Controls.SetChildIndex(Me.lblAssignedRoles, 0)
        Me.Controls.SetChildIndex(Me.lblUserIDData, 0)
        Me.Controls.SetChildIndex(Me.chkAssignRoles, 0)
        Me.Controls.SetChildIndex(Me.chklstAssignedRoles, 0)
        CType(Me.bsLocalAgencies, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsUserCliniPermissions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsRoleName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsClinic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents bsUserCliniPermissions As System.Windows.Forms.BindingSource
    Friend WithEvents bsLocalAgencies As System.Windows.Forms.BindingSource
    Friend WithEvents bsRoleName As System.Windows.Forms.BindingSource
    Friend WithEvents bsClinic As System.Windows.Forms.BindingSource
    Friend WithEvents hpHelp As System.Windows.Forms.HelpProvider
End Class
