Namespace TALMEBEX.Infrastructure.Layout
    ''' <summary>
    ''' The base of the module's views: a header, a focus sink, and the last-modified date and user
    ''' at the bottom.
    ''' </summary>
    Public Class BaseClass_Form
        Inherits Form

        Protected _canEdit As Boolean = True
        Private _headerText As String

        Protected Friend WithEvents txtFocus As TextBox
        Protected Friend WithEvents lblmodifiedDate As Label
        Protected Friend WithEvents lblModifiedUser As Label

        Public Sub New()
            ' The labels sit at the bottom of this size; a view whose designer sets none keeps it.
            ClientSize = New Size(800, 500)
            txtFocus = New TextBox With {.Name = "txtFocus", .Location = New Point(0, 0), .Size = New Size(1, 1), .TabStop = False}
            lblmodifiedDate = New Label With {.Name = "lblmodifiedDate", .AutoSize = True, .Anchor = AnchorStyles.Bottom Or AnchorStyles.Left, .Location = New Point(10, 478)}
            lblModifiedUser = New Label With {.Name = "lblModifiedUser", .AutoSize = True, .Anchor = AnchorStyles.Bottom Or AnchorStyles.Left, .Location = New Point(200, 478)}
            Controls.Add(txtFocus)
            Controls.Add(lblmodifiedDate)
            Controls.Add(lblModifiedUser)
            FormBorderStyle = FormBorderStyle.None
        End Sub

        ''' <summary>The title the host shows above the view.</summary>
        Public Property HeaderText As String
            Get
                Return _headerText
            End Get
            Set(value As String)
                _headerText = value
                Text = value
            End Set
        End Property

        Protected Overridable Sub MakeReadOnly(value As Boolean)
        End Sub
    End Class
End Namespace
