Namespace Constants
    ''' <summary>
    ''' Lookup key strings; changing one changes which stored entry any lookup by it finds, and the
    ''' third contains a space.
    ''' </summary>
    Public Class WorkItemStateNames
        Public Const User_DatasetEntity As String = "UserDatasetEntity"
        Public Const User_LAID As String = "LAID"
        Public Const User_ClnID As String = "Clinic ID"
    End Class
End Namespace
