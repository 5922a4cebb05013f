' Stand-in for the Composite UI Application Block's WorkItem, its services, state, object
' builder and event broker: only the members the module, its start and the host call.
Imports System.Runtime.ExceptionServices
Imports System.Threading
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports Microsoft.Practices.ObjectBuilder

Namespace Microsoft.Practices.CompositeUI
    ''' <summary>
    ''' A container of services, state and built objects. A child WorkItem reaches its parents'
    ''' services and shares their event broker, so Global publications reach the whole tree.
    ''' </summary>
    Public Class WorkItem
        Friend ReadOnly Broker As TopicBroker
        Public ReadOnly Property Parent As WorkItem
        Public ReadOnly Property Services As ServiceCollection
        Public ReadOnly Property State As New State
        Public ReadOnly Property Items As ManagedObjectCollection

        Public Sub New()
            Me.New(Nothing)
        End Sub

        Public Sub New(parent As WorkItem)
            Me.Parent = parent
            ' A publication's scope is never read. A child shares its root's broker, so every
            ' publication reaches every subscriber in the tree, unlike CAB, where the WorkItem and
            ' Descendants scopes narrow who receives it.
            Broker = If(parent Is Nothing, New TopicBroker, parent.Broker)
            Services = New ServiceCollection(Me)
            Items = New ManagedObjectCollection(Me)
        End Sub

        Friend Shared Function Unwrap(ex As TargetInvocationException) As Exception
            ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
            Return ex
        End Function
    End Class

    Public Class ServiceCollection
        Private ReadOnly _owner As WorkItem
        Private ReadOnly _services As New Dictionary(Of Type, Object)

        Friend Sub New(owner As WorkItem)
            _owner = owner
        End Sub

        Public Sub Add(Of TService)(service As TService)
            ' A second service of the same type replaces the first in this stub, unlike CAB, which
            ' throws when the type is already registered.
            _services(GetType(TService)) = service
        End Sub

        ''' <summary>The service, or Nothing when neither this WorkItem nor a parent holds it.</summary>
        Public Function [Get](Of TService)() As TService
            Return CType([Get](GetType(TService), False), TService)
        End Function

        ''' <summary>With ensureExists, a missing service throws instead of giving Nothing.</summary>
        Public Function [Get](Of TService)(ensureExists As Boolean) As TService
            Return CType([Get](GetType(TService), ensureExists), TService)
        End Function

        Public Function [Get](serviceType As Type, ensureExists As Boolean) As Object
            If serviceType Is GetType(WorkItem) Then Return _owner
            Dim holder As WorkItem = _owner
            Dim found As Object = Nothing
            While holder IsNot Nothing
                If holder.Services._services.TryGetValue(serviceType, found) Then Return found
                holder = holder.Parent
            End While
            ' This stub throws InvalidOperationException where CAB throws its
            ' ServiceMissingException.
            If ensureExists Then Throw New InvalidOperationException("Service not found: " & serviceType.FullName)
            Return Nothing
        End Function
    End Class

    Public Class State
        Private ReadOnly _values As New Dictionary(Of String, Object)

        Default Public Property Item(key As String) As Object
            Get
                Dim value As Object = Nothing
                _values.TryGetValue(key, value)
                Return value
            End Get
            Set(value As Object)
                _values(key) = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Builds objects: constructor parameters and properties marked ServiceDependency come from
    ''' the services, properties marked CreateNew get a newly built object, and the object joins
    ''' the event broker. Removing an object takes it out of the broker.
    ''' </summary>
    Public Class ManagedObjectCollection
        Private ReadOnly _owner As WorkItem
        Private ReadOnly _items As New List(Of Object)

        Friend Sub New(owner As WorkItem)
            _owner = owner
        End Sub

        Public Function AddNew(Of T)() As T
            Return CType(AddNew(GetType(T)), T)
        End Function

        Public Function AddNew(type As Type) As Object
            Dim ctor As ConstructorInfo = type.GetConstructors().OrderByDescending(Function(c) c.GetParameters().Length).First()
            Dim args As Object() = ctor.GetParameters().Select(
                Function(p) If(p.IsDefined(GetType(CreateNewAttribute), True), AddNew(p.ParameterType), _owner.Services.Get(p.ParameterType, True))).ToArray()
            Dim item As Object
            Try
                item = ctor.Invoke(args)
            Catch ex As TargetInvocationException
                Throw WorkItem.Unwrap(ex)
            End Try
            Return Add(item)
        End Function

        ''' <summary>Injects an existing object's properties and joins it to the broker.</summary>
        Public Function Add(Of T)(item As T) As T
            _items.Add(item)
            For Each prop As PropertyInfo In item.GetType().GetProperties(BindingFlags.Public Or BindingFlags.Instance)
                Dim value As Object
                If prop.IsDefined(GetType(ServiceDependencyAttribute), True) Then
                    value = _owner.Services.Get(prop.PropertyType, True)
                ElseIf prop.IsDefined(GetType(CreateNewAttribute), True) Then
                    value = AddNew(prop.PropertyType)
                Else
                    Continue For
                End If
                Try
                    prop.SetValue(item, value)
                Catch ex As TargetInvocationException
                    Throw WorkItem.Unwrap(ex)
                End Try
            Next
            _owner.Broker.Join(item)
            Return item
        End Function

        Public Sub Remove(item As Object)
            _items.Remove(item)
            _owner.Broker.Leave(item)
        End Sub
    End Class
