Namespace TALMEBEX.Infrastructure.Interface.BusinessEntities
    ''' <summary>A bindable list of client entities.</summary>
    Public Class ClientList(Of T)
        Inherits BindingList(Of T)

        Public Sub New()
        End Sub

        ''' <summary>Nothing gives an empty list.</summary>
        Public Sub New(items As IEnumerable(Of T))
            If items IsNot Nothing Then
                For Each item As T In items
                    Add(item)
                Next
            End If
        End Sub

        ''' <summary>
        ''' A change to a property of an item, made through its property descriptor as bound
        ''' controls make it, is told as ItemChanged.
        ''' </summary>
        Protected Overrides Sub InsertItem(index As Integer, item As T)
            MyBase.InsertItem(index, item)
            Watch(item, True)
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As T)
            Watch(Me(index), False)
            MyBase.SetItem(index, item)
            Watch(item, True)
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Watch(Me(index), False)
            MyBase.RemoveItem(index)
        End Sub

        Protected Overrides Sub ClearItems()
            For Each item As T In Me
                Watch(item, False)
            Next
            MyBase.ClearItems()
        End Sub

        Private Sub Watch(item As T, watching As Boolean)
            If item Is Nothing Then Return
            For Each prop As PropertyDescriptor In TypeDescriptor.GetProperties(item)
                If watching Then prop.AddValueChanged(item, AddressOf ItemValueChanged) Else prop.RemoveValueChanged(item, AddressOf ItemValueChanged)
            Next
        End Sub

        Private Sub ItemValueChanged(sender As Object, e As System.EventArgs)
            Dim index As Integer = IndexOf(CType(sender, T))
            If index >= 0 AndAlso RaiseListChangedEvents Then OnListChanged(New ListChangedEventArgs(ListChangedType.ItemChanged, index))
        End Sub

        Public Function ToArray() As T()
            Return Enumerable.ToArray(Me)
        End Function

        ''' <summary>Sorts the list in place by the named property; the sort is stable and Nothing comes first.</summary>
        Public Sub SortList(propertyName As String, direction As ListSortDirection)
            Dim prop As PropertyDescriptor = TypeDescriptor.GetProperties(GetType(T)).Find(propertyName, True)
            Dim sorted As List(Of T)
            If direction = ListSortDirection.Ascending Then
                sorted = Me.OrderBy(Function(item) prop.GetValue(item), Comparer(Of Object).Default).ToList()
            Else
                sorted = Me.OrderByDescending(Function(item) prop.GetValue(item), Comparer(Of Object).Default).ToList()
            End If
            Dim raise As Boolean = RaiseListChangedEvents
            RaiseListChangedEvents = False
            For index As Integer = 0 To sorted.Count - 1
                Items(index) = sorted(index)
            Next
            RaiseListChangedEvents = raise
            ResetBindings()
        End Sub

        ''' <summary>
        ''' Sets found to the first item whose named properties equal the criteria's values; found
        ''' stays as it was when none does.
        ''' </summary>
        Public Sub FindFirstInTheList(criteria As Hashtable, ByRef found As T)
            For Each item As T In Me
                Dim itemProperties As PropertyDescriptorCollection = TypeDescriptor.GetProperties(item)
                If criteria.Keys.Cast(Of String)().All(Function(name) Object.Equals(itemProperties(name).GetValue(item), criteria(name))) Then
                    found = item
                    Return
                End If
            Next
        End Sub
    End Class

    ''' <summary>
    ''' The base of the client entities. OriginalValues holds the values as loaded; an entity is
    ''' changed when a property differs from its loaded value.
    ''' </summary>
    Public MustInherit Class BaseEntity
        Public Property isNew As Boolean

        Public ReadOnly Property OriginalValues As New Dictionary(Of String, Object)

        Public ReadOnly Property isChanged As Boolean
            Get
                For Each original As KeyValuePair(Of String, Object) In OriginalValues
                    Dim current As Object = TypeDescriptor.GetProperties(Me)(original.Key).GetValue(Me)
                    If TypeOf current Is String OrElse TypeOf original.Value Is String Then
                        ' A box left blank and a value never set are the same.
                        If String.IsNullOrEmpty(CStr(current)) AndAlso String.IsNullOrEmpty(CStr(original.Value)) Then Continue For
                    End If
                    If Not Object.Equals(current, original.Value) Then Return True
                Next
                Return False
            End Get
        End Property
    End Class

    Public Class cUserApplicationSettings
    End Class
End Namespace
