Imports TALMEBEX.Infrastructure.Layout

Public Interface IUserProperties

    Sub BindData()

    Sub MakeReadOnly(ByVal value As Boolean)
    Sub setFocus()
    ''' <summary>
    ''' Despite its name, this returns the staff person, not a message.
    ''' </summary>
    ReadOnly Property CurrentMessage() As [Interface].BusinessEntities.cStaffPerson

    Sub userDeactivate()
    Sub removeItem()
    Sub SetCursor(ByVal theCursor As System.Windows.Forms.Cursor)
    Sub PrepareToClose()


End Interface
