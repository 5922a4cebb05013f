<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NewUserorSearchResults
    Inherits TALMEBEX.Infrastructure.Layout.BaseClass_Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.txtFirstName = New System.Windows.Forms.TextBox
        Me.bsUserProperties = New System.Windows.Forms.BindingSource(Me.components)
        Me.lblJobTitle = New System.Windows.Forms.Label
        Me.lblLastLogonDate = New System.Windows.Forms.Label
        Me.lblCurrentNumberofFailedLogonAttempts = New System.Windows.Forms.Label
        Me.lblUserID = New System.Windows.Forms.Label
        Me.lblEmailAddress = New System.Windows.Forms.Label
        Me.lblLastNameSuffix = New System.Windows.Forms.Label
        Me.lblLastName = New System.Windows.Forms.Label
        Me.lblMiddleInitial = New System.Windows.Forms.Label
        Me.lblFirstName = New System.Windows.Forms.Label
        Me.lblStaffType = New System.Windows.Forms.Label
        Me.lblStatus = New System.Windows.Forms.Label
        Me.txtUserID = New System.Windows.Forms.TextBox
        Me.txtEmailAddress = New System.Windows.Forms.TextBox
        Me.txtLastNameSuffix = New System.Windows.Forms.TextBox
        Me.txtLastName = New System.Windows.Forms.TextBox
        Me.txtMiddleInitial = New System.Windows.Forms.TextBox
        Me.txtCurrentNumberofFailedLogonAttempts = New System.Windows.Forms.TextBox
        Me.cboStaffType = New TALMEBEX.Infrastructure.Control.WICComboBox
        Me.cboJobTitle = New TALMEBEX.Infrastructure.Control.WICComboBox
        Me.cboStatus = New TALMEBEX.Infrastructure.Control.WICComboBox
        Me.chkPasswordLocked = New System.Windows.Forms.CheckBox
        Me.btnResetPassword = New System.Windows.Forms.Button
        Me.btnSendEmail = New System.Windows.Forms.Button
        Me.grpPasswordDetails = New System.Windows.Forms.GroupBox
        Me.treOrganizationClinics = New TALMEBEX.Infrastructure.Control.WICTreeView
        Me.lblastLogonDateData = New System.Windows.Forms.Label
        Me.extBase = New TALMEBEX.Infrastructure.Control.WICExtender
        Me.grpClinicAssignment = New System.Windows.Forms.GroupBox
        Me.chkSelectAll = New System.Windows.Forms.CheckBox
        Me.hpHelp = New System.Windows.Forms.HelpProvider
        CType(Me.bsUserProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpPasswordDetails.SuspendLayout()
        Me.grpClinicAssignment.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblmodifiedDate
        '
        Me.lblmodifiedDate.DataBindings.Add(New TALMEBEX.Infrastructure.Control.WicBinding("Text", Me.bsUserProperties, "LastModifiedDate", True))
        Me.extBase.SetRequired(Me.lblmodifiedDate, False)
        Me.lblmodifiedDate.Text = "                     "
        '
        'lblModifiedUser
        '
        Me.lblModifiedUser.DataBindings.Add(New TALMEBEX.Infrastructure.Control.WicBinding("Text", Me.bsUserProperties, "LastModifyUser", True))
        Me.extBase.SetRequired(Me.lblModifiedUser, False)
        Me.lblModifiedUser.Text = "                    "
        '
        'txtFocus
        '
        Me.extBase.SetCanBeNegative(Me.txtFocus, False)
        Me.extBase.SetIntegerLength(Me.txtFocus, CType(0, Byte))
        Me.extBase.SetValueType(Me.txtFocus, TALMEBEX.Infrastructure.Control.AcceptedType.TextString)
        '
        'txtFirstName
        '
        Me.extBase.SetCanBeNegative(Me.txtFirstName, False)
        Me.txtFirstName.DataBindings.Add(New TALMEBEX.Infrastructure.Control.WicBinding("Text", Me.bsUserProperties, "FirstName", True))
        Me.extBase.SetIntegerLength(Me.txtFirstName, CType(0, Byte))
        Me.txtFirstName.Location = New System.Drawing.Point(121, 35)
        Me.txtFirstName.MaxLength = 30
        Me.txtFirstName.Name = "txtFirstName"
        Me.txtFirstName.Size = New System.Drawing.Size(198, 20)
        Me.txtFirstName.TabIndex = 0
        Me.extBase.SetValueType(Me.txtFirstName, TALMEBEX.Infrastructure.Control.AcceptedType.TextString)
        '
        'bsUserProperties
        '
        Me.bsUserProperties.DataMember = "cStaffPersonList"
        Me.bsUserProperties.DataSource = GetType(TALMEBEX.SystemWide.SearchUsers.Interface.BusinessEntities.cUserDatasetEntity)
        '
        'lblJobTitle
        '
        Me.lblJobTitle.AutoSize = True
        Me.lblJobTitle.Location = New System.Drawing.Point(62, 224)
        Me.lblJobTitle.Name = "lblJobTitle"
        Me.extBase.SetRequired(Me.lblJobTitle, False)
        Me.lblJobTitle.Size = New System.Drawing.Size(47, 13)
        Me.lblJobTitle.TabIndex = 3
        Me.lblJobTitle.Text = "Job Title"
        '
        'lblLastLogonDate
        '
        Me.lblLastLogonDate.AutoSize = True
        Me.lblLastLogonDate.Location = New System.Drawing.Point(20, 291)
        Me.lblLastLogonDate.Name = "lblLastLogonDate"
        Me.extBase.SetRequired(Me.lblLastLogonDate, False)
        Me.lblLastLogonDate.Size = New System.Drawing.Size(89, 13)
        Me.lblLastLogonDate.TabIndex = 4
        Me.lblLastLogonDate.Text = "Last Logon Date:"
        '
        'lblCurrentNumberofFailedLogonAttempts
        '
        Me.lblCurrentNumberofFailedLogonAttempts.AutoSize = True
        Me.lblCurrentNumberofFailedLogonAttempts.Location = New System.Drawing.Point(16, 46)
        Me.lblCurrentNumberofFailedLogonAttempts.Name = "lblCurrentNumberofFailedLogonAttempts"
        Me.extBase.SetRequired(Me.lblCurrentNumberofFailedLogonAttempts, False)
        Me.lblCurrentNumberofFailedLogonAttempts.Size = New System.Drawing.Size(182, 13)
        Me.lblCurrentNumberofFailedLogonAttempts.TabIndex = 5
        Me.lblCurrentNumberofFailedLogonAttempts.Text = "Current # of Failed Logon Attempts:"
        '
        'lblUserID
        '
        Me.lblUserID.AutoSize = True
        Me.lblUserID.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblUserID.Location = New System.Drawing.Point(60, 165)
        Me.lblUserID.Name = "lblUserID"
        Me.extBase.SetRequired(Me.lblUserID, False)
        Me.lblUserID.Size = New System.Drawing.Size(43, 13)
        Me.lblUserID.TabIndex = 6
        Me.lblUserID.Text = "User ID"
        '
        'lblEmailAddress
        '
        Me.lblEmailAddress.AutoSize = True
        Me.lblEmailAddress.Location = New System.Drawing.Point(36, 137)
        Me.lblEmailAddress.Name = "lblEmailAddress"
        Me.extBase.SetRequired(Me.lblEmailAddress, False)
        Me.lblEmailAddress.Size = New System.Drawing.Size(73, 13)
        Me.lblEmailAddress.TabIndex = 7
        Me.lblEmailAddress.Text = "Email Address"
        '
        'lblLastNameSuffix
        '
        Me.lblLastNameSuffix.AutoSize = True
        Me.lblLastNameSuffix.Location = New System.Drawing.Point(21, 111)
        Me.lblLastNameSuffix.Name = "lblLastNameSuffix"
        Me.extBase.SetRequired(Me.lblLastNameSuffix, False)
        Me.lblLastNameSuffix.Size = New System.Drawing.Size(88, 13)
        Me.lblLastNameSuffix.TabIndex = 8
        Me.lblLastNameSuffix.Text = "Last Name Suffix"
        '
        'lblLastName
        '
        Me.lblLastName.AutoSize = True
        Me.lblLastName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLastName.Location = New System.Drawing.Point(46, 85)
        Me.lblLastName.Name = "lblLastName"
        Me.extBase.SetRequired(Me.lblLastName, False)
        Me.lblLastName.Size = New System.Drawing.Size(57, 13)
        Me.lblLastName.TabIndex = 9
        Me.lblLastName.Text = "Last Name"
        '
        'lblMiddleInitial
        '
        Me.lblMiddleInitial.AutoSize = True
        Me.lblMiddleInitial.Location = New System.Drawing.Point(43, 60)
        Me.lblMiddleInitial.Name = "lblMiddleInitial"
        Me.extBase.SetRequired(Me.lblMiddleInitial, False)
        Me.lblMiddleInitial.Size = New System.Drawing.Size(66, 13)
        Me.lblMiddleInitial.TabIndex = 10
        Me.lblMiddleInitial.Text = "Middle Initial"
        '
        'lblFirstName
        '
        Me.lblFirstName.AutoSize = True
        Me.lblFirstName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFirstName.Location = New System.Drawing.Point(45, 35)
        Me.lblFirstName.Name = "lblFirstName"
        Me.extBase.SetRequired(Me.lblFirstName, False)
        Me.lblFirstName.Size = New System.Drawing.Size(58, 13)
        Me.lblFirstName.TabIndex = 11
        Me.lblFirstName.Text = "First Name"
        '
        'lblStaffType
        '
        Me.lblStaffType.AutoSize = True
        Me.lblStaffType.Location = New System.Drawing.Point(51, 253)
        Me.lblStaffType.Name = "lblStaffType"
        Me.extBase.SetRequired(Me.lblStaffType, False)
        Me.lblStaffType.Size = New System.Drawing.Size(58, 13)
        Me.lblStaffType.TabIndex = 12
        Me.lblStaffType.Text = "Staff Type"
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStatus.Location = New System.Drawing.Point(65, 194)
        Me.lblStatus.Name = "lblStatus"
        Me.extBase.SetRequired(Me.lblStatus, False)
        Me.lblStatus.Size = New System.Drawing.Size(38, 13)
        Me.lblStatus.TabIndex = 13
        Me.lblStatus.Text = "Status"
        '
        'txtUserID
        '
        Me.extBase.SetCanBeNegative(Me.txtUserID, False)
        Me.txtUserID.DataBindings.Add(New TALMEBEX.Infrastructure.Control.WicBinding("Text", Me.bsUserProperties, "UserID", True))
        Me.extBase.SetIntegerLength(Me.txtUserID, CType(0, Byte))
        Me.txtUserID.Location = New System.Drawing.Point(121, 168)
        Me.txtUserID.MaxLength = 60
        Me.txtUserID.Name = "txtUserID"
        Me.txtUserID.Size = New System.Drawing.Size(267, 20)
        Me.txtUserID.TabIndex = 6
        Me.extBase.SetValueType(Me.txtUserID, TALMEBEX.Infrastructure.Control.AcceptedType.TextString)
        '
        'txtEmailAddress
        '
        Me.extBase.SetCanBeNegative(Me.txtEmailAddress, False)
        Me.txtEmailAddress.DataBindings.Add(New TALMEBEX.Infrastructure.Control.WicBinding("Text", Me.bsUserProperties, "EmailAddress", True))
        Me.extBase.SetIntegerLength(Me.txtEmailAddress, CType(0, Byte))
        Me.txtEmailAddress.Location = New System.Drawing.Point(121, 137)
        Me.txtEmailAddress.MaxLength = 50
        Me.txtEmailAddress.Name = "txtEmailAddress"
        Me.txtEmailAddress.Size = New System.Drawing.Size(267, 20)
        Me.txtEmailAddress.TabIndex = 5
        Me.extBase.SetValueType(Me.txtEmailAddress, TALMEBEX.Infrastructure.Control.AcceptedType.TextString)
        '
        'txtLastNameSuffix
        '
        Me.extBase.SetCanBeNegative(Me.txtLastNameSuffix, False)
        Me.txtLastNameSuffix.DataBindings.Add(New TALMEBEX.Infrastructure.Control.WicBinding("Text", Me.bsUserProperties, "LastNameSuffix", True))
        Me.extBase.SetIntegerLength(Me.txtLastNameSuffix, CType(0, Byte))
        Me.txtLastNameSuffix.Location = New System.Drawing.Point(121, 111)
        Me.txtLastNameSuffix.MaxLength = 4
        Me.txtLastNameSuffix.Name = "txtLastNameSuffix"
        Me.txtLastNameSuffix.Size = New System.Drawing.Size(53, 20)
        Me.txtLastNameSuffix.TabIndex = 4
        Me.extBase.SetValueType(Me.txtLastNameSuffix, TALMEBEX.Infrastructure.Control.AcceptedType.TextString)
        '
        'txtLastName
        '
        Me.extBase.SetCanBeNegative(Me.txtLastName, False)
        Me.txtLastName.DataBindings.Add(New TALMEBEX.Infrastructure.Control.WicBinding("Text", Me.bsUserProperties, "LastName", True))
        Me.extBase.SetIntegerLength(Me.txtLastName, CType(0, Byte))
        Me.txtLastName.Location = New System.Drawing.Point(121, 85)
        Me.txtLastName.MaxLength = 30
        Me.txtLastName.Name = "txtLastName"
        Me.txtLastName.Size = New System.Drawing.Size(198, 20)
        Me.txtLastName.TabIndex = 3
        Me.extBase.SetValueType(Me.txtLastName, TALMEBEX.Infrastructure.Control.AcceptedType.TextString)
        '
        'txtMiddleInitial
        '
        Me.extBase.SetCanBeNegative(Me.txtMiddleInitial, False)
        Me.txtMiddleInitial.DataBindings.Add(New TALMEBEX.Infrastructure.Control.WicBinding("Text", Me.bsUserProperties, "MiddleInitial", True))
        Me.extBase.SetIntegerLength(Me.txtMiddleInitial, CType(0, Byte))
        Me.txtMiddleInitial.Location = New System.Drawing.Point(121, 60)
        Me.txtMiddleInitial.MaxLength = 1
        Me.txtMiddleInitial.Name = "txtMiddleInitial"
        Me.txtMiddleInitial.Size = New System.Drawing.Size(23, 20)
        Me.txtMiddleInitial.TabIndex = 2
        Me.extBase.SetValueType(Me.txtMiddleInitial, TALMEBEX.Infrastructure.Control.AcceptedType.TextLetter)
        '
        'txtCurrentNumberofFailedLogonAttempts
        '
        Me.extBase.SetCanBeNegative(Me.txtCurrentNumberofFailedLogonAttempts, False)
        Me.txtCurrentNumberofFailedLogonAttempts.DataBindings.Add(New TALMEBEX.Infrastructure.Control.WicBinding("Text", Me.bsUserProperties, "LogonAttemptsNr", True))
        Me.extBase.SetIntegerLength(Me.txtCurrentNumberofFailedLogonAttempts, CType(0, Byte))
        Me.txtCurrentNumberofFailedLogonAttempts.Location = New System.Drawing.Point(200, 46)
        Me.txtCurrentNumberofFailedLogonAttempts.MaxLength = 1
        Me.txtCurrentNumberofFailedLogonAttempts.Name = "txtCurrentNumberofFailedLogonAttempts"
        Me.txtCurrentNumberofFailedLogonAttempts.ReadOnly = True
        Me.txtCurrentNumberofFailedLogonAttempts.Size = New System.Drawing.Size(22, 20)
        Me.txtCurrentNumberofFailedLogonAttempts.TabIndex = 0
        Me.txtCurrentNumberofFailedLogonAttempts.TabStop = False
        Me.extBase.SetValueType(Me.txtCurrentNumberofFailedLogonAttempts, TALMEBEX.Infrastructure.Control.AcceptedType.TextNumeric)
        '
        'cboStaffType
        '
        Me.cboStaffType.AllowNull = False
        Me.cboStaffType.DataBindings.Add(New TALMEBEX.Infrastructure.Control.WicBinding("SelectedValue", Me.bsUserProperties, "StaffTypeCd", True))
        Me.cboStaffType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStaffType.FormattingEnabled = True
        Me.cboStaffType.Location = New System.Drawing.Point(121, 253)
        Me.cboStaffType.MyActiveList = Nothing
        Me.cboStaffType.MyList = Nothing
        Me.cboStaffType.Name = "cboStaffType"
        Me.cboStaffType.ReadOnly = False
        Me.cboStaffType.Size = New System.Drawing.Size(198, 21)
        Me.cboStaffType.TabIndex = 9
        Me.cboStaffType.Type = TALMEBEX.Infrastructure.Control.AcceptedType.TextString
        '
        'cboJobTitle
        '
        Me.cboJobTitle.AllowNull = False
        Me.cboJobTitle.DataBindings.Add(New TALMEBEX.Infrastructure.Control.WicBinding("SelectedValue", Me.bsUserProperties, "JobTitleCd", True))
        Me.cboJobTitle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboJobTitle.FormattingEnabled = True
        Me.cboJobTitle.Location = New System.Drawing.Point(121, 224)
        Me.cboJobTitle.MyActiveList = Nothing
        Me.cboJobTitle.MyList = Nothing
        Me.cboJobTitle.Name = "cboJobTitle"
        Me.cboJobTitle.ReadOnly = False
        Me.cboJobTitle.Size = New System.Drawing.Size(198, 21)
        Me.cboJobTitle.TabIndex = 8
        Me.cboJobTitle.Type = TALMEBEX.Infrastructure.Control.AcceptedType.TextString
        '
        'cboStatus
        '
        Me.cboStatus.AllowNull = False
        Me.cboStatus.DataBindings.Add(New TALMEBEX.Infrastructure.Control.WicBinding("SelectedValue", Me.bsUserProperties, "UserStatus", True))
        Me.cboStatus.DataBindings.Add(New TALMEBEX.Infrastructure.Control.WicBinding("Text", Me.bsUserProperties, "UserStatus", True))
        Me.cboStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStatus.FormattingEnabled = True
        Me.cboStatus.Location = New System.Drawing.Point(121, 194)
        Me.cboStatus.MyActiveList = Nothing
        Me.cboStatus.MyList = Nothing
        Me.cboStatus.Name = "cboStatus"
        Me.cboStatus.ReadOnly = False
        Me.cboStatus.Size = New System.Drawing.Size(121, 21)
        Me.cboStatus.TabIndex = 7
        Me.cboStatus.Type = TALMEBEX.Infrastructure.Control.AcceptedType.TextString
        '
        'chkPasswordLocked
        '
        Me.chkPasswordLocked.AutoSize = True
        Me.chkPasswordLocked.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkPasswordLocked.DataBindings.Add(New TALMEBEX.Infrastructure.Control.WicBinding("Checked", Me.bsUserProperties, "PWLockedIn", True))
        Me.chkPasswordLocked.Location = New System.Drawing.Point(106, 25)
        Me.chkPasswordLocked.Name = "chkPasswordLocked"
        Me.chkPasswordLocked.Size = New System.Drawing.Size(108, 17)
        Me.chkPasswordLocked.TabIndex = 10
        Me.chkPasswordLocked.Text = "Password Locked"
        Me.chkPasswordLocked.UseVisualStyleBackColor = True
        '
        'btnResetPassword
        '
        Me.btnResetPassword.Location = New System.Drawing.Point(255, 25)
        Me.btnResetPassword.Name = "btnResetPassword"
        Me.btnResetPassword.Size = New System.Drawing.Size(105, 23)
        Me.btnResetPassword.TabIndex = 12
        Me.btnResetPassword.Text = "Reset Pass&word"
        Me.btnResetPassword.UseVisualStyleBackColor = True
        '
        'btnSendEmail
        '
        Me.btnSendEmail.Location = New System.Drawing.Point(265, 426)
        Me.btnSendEmail.Name = "btnSendEmail"
        Me.btnSendEmail.Size = New System.Drawing.Size(75, 23)
        Me.btnSendEmail.TabIndex = 13
        Me.btnSendEmail.Text = "Send E&mail"
        Me.btnSendEmail.UseVisualStyleBackColor = True
        '
        'grpPasswordDetails
        '
        Me.grpPasswordDetails.Controls.Add(Me.chkPasswordLocked)
        Me.grpPasswordDetails.Controls.Add(Me.btnResetPassword)
        Me.grpPasswordDetails.Controls.Add(Me.lblCurrentNumberofFailedLogonAttempts)
        Me.grpPasswordDetails.Controls.Add(Me.txtCurrentNumberofFailedLogonAttempts)
        Me.grpPasswordDetails.Location = New System.Drawing.Point(10, 332)
        Me.grpPasswordDetails.Name = "grpPasswordDetails"
        Me.grpPasswordDetails.Size = New System.Drawing.Size(380, 78)
        Me.grpPasswordDetails.TabIndex = 11
        Me.grpPasswordDetails.TabStop = False
        Me.grpPasswordDetails.Text = "Password Details"
        '
        'treOrganizationClinics
        '
        Me.treOrganizationClinics.DataMember = ""
        Me.treOrganizationClinics.DataSource = Nothing
        Me.treOrganizationClinics.DisplayMember = ""
        Me.treOrganizationClinics.Location = New System.Drawing.Point(3, 16)
        Me.treOrganizationClinics.Name = "treOrganizationClinics"
        Me.treOrganizationClinics.ReadOnly = False
        Me.treOrganizationClinics.Size = New System.Drawing.Size(376, 367)
        Me.treOrganizationClinics.TabIndex = 14
        Me.treOrganizationClinics.ValueMember = ""
        '
        'lblastLogonDateData
        '
        Me.lblastLogonDateData.AutoSize = True
        Me.lblastLogonDateData.DataBindings.Add(New TALMEBEX.Infrastructure.Control.WicBinding("Text", Me.bsUserProperties, "LastLogonDate", True))
        Me.lblastLogonDateData.Location = New System.Drawing.Point(118, 291)
        Me.lblastLogonDateData.Name = "lblastLogonDateData"
        Me.extBase.SetRequired(Me.lblastLogonDateData, False)
        Me.lblastLogonDateData.Size = New System.Drawing.Size(0, 13)
        Me.lblastLogonDateData.TabIndex = 30
        '
        'grpClinicAssignment
        '
        Me.grpClinicAssignment.Controls.Add(Me.treOrganizationClinics)
        Me.grpClinicAssignment.Location = New System.Drawing.Point(396, 60)
        Me.grpClinicAssignment.Name = "grpClinicAssignment"
        Me.grpClinicAssignment.Size = New System.Drawing.Size(382, 389)
        Me.grpClinicAssignment.TabIndex = 26
        Me.grpClinicAssignment.TabStop = False
        Me.grpClinicAssignment.Text = "Clinic Assignment"
        '
        'chkSelectAll
        '
        Me.chkSelectAll.AutoSize = True
        Me.chkSelectAll.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkSelectAll.Location = New System.Drawing.Point(399, 38)
        Me.chkSelectAll.Name = "chkSelectAll"
        Me.chkSelectAll.Size = New System.Drawing.Size(142, 17)
        Me.chkSelectAll.TabIndex = 22
        Me.chkSelectAll.Text = "Select All Local Agencies"
        Me.chkSelectAll.UseVisualStyleBackColor = True
        '
        'hpHelp
        '
        Me.hpHelp.HelpNamespace = "TALMEBEX_Help.chm"
        '
        'NewUserorSearchResults
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScrollMargin = New System.Drawing.Size(0, 15)
        Me.Controls.Add(Me.grpClinicAssignment)
        Me.Controls.Add(Me.lblastLogonDateData)
        Me.Controls.Add(Me.chkSelectAll)
        Me.Controls.Add(Me.grpPasswordDetails)
        Me.Controls.Add(Me.cboStatus)
        Me.Controls.Add(Me.cboJobTitle)
        Me.Controls.Add(Me.cboStaffType)
        Me.Controls.Add(Me.btnSendEmail)
        Me.Controls.Add(Me.txtMiddleInitial)
        Me.Controls.Add(Me.txtLastName)
        Me.Controls.Add(Me.txtLastNameSuffix)
        Me.Controls.Add(Me.txtEmailAddress)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.lblStaffType)
        Me.Controls.Add(Me.lblFirstName)
        Me.Controls.Add(Me.lblMiddleInitial)
        Me.Controls.Add(Me.txtUserID)
        Me.Controls.Add(Me.lblLastName)
        Me.Controls.Add(Me.lblLastNameSuffix)
        Me.Controls.Add(Me.lblEmailAddress)
        Me.Controls.Add(Me.lblUserID)
        Me.Controls.Add(Me.lblLastLogonDate)
        Me.Controls.Add(Me.lblJobTitle)
        Me.Controls.Add(Me.txtFirstName)
        Me.hpHelp.SetHelpKeyword(Me, "/System_Administration_Panels/System_Wide_Panels/New_User_Panel.htm")
        Me.hpHelp.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "NewUserorSearchResults"
        Me.hpHelp.SetShowHelp(Me, True)
        Me.Controls.SetChildIndex(Me.txtFocus, 0)
        Me.Controls.SetChildIndex(Me.txtFirstName, 0)
        Me.Controls.SetChildIndex(Me.lblJobTitle, 0)
        Me.Controls.SetChildIndex(Me.lblLastLogonDate, 0)
        Me.Controls.SetChildIndex(Me.lblUserID, 0)
        Me.Controls.SetChildIndex(Me.lblEmailAddress, 0)
        Me.Controls.SetChildIndex(Me.lblLastNameSuffix, 0)
        Me.Controls.SetChildIndex(Me.lblLastName, 0)
        Me.Controls.SetChildIndex(Me.txtUserID, 0)
        Me.Controls.SetChildIndex(Me.lblMiddleInitial, 0)
        Me.Controls.SetChildIndex(Me.lblFirstName, 0)
        Me.Controls.SetChildIndex(Me.lblStaffType, 0)
        Me.Controls.SetChildIndex(Me.lblStatus, 0)
        Me.Controls.SetChildIndex(Me.txtEmailAddress, 0)
        Me.Controls.SetChildIndex(Me.txtLastNameSuffix, 0)
        Me.Controls.SetChildIndex(Me.txtLastName, 0)
        Me.Controls.SetChildIndex(Me.txtMiddleInitial, 0)
        Me.Controls.SetChildIndex(Me.btnSendEmail, 0)
        Me.Controls.SetChildIndex(Me.cboStaffType, 0)
        Me.Controls.SetChildIndex(Me.cboJobTitle, 0)
        Me.Controls.SetChildIndex(Me.cboStatus, 0)
        Me.Controls.SetChildIndex(Me.grpPasswordDetails, 0)
        Me.Controls.SetChildIndex(Me.chkSelectAll, 0)
        Me.Controls.SetChildIndex(Me.lblastLogonDateData, 0)
        Me.Controls.SetChildIndex(Me.lblModifiedUser, 0)
        Me.Controls.SetChildIndex(Me.grpClinicAssignment, 0)
        Me.Controls.SetChildIndex(Me.lblmodifiedDate, 0)
        CType(Me.bsUserProperties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpPasswordDetails.ResumeLayout(False)
        Me.grpPasswordDetails.PerformLayout()
        Me.grpClinicAssignment.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtFirstName As System.Windows.Forms.TextBox
    Friend WithEvents lblJobTitle As System.Windows.Forms.Label
    Friend WithEvents lblLastLogonDate As System.Windows.Forms.Label
    Friend WithEvents lblCurrentNumberofFailedLogonAttempts As System.Windows.Forms.Label
    Friend WithEvents lblUserID As System.Windows.Forms.Label
    Friend WithEvents lblEmailAddress As System.Windows.Forms.Label
    Friend WithEvents lblLastNameSuffix As System.Windows.Forms.Label
    Friend WithEvents lblLastName As System.Windows.Forms.Label
    Friend WithEvents lblMiddleInitial As System.Windows.Forms.Label
    Friend WithEvents lblFirstName As System.Windows.Forms.Label
    Friend WithEvents lblStaffType As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents txtUserID As System.Windows.Forms.TextBox
    Friend WithEvents txtEmailAddress As System.Windows.Forms.TextBox
    Friend WithEvents txtLastNameSuffix As System.Windows.Forms.TextBox
    Friend WithEvents txtLastName As System.Windows.Forms.TextBox
    Friend WithEvents txtMiddleInitial As System.Windows.Forms.TextBox
    Friend WithEvents txtCurrentNumberofFailedLogonAttempts As System.Windows.Forms.TextBox
    Friend WithEvents cboStaffType As TALMEBEX.Infrastructure.Control.WICComboBox
    Friend WithEvents cboJobTitle As TALMEBEX.Infrastructure.Control.WICComboBox
    Friend WithEvents cboStatus As TALMEBEX.Infrastructure.Control.WICComboBox
    Friend WithEvents chkPasswordLocked As System.Windows.Forms.CheckBox
    Friend WithEvents btnResetPassword As System.Windows.Forms.Button
    Friend WithEvents btnSendEmail As System.Windows.Forms.Button
    Friend WithEvents grpPasswordDetails As System.Windows.Forms.GroupBox
    Friend WithEvents lblastLogonDateData As System.Windows.Forms.Label
    Friend WithEvents extBase As TALMEBEX.Infrastructure.Control.WICExtender
    Friend WithEvents bsUserProperties As System.Windows.Forms.BindingSource
    Friend WithEvents treOrganizationClinics As TALMEBEX.Infrastructure.Control.WICTreeView
    Friend WithEvents grpClinicAssignment As System.Windows.Forms.GroupBox
    Friend WithEvents chkSelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents hpHelp As System.Windows.Forms.HelpProvider

End Class
