''' <summary>
''' Requires implementers to supply the parameterless BindData and setFocus subs, neither returning
''' a value.
''' </summary>
Public Interface ISearchUsers

    Sub BindData()
    Sub setFocus()
End Interface
