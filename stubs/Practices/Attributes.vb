' Stand-in for the attributes of the Composite UI Application Block and ObjectBuilder:
' written from the module's callers, they only mark what WorkItem (WorkItem.vb) builds and joins.
Namespace Microsoft.Practices.CompositeUI
    ''' <summary>Marks a constructor parameter or property that the WorkItem fills from its services.</summary>
    <AttributeUsage(AttributeTargets.Parameter Or AttributeTargets.Property)>
    Public Class ServiceDependencyAttribute
        Inherits Attribute
    End Class
End Namespace

Namespace Microsoft.Practices.CompositeUI.SmartParts
    ''' <summary>Marks a view that a workspace shows.</summary>
    <AttributeUsage(AttributeTargets.Class)>
    Public Class SmartPartAttribute
        Inherits Attribute
    End Class
End Namespace

Namespace Microsoft.Practices.ObjectBuilder
    ''' <summary>Marks a property that the WorkItem sets to a newly built object of its type.</summary>
    <AttributeUsage(AttributeTargets.Property Or AttributeTargets.Parameter)>
    Public Class CreateNewAttribute
        Inherits Attribute
    End Class
End Namespace

Namespace Microsoft.Practices.CompositeUI.EventBroker
    Public Enum PublicationScope
        [Global]
        WorkItem
        Descendants
    End Enum

    Public Enum ThreadOption
        Publisher
        Background
        UserInterface
    End Enum

    ''' <summary>Every raise of the marked event is published under the topic.</summary>
    <AttributeUsage(AttributeTargets.Event, AllowMultiple:=True)>
    Public Class EventPublicationAttribute
        Inherits Attribute
        Public ReadOnly Property Topic As String
        Public ReadOnly Property Scope As PublicationScope
        Public Sub New(topic As String, scope As PublicationScope)
            Me.Topic = topic
            Me.Scope = scope
        End Sub
    End Class

    ''' <summary>The marked public method (sender, e) receives every event published under the topic.</summary>
    <AttributeUsage(AttributeTargets.Method, AllowMultiple:=True)>
    Public Class EventSubscriptionAttribute
        Inherits Attribute
        Public ReadOnly Property Topic As String
        Public Property Thread As ThreadOption = ThreadOption.Publisher
        Public Sub New(topic As String)
            Me.Topic = topic
        End Sub
    End Class
End Namespace
