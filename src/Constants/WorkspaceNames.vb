Imports TALMEBEX.Infrastructure.Interface.Constants

Namespace Constants
	''' <summary>
	''' The namespace for the workspace names.
	''' </summary>
	Public Class WorkspaceNames
		Inherits TALMEBEX.Infrastructure.Interface.Constants.WorkspaceNames
	End Class
End Namespace
