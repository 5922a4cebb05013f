Imports TALMEBEX.Infrastructure.Interface

Namespace TALMEBEX.Infrastructure.Control
    ''' <summary>The kind of value a box accepts; the extender limits keys to it.</summary>
    Public Enum AcceptedType
        Text
        TextString
        TextLetter
        TextNumeric
        NoValue
    End Enum

    ''' <summary>Per-control input rules: required, value type, negative sign, integer length.</summary>
    Public Class WICExtender
        Inherits Component

        Private ReadOnly _types As New Dictionary(Of System.Windows.Forms.Control, AcceptedType)
        Private ReadOnly _canBeNegative As New Dictionary(Of System.Windows.Forms.Control, Boolean)
        Private ReadOnly _integerLength As New Dictionary(Of System.Windows.Forms.Control, Byte)

        ''' <summary>A required field's label is drawn bold.</summary>
        Public Sub SetRequired(control As System.Windows.Forms.Control, value As Boolean)
            If value Then control.Font = New Font(control.Font, FontStyle.Bold)
        End Sub

        Public Sub SetCanBeNegative(control As System.Windows.Forms.Control, value As Boolean)
            _canBeNegative(control) = value
        End Sub

        ''' <summary>For numeric boxes, the most digits allowed; 0 is no limit.</summary>
        Public Sub SetIntegerLength(control As System.Windows.Forms.Control, value As Byte)
            _integerLength(control) = value
        End Sub

        Public Sub SetValueType(control As System.Windows.Forms.Control, value As AcceptedType)
            If Not _types.ContainsKey(control) Then AddHandler control.KeyPress, AddressOf LimitKeys
            _types(control) = value
        End Sub

        Private Sub LimitKeys(sender As Object, e As KeyPressEventArgs)
            If Char.IsControl(e.KeyChar) Then Return
            Dim control As System.Windows.Forms.Control = CType(sender, System.Windows.Forms.Control)
            Select Case _types(control)
                Case AcceptedType.TextLetter
                    e.Handled = Not Char.IsLetter(e.KeyChar)
                Case AcceptedType.TextNumeric
                    Dim negative As Boolean = False
                    _canBeNegative.TryGetValue(control, negative)
                    Dim length As Byte = 0
                    _integerLength.TryGetValue(control, length)
                    Dim digits As Integer = control.Text.Count(Function(c) Char.IsDigit(c))
                    e.Handled = Not ((Char.IsDigit(e.KeyChar) AndAlso (length = 0 OrElse digits < length)) OrElse (negative AndAlso e.KeyChar = "-"c))
                Case AcceptedType.NoValue
                    e.Handled = True
            End Select
        End Sub

        ''' <summary>Lets go of every control it watches.</summary>
        Public Sub CleanUp()
            For Each control As System.Windows.Forms.Control In _types.Keys
                RemoveHandler control.KeyPress, AddressOf LimitKeys
            Next
            _types.Clear()
            _canBeNegative.Clear()
            _integerLength.Clear()
        End Sub
    End Class

    Public Class WicBinding
        Inherits Binding

        Public Sub New(propertyName As String, dataSource As Object, dataMember As String, formattingEnabled As Boolean)
            MyBase.New(propertyName, dataSource, dataMember, formattingEnabled)
            ' An empty control writes Nothing, as under .NET: Mono writes DBNull, which a String
            ' property refuses, so focus could not leave a list that holds no choice.
            DataSourceNullValue = Nothing
        End Sub
    End Class

    ''' <summary>
    ''' A combo box over a full list (MyList) of which only the entries in MyActiveList may be
    ''' newly chosen; an inactive entry still shows for a record that holds it.
    ''' </summary>
    Public Class WICComboBox
        Inherits ComboBox

        Private _myList As Object
        Private _readOnly As Boolean
        Private _chosenValue As Object

        Public Property AllowNull As Boolean
        Public Property Type As AcceptedType
        Public Property MyActiveList As IEnumerable

        Public Property MyList As Object
            Get
                Return _myList
            End Get
            Set(value As Object)
                _myList = value
                If value Is Nothing Then Return
                ' The same BindingSource given again holds a new list yet raises no DataSourceChanged.
                If value Is DataSource Then ReadBoundValues() Else DataSource = value
            End Set
        End Property

        Public Property [ReadOnly] As Boolean
            Get
                Return _readOnly
            End Get
            Set(value As Boolean)
                _readOnly = value
                Enabled = Not value
            End Set
        End Property

        ''' <summary>
        ''' The bound value is read again once the list is there: Mono reads it only when the
        ''' binding is made, and the list comes later.
        ''' </summary>
        Protected Overrides Sub OnDataSourceChanged(e As System.EventArgs)
            MyBase.OnDataSourceChanged(e)
            ReadBoundValues()
        End Sub

        Private Sub ReadBoundValues()
            For Each binding As Binding In DataBindings
                If binding.IsBinding Then binding.ReadValue()
            Next
        End Sub

        Protected Overrides Sub OnEnter(e As System.EventArgs)
            _chosenValue = SelectedValue
            MyBase.OnEnter(e)
        End Sub

        Protected Overrides Sub OnSelectionChangeCommitted(e As System.EventArgs)
            If MyActiveList IsNot Nothing AndAlso SelectedItem IsNot Nothing AndAlso
               Not MyActiveList.Cast(Of Object)().Any(Function(item) Object.Equals(FilterItemOnProperty(item, ValueMember), SelectedValue)) Then
                ' With no earlier choice the list goes back to none: Mono refuses a null SelectedValue.
                If _chosenValue Is Nothing Then SelectedIndex = -1 Else SelectedValue = _chosenValue
                Return
            End If
            _chosenValue = SelectedValue
            MyBase.OnSelectionChangeCommitted(e)
        End Sub
    End Class

    ''' <summary>The child level of a WICTreeView: the list property of each parent item, and its members.</summary>
    Public Class Group
        Public Property RelationName As String
        Public Property DisplayMember As String
        Public Property ValueMember As String
        Public Property Group As Group
    End Class

    ''' <summary>
    ''' A tree over a list (DataSource) and its child lists (Group). Each node's Name is its
    ''' item's value. NodeChecked tells the value and state of each leaf the user checks or
    ''' unchecks; checking a parent checks its children.
    ''' </summary>
    Public Class WICTreeView
        Inherits TreeView

        Private _dataSource As Object
        Private _binding As Boolean

        Public Event NodeChecked As EventHandler(Of EventArgs(Of String, Boolean))

        Public Property DataMember As String
        Public Property DisplayMember As String
        Public Property ValueMember As String
        Public Property Group As Group
        Public Property [ReadOnly] As Boolean

        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                _dataSource = value
                BeginUpdate()
                Nodes.Clear()
                If value IsNot Nothing Then AddNodes(Nodes, CType(value, IEnumerable), DisplayMember, ValueMember, Group)
                EndUpdate()
            End Set
        End Property

        Private Shared Sub AddNodes(nodes As TreeNodeCollection, items As IEnumerable, display As String, value As String, group As Group)
            If items Is Nothing Then Return
            For Each item As Object In items
                Dim itemProperties As PropertyDescriptorCollection = TypeDescriptor.GetProperties(item)
                Dim node As TreeNode = nodes.Add(Convert.ToString(itemProperties(value).GetValue(item)), Convert.ToString(itemProperties(display).GetValue(item)))
                If group IsNot Nothing Then AddNodes(node.Nodes, CType(itemProperties(group.RelationName).GetValue(item), IEnumerable), group.DisplayMember, group.ValueMember, group.Group)
            Next
        End Sub

        Private Shared Iterator Function AllNodes(nodes As TreeNodeCollection) As IEnumerable(Of TreeNode)
            For Each node As TreeNode In nodes
                Yield node
                For Each child As TreeNode In AllNodes(node.Nodes)
                    Yield child
                Next
            Next
        End Function

        ''' <summary>
        ''' Checks the nodes from the given level down whose value a list item holds in member,
        ''' and unchecks the rest; Nothing unchecks all. Raises no NodeChecked.
        ''' </summary>
        Public Sub BindData(list As IEnumerable, member As String, level As Integer)
            Dim values As New HashSet(Of String)
            If list IsNot Nothing Then
                For Each item As Object In list
                    values.Add(Convert.ToString(TypeDescriptor.GetProperties(item)(member).GetValue(item)))
                Next
            End If
            _binding = True
            Try
                For Each node As TreeNode In AllNodes(Nodes).ToList()
                    node.Checked = node.Level >= level AndAlso values.Contains(node.Name)
                Next
            Finally
                _binding = False
            End Try
        End Sub

        Public Sub ClearSelection()
            SelectedNode = Nothing
        End Sub

        Protected Overrides Sub OnBeforeCheck(e As TreeViewCancelEventArgs)
            If [ReadOnly] AndAlso e.Action <> TreeViewAction.Unknown Then e.Cancel = True
            MyBase.OnBeforeCheck(e)
        End Sub

        Protected Overrides Sub OnAfterCheck(e As TreeViewEventArgs)
            MyBase.OnAfterCheck(e)
            If _binding OrElse e.Action = TreeViewAction.Unknown Then Return
            If e.Node.Nodes.Count = 0 Then
                RaiseEvent NodeChecked(Me, New EventArgs(Of String, Boolean)(e.Node.Name, e.Node.Checked))
                Return
            End If
            For Each child As TreeNode In e.Node.Nodes
                If child.Checked <> e.Node.Checked Then
                    child.Checked = e.Node.Checked
                    RaiseEvent NodeChecked(Me, New EventArgs(Of String, Boolean)(child.Name, child.Checked))
                End If
            Next
        End Sub
    End Class

    Public Class WICDataGridView
        Inherits DataGridView

        Public Property AddRowButton As Button
        Public Property RemoveRowButton As Button
        ''' <summary>The row being edited, -1 when none.</summary>
        Public Property RowEditing As Integer = -1
        Public Property RowValid As Boolean = True

        Private _boundSource As BindingSource

        Protected Overrides Sub OnDataSourceChanged(e As System.EventArgs)
            MyBase.OnDataSourceChanged(e)
            Dim source As BindingSource = TryCast(DataSource, BindingSource)
            If source Is _boundSource Then Return
            If _boundSource IsNot Nothing Then RemoveHandler _boundSource.DataMemberChanged, AddressOf Rebind
            _boundSource = source
            If source IsNot Nothing Then AddHandler source.DataMemberChanged, AddressOf Rebind
        End Sub

        ''' <summary>
        ''' Mono binds the columns to the list's properties only when the source is set, so a
        ''' source whose member changes is set again.
        ''' </summary>
        Private Sub Rebind(sender As Object, e As System.EventArgs)
            Dim source As Object = DataSource
            DataSource = Nothing
            DataSource = source
        End Sub

        ''' <summary>
        ''' Mono sizes a Fill column only on layout, and hiding a column only repaints: a grid whose
        ''' designer hides columns after the Fill column is set keeps the width left while all were
        ''' shown. It is laid out again once it is made.
        ''' </summary>
        Protected Overrides Sub OnHandleCreated(e As System.EventArgs)
            MyBase.OnHandleCreated(e)
            PerformLayout()
        End Sub

        ''' <summary>The product's plain grid look: no row resizing or column reordering.</summary>
        Public Sub SetGridStyle()
            BorderStyle = BorderStyle.FixedSingle
            AllowUserToOrderColumns = False
            AllowUserToResizeRows = False
        End Sub
    End Class

    ''' <summary>
    ''' A checked list of all items (SetBindingSource) that checks those a second list holds:
    ''' an item is checked when its ValueMember equals a selected item's ValueMemberOnSelected.
    ''' </summary>
    Public Class WICCheckedListBox
        Inherits CheckedListBox

        Private _binding As Boolean

        Public Property CheckedMember As String
        Public Property DisplayMemberOnSelected As String
        Public Property ValueMemberOnSelected As String
        Public Property [ReadOnly] As Boolean

        Public Sub SetBindingSource(Of TAll, TSelected)(all As IEnumerable(Of TAll), selected As IEnumerable(Of TSelected))
            Dim chosen As New List(Of Object)
            If selected IsNot Nothing Then
                chosen.AddRange(selected.Select(Function(item) TypeDescriptor.GetProperties(item)(ValueMemberOnSelected).GetValue(item)))
            End If
            _binding = True
            Try
                Items.Clear()
                If all Is Nothing Then Return
                For Each item As TAll In all
                    Dim value As Object = TypeDescriptor.GetProperties(item)(ValueMember).GetValue(item)
                    SetItemChecked(Items.Add(item), chosen.Any(Function(c) Object.Equals(c, value)))
                Next
            Finally
                _binding = False
            End Try
        End Sub

        ''' <summary>The checked items.</summary>
        Public Function GetSelectedList(Of T)() As BusinessEntities.ClientList(Of T)
            Return New BusinessEntities.ClientList(Of T)(CheckedItems.Cast(Of T)())
        End Function

        Protected Overrides Sub OnItemCheck(ice As ItemCheckEventArgs)
            If _binding Then Return
            If [ReadOnly] Then
                ice.NewValue = ice.CurrentValue
                Return
            End If
            MyBase.OnItemCheck(ice)
        End Sub
    End Class
End Namespace
