Imports TALMEBEX.Infrastructure.Interface.Constants

Namespace Constants
	''' <summary>
	''' Re-exposes the base UI extension site name constants here, adding no members.
	''' </summary>
	Public Class UIExtensionSiteNames
		Inherits TALMEBEX.Infrastructure.Interface.Constants.UIExtensionSiteNames
	End Class
End Namespace