End Namespace

Namespace Microsoft.Practices.CompositeUI.EventBroker
    ''' <summary>Joins published events to subscribed methods by topic.</summary>
    Friend Class TopicBroker
        Private ReadOnly _subscriptions As New List(Of Subscription)
        Private ReadOnly _publications As New List(Of Publication)

        Friend Sub Join(item As Object)
            For Each ev As EventInfo In item.GetType().GetEvents(BindingFlags.Public Or BindingFlags.Instance)
                For Each attr As EventPublicationAttribute In ev.GetCustomAttributes(GetType(EventPublicationAttribute), True)
                    Dim pub As New Publication With {.Broker = Me, .Source = item, .Topic = attr.Topic, .EventInfo = ev}
                    pub.Handler = [Delegate].CreateDelegate(ev.EventHandlerType, pub, GetType(Publication).GetMethod("Fire"))
                    ev.AddEventHandler(item, pub.Handler)
                    _publications.Add(pub)
                Next
            Next
            For Each method As MethodInfo In item.GetType().GetMethods(BindingFlags.Public Or BindingFlags.Instance)
                For Each attr As EventSubscriptionAttribute In method.GetCustomAttributes(GetType(EventSubscriptionAttribute), True)
                    _subscriptions.Add(New Subscription With {.Target = item, .Method = method, .Topic = attr.Topic,
                                       .Context = If(attr.Thread = ThreadOption.UserInterface, SynchronizationContext.Current, Nothing)})
                Next
            Next
        End Sub

        Friend Sub Leave(item As Object)
            _subscriptions.RemoveAll(Function(s) s.Target Is item)
            For Each pub As Publication In _publications.Where(Function(p) p.Source Is item).ToList()
                pub.EventInfo.RemoveEventHandler(item, pub.Handler)
                _publications.Remove(pub)
            Next
        End Sub

        Friend Sub Fire(topic As String, sender As Object, e As Object)
            ' The first handler that throws stops the topic here, so later subscribers get
            ' nothing. CAB instead runs every subscriber and then throws one EventTopicException
            ' holding all the failures.
            For Each subscription As Subscription In _subscriptions.Where(Function(s) s.Topic = topic).ToList()
                ' A subscriber that left while the topic was firing (a view that closed) gets no more events.
                If _subscriptions.Contains(subscription) Then subscription.Invoke(sender, e)
            Next
        End Sub
    End Class

    Friend Class Publication
        Public Broker As TopicBroker
        Public Source As Object
        Public Topic As String
        Public EventInfo As EventInfo
        Public Handler As [Delegate]

        Public Sub Fire(sender As Object, e As Object)
            Broker.Fire(Topic, sender, e)
        End Sub
    End Class

    Friend Class Subscription
        Public Target As Object
        Public Method As MethodInfo
        Public Topic As String
        Public Context As SynchronizationContext

        Public Sub Invoke(sender As Object, e As Object)
            Dim parameters As ParameterInfo() = Method.GetParameters()
            If e IsNot Nothing AndAlso Not parameters(1).ParameterType.IsInstanceOfType(e) Then Return
            Dim run As Action = Sub()
                                    Try
                                        Method.Invoke(Target, New Object() {sender, e})
                                    Catch ex As TargetInvocationException
                                        Throw WorkItem.Unwrap(ex)
                                    End Try
                                End Sub
            ' UserInterface: the handler runs on the thread that owns the user interface.
            If Context IsNot Nothing AndAlso SynchronizationContext.Current IsNot Context Then
                Context.Send(Sub(state) run(), Nothing)
            Else
                run()
            End If
        End Sub
    End Class
End Namespace
