Namespace Constants
	''' <summary>
	''' Re-exposes the base event topic name constants here, adding no members.
	''' </summary>
	Public Class EventTopicNames
		Inherits TALMEBEX.Infrastructure.Interface.Constants.EventTopicNames
	End Class
End Namespace
