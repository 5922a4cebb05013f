' Requires binding, refresh, focus and close-preparation subs from each implementer, plus a
' read-only cStaffPerson property that callers cannot assign through this interface.
Imports TALMEBEX.Infrastructure.Layout

Public Interface IUserClinicPermissions
    Sub Binddata()
    Sub SetFocus()
    Sub refreshBindData()
    Sub PrepareToClose()
    ReadOnly Property currentEntity() As [Interface].BusinessEntities.cStaffPerson

End Interface
