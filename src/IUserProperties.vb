Imports TALMEBEX.Infrastructure.Layout

''' <summary>
''' Members that code driving a User Properties view calls on it. currentEntity can only be read, so
''' callers change that entity rather than replace it.
''' </summary>
Public Interface IUserProperties

    Sub BindData()

    Sub MakeReadOnly(ByVal value As Boolean)
    Sub setFocus()
    ''' <summary>
    ''' The staff person shown.
    ''' </summary>
    ReadOnly Property currentEntity() As [Interface].BusinessEntities.cStaffPerson

    Sub userDeactivate()
    Sub removeItem()
    Sub SetCursor(ByVal theCursor As System.Windows.Forms.Cursor)
    Sub PrepareToClose()


End Interface
