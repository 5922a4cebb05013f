Namespace Constants
	''' <summary>
	''' Re-exposes the base command name constants here, adding no members.
	''' </summary>
	Public Class CommandNames
		Inherits TALMEBEX.Infrastructure.Interface.Constants.CommandNames
	End Class
End Namespace
