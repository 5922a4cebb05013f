Imports System.ComponentModel
Imports TALMEBEX.Infrastructure.Control
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.Infrastructure.Library.EntityTranslators

Public Class InfrastructureTests
    ''' <summary>
    ''' Number is nullable so a sort can meet Nothing, and Children gives the tree a relation to
    ''' follow by name.
    ''' </summary>
    Public Class Item
        Inherits BaseEntity
        Public Property Name As String
        Public Property Number As Integer?
        Public Property Children As New ClientList(Of Item)
    End Class

    Public Class Other
        Public Property Name As String
    End Class

    ''' <summary>
    ''' Each direction copies only Name; the service has to find this translator from the source and
    ''' target types alone.
    ''' </summary>
    Private Class ItemTranslator
        Inherits EntityMapperTranslator(Of Item, Other)
        Protected Overrides Function BusinessToService(service As IEntityTranslatorService, value As Item) As Other
            Return New Other With {.Name = value.Name}
        End Function
        Protected Overrides Function ServiceToBusiness(service As IEntityTranslatorService, value As Other) As Item
            Return New Item With {.Name = value.Name}
        End Function
    End Class

    <Fact>
    Public Sub AClientListSortsStablyEitherWayAndFindsByProperties()
        Dim list As New ClientList(Of Item)({New Item With {.Name = "b", .Number = 2}, New Item With {.Name = "a", .Number = Nothing}, New Item With {.Name = "c", .Number = 2}})
        list.SortList("Number", ListSortDirection.Ascending)
        ' Nothing sorts before 2, and b stays ahead of c because both have 2 and b came first, so
        ' the sort is expected to be stable.
        Assert.Equal({"a", "b", "c"}, list.Select(Function(i) i.Name))
        list.SortList("Name", ListSortDirection.Descending)
        Assert.Equal({"c", "b", "a"}, list.Select(Function(i) i.Name))
        Dim found As Item = Nothing
        ' After the descending sort the list reads c, b, a, so the one row matching both entries
        ' of the table sits at index 1.
        list.FindFirstInTheList(New Hashtable From {{"Number", 2}, {"Name", "b"}}, found)
        Assert.Same(list(1), found)
        ' With no match, found is expected to keep its earlier value rather than become Nothing.
        list.FindFirstInTheList(New Hashtable From {{"Name", "z"}}, found)
        Assert.Same(list(1), found)
        Assert.Empty(New ClientList(Of Item)(Nothing))
    End Sub

    <Fact>
    Public Sub TheTranslatorServicePicksTheTranslatorByTypesAndTranslatesArraysAndNothing()
        Dim service As New EntityTranslatorService
        service.RegisterEntityTranslator(New ItemTranslator)
        Assert.Equal("x", service.Translate(Of Other)(New Item With {.Name = "x"}).Name)
        ' An array as the target makes the service translate each element in order with the
        ' Other-to-Item translator.
        Assert.Equal({"p", "q"}, service.Translate(Of Item())({New Other With {.Name = "p"}, New Other With {.Name = "q"}}).Select(Function(i) i.Name))
        Assert.Null(service.Translate(Of Item())(Nothing))
        ' No translator is registered from Item to String, so the service is expected to throw.
        Assert.Throws(Of InvalidOperationException)(Function() service.Translate(Of String)(New Item))
    End Sub

    <Fact>
    Public Sub AnEntityIsChangedWhileAValueDiffersFromItsLoadedOne()
        Dim entity As New Item With {.Name = Nothing, .Number = 1}
        entity.OriginalValues.Add("Name", Nothing)
        entity.OriginalValues.Add("Number", 1)
        ' An empty string against a loaded Nothing does not count as a change.
        entity.Name = ""
        Assert.False(entity.isChanged)
        entity.Number = 2
        Assert.True(entity.isChanged)
        ' Putting Number back removes its difference, yet the new Name alone keeps the entity
        ' changed.
        entity.Number = 1
        entity.Name = "n"
        Assert.True(entity.isChanged)
    End Sub

    <Fact>
    Public Sub TheTreeChecksBoundValuesAndTellsOnlyTheUsersChecks()
        Dim tree As New WICTreeView With {.DisplayMember = "Name", .ValueMember = "Name", .Group = New Group With {.RelationName = "Children", .DisplayMember = "Name", .ValueMember = "Name"}}
        Dim parent As New Item With {.Name = "p"}
        parent.Children.Add(New Item With {.Name = "c1"})
        parent.Children.Add(New Item With {.Name = "c2"})
        tree.DataSource = New ClientList(Of Item)({parent})
        Dim told As New List(Of String)
        AddHandler tree.NodeChecked, Sub(sender, e) told.Add(e.First & "=" & e.Second)
        ' Only c2 is in the given list, so only its node is checked, and binding must not raise
        ' NodeChecked.
        tree.BindData(New ClientList(Of Item)({New Item With {.Name = "c2"}}), "Name", 0)
        Assert.Equal({False, True}, tree.Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Checked))
        Dim leaf As TreeNode = tree.Nodes(0).Nodes(0)
        leaf.Checked = True
        ' Setting Checked from code is followed by raising OnAfterCheck with ByMouse, so the tree
        ' treats the check as the user's.
        HostRun.Raise(tree, "OnAfterCheck", New TreeViewEventArgs(leaf, TreeViewAction.ByMouse))
        tree.Nodes(0).Checked = False
        ' Unchecking the parent tells each child in turn as False, c1 then c2, and the parent
        ' itself is not told.
        HostRun.Raise(tree, "OnAfterCheck", New TreeViewEventArgs(tree.Nodes(0), TreeViewAction.ByMouse))
        Assert.Equal({"c1=True", "c1=False", "c2=False"}, told)
        ' Binding Nothing clears every check; the count staying at 3 shows that the clearing
        ' raised nothing.
        tree.BindData(Nothing, "", 0)
        Assert.DoesNotContain(tree.Nodes(0).Nodes.Cast(Of TreeNode)(), Function(n) n.Checked)
        Assert.Equal(3, told.Count)
    End Sub

    <Fact>
    Public Sub TheCheckedListChecksTheSelectedItemsAndGivesBackTheChecked()
        Dim list As New WICCheckedListBox With {.DisplayMember = "Name", .ValueMember = "Name", .ValueMemberOnSelected = "Name"}
        Dim itemChecks As Integer = 0
        AddHandler list.ItemCheck, Sub() itemChecks += 1
        Dim all As New ClientList(Of Item)({New Item With {.Name = "a"}, New Item With {.Name = "b"}, New Item With {.Name = "c"}})
        ' The items whose Name matches a selected row, a and c, are checked without raising
        ' ItemCheck.
        list.SetBindingSource(Of Item, Other)(all, New ClientList(Of Other)({New Other With {.Name = "c"}, New Other With {.Name = "a"}}))
        Assert.Equal(0, itemChecks)
        ' Checked items come back in list order, a then c, not in the order the selected rows gave
        ' them.
        Assert.Equal({"a", "c"}, list.GetSelectedList(Of Item)().Select(Function(i) i.Name))
        list.SetItemChecked(1, True)
        Assert.Equal(1, itemChecks)
        Assert.Equal({"a", "b", "c"}, list.GetSelectedList(Of Item)().Select(Function(i) i.Name))
    End Sub
End Class
