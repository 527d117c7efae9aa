' Builds a tree of nested items by pushing an item when a level opens and popping it when the
' level closes, and redraws the tree control of view from that tree after each change. roots holds
' the top-level items. openPath holds the chain of currently open items, and its last entry
' receives the next new child. depth counts open levels and is stored as each new item's Level.
' RunLevelOne through RunLevelThree nest their pushes and pops to add a three-deep chain, and most
' other public members walk roots depth first to build text reports, counts or maps. Every
' dictionary built here is keyed by the item's Name, so items with equal names are merged or
' overwritten.
Imports System.Text
Imports System.Threading

Public Class CallTreeTracker

    ''' <summary>
    ''' Chain from the outermost open item to the innermost one. openPath.Count stays equal to depth
    ''' because only PushItem and PopItem change either of them, and each changes both together.
    ''' </summary>
    Private openPath As New List(Of TreeItem)
    ''' <summary>
    ''' Items pushed while nothing was open. Popping never removes an item from this tree, so the
    ''' tree only grows, and every walk below starts here.
    ''' </summary>
    Private roots As New List(Of TreeItem)
    ''' <summary>
    ''' Read before PushItem runs, so a root gets Level 0, its child 1, and so on; Level is
    ''' therefore the number of ancestors the item has.
    ''' </summary>
    Private depth As Integer = 0
    Private actionButton As Button

    ''' <summary>
    ''' Source of the Tree control that RefreshTree and FilterTree fill and of the Editor whose text
    ''' FilterTree and HighlightMatches search.
    ''' </summary>
    Private view As New m8JYy64.NodeData.TreeBinding

    ''' <summary>
    ''' The pushed item stays open, so every item pushed afterwards nests under it until
    ''' CloseCurrentItem closes it.
    ''' </summary>
    Public Sub AddSampleItem()
        PushItem(New TreeItem(GetType(CallTreeTracker).Namespace, GetType(CallTreeTracker).AssemblyQualifiedName, depth))

    End Sub
    ''' <summary>
    ''' With an empty path this only redraws. Otherwise the tree is drawn twice, because PopItem
    ''' already calls RefreshTree.
    ''' </summary>
    Public Sub CloseCurrentItem()
        If openPath.Count > 0 Then
            PopItem()
        End If
        RefreshTree()
    End Sub
#Region "class TreeItem"
    ''' <summary>
    ''' Level is fixed when the item is created and is never recomputed. Children starts empty for
    ''' each instance.
    ''' </summary>
    Public Class TreeItem
        Public Property Name As String

        Public Property Detail As String

        Public Property Level As Integer

        Public Property Children As New List(Of TreeItem)

        Public Sub New(itemName As String, itemDetail As String, itemLevel As Integer)
            Name = itemName
            Detail = itemDetail
            Level = itemLevel
        End Sub
    End Class
#End Region
    ''' <summary>
    ''' The item is attached to its parent before it is appended to openPath; in the reverse order
    ''' openPath.Last would be the item itself, and the item would become its own child.
    ''' </summary>
    Private Sub PushItem(item As TreeItem)
        If openPath.Count > 0 Then
            openPath.Last.Children.Add(item)
        Else
            roots.Add(item)
        End If
        openPath.Add(item)
        depth += 1
        RefreshTree()
    End Sub

    ''' <summary>
    ''' Closing an item only shortens the open chain and leaves the item in the tree. The guard
    ''' keeps depth from going below zero when nothing is open.
    ''' </summary>
    Private Sub PopItem()
        If openPath.Count > 0 Then
            openPath.RemoveAt(openPath.Count - 1)
            depth -= 1
            RefreshTree()
        End If
    End Sub

    ''' <summary>
    ''' Clears the control first and then rebuilds every node from roots, so no node is duplicated
    ''' and all earlier colors are dropped; the cost grows with the size of the tree.
    ''' </summary>
    Private Sub RefreshTree()
        view.Tree.Nodes.Clear()

        For Each item In roots
            AddTreeNode(item, Nothing)
        Next
    End Sub

    Private Sub AddTreeNode(item As TreeItem, parentNode As TreeNode)
        ' Label format, for example Name "A" and Detail "x" give "[A] x". HighlightMatches
        ' searches this text.
        Dim node As New TreeNode(String.Format("[{0}] {1}", item.Name, item.Detail))

        If parentNode Is Nothing Then
            view.Tree.Nodes.Add(node)
        Else
            parentNode.Nodes.Add(node)
        End If

        ' A node is attached before its children are added, so the displayed nesting mirrors the
        ' Children lists exactly.
        For Each child In item.Children
            AddTreeNode(child, node)
        Next
    End Sub

    ''' <summary>
    ''' Has an event-handler signature. An empty or blank search restores the full tree. Each match
    ''' is shown as a top-level node that carries its whole subtree, so when a parent and its child
    ''' both match, the child appears twice.
    ''' </summary>
    Private Sub FilterTree(sender As Object, e As EventArgs)
        Dim searchText = view.Editor.Text.Trim.ToLower
        If String.IsNullOrEmpty(searchText) Then
            RefreshTree()
            Exit Sub
        End If

        Dim matches As New List(Of TreeItem)

        For Each item In roots
            CollectMatchingItems(item, searchText, matches)
        Next

        view.Tree.Nodes.Clear()

        For Each match In matches
            AddTreeNode(match, Nothing)
        Next

    End Sub
    ''' <summary>
    ''' Walks in pre-order, so a parent comes before its descendants in matches. Both sides are
    ''' lowercased, which makes the search case-insensitive on Name or Detail.
    ''' </summary>
    Private Sub CollectMatchingItems(item As TreeItem, searchText As String, ByRef matches As List(Of TreeItem))
        Dim isMatch As Boolean = item.Name.ToLower.Contains(searchText) OrElse item.Detail.ToLower.Contains(searchText)

        If isMatch Then
            matches.Add(item)
        End If

        For Each child In item.Children
            CollectMatchingItems(child, searchText, matches)
        Next
    End Sub
    ''' <summary>
    ''' Colors only the nodes currently on screen, so after FilterTree it searches the filtered
    ''' view. It never resets colors itself; earlier highlights disappear only when an empty search
    ''' calls RefreshTree.
    ''' </summary>
    Private Sub HighlightMatches(sender As Object, e As EventArgs)
        Dim searchText = view.Editor.Text.Trim.ToLower
        If String.IsNullOrEmpty(searchText) Then
            RefreshTree()
            Exit Sub
        End If

        Dim found As New List(Of TreeNode)

        ' Nodes enumerates as Object, so each root node is cast before the recursive search.
        For Each rootNode In view.Tree.Nodes
            CollectMatchingNodes(CType(rootNode, TreeNode), searchText, found)
        Next

        For Each foundNode In found
            foundNode.BackColor = Color.Yellow
        Next
    End Sub

    ' Helper method đệ quy
    Private Sub CollectMatchingNodes(node As TreeNode, searchText As String, ByRef found As List(Of TreeNode))
        If node.Text.ToLower.Contains(searchText) Then
            found.Add(node)
        End If

        For Each childNode In node.Nodes
            CollectMatchingNodes(CType(childNode, TreeNode), searchText, found)
        Next
    End Sub

    ''' <summary>
    ''' Each call blocks the calling thread for about 300 ms over the three sleeps. Starting from an
    ''' empty path it adds a chain with Levels 0, 1 and 2 (the middle item has Name and Detail
    ''' swapped) and then pops all three, leaving openPath as it found it.
    ''' </summary>
    Public Sub RunLevelOne()

        Dim item As New TreeItem(GetType(CallTreeTracker).Namespace, GetType(CallTreeTracker).AssemblyQualifiedName, depth)
        PushItem(item)
        Thread.Sleep(100)
        RunLevelTwo()

        PopItem()

    End Sub
    ''' <summary>
    ''' The pop after RunLevelThree returns closes this item only once its child has already closed,
    ''' so pushes and pops stay strictly nested.
    ''' </summary>
    Public Sub RunLevelTwo()
        Dim item As New TreeItem(GetType(CallTreeTracker).AssemblyQualifiedName, GetType(CallTreeTracker).Namespace, depth)
        PushItem(item)
        Thread.Sleep(100)
        RunLevelThree()

        PopItem()
    End Sub
    Public Sub RunLevelThree()
        Dim item = New TreeItem(GetType(CallTreeTracker).Namespace, GetType(CallTreeTracker).AssemblyQualifiedName, depth)
        PushItem(item)
        Thread.Sleep(100)
        PopItem()

    End Sub
    ''' <summary>
    ''' Returns wall-clock time, so time spent sleeping in work is counted.
    ''' </summary>
    Private Function MeasureTime(work As Action) As TimeSpan
        Dim watch = New Stopwatch()
        watch.Start()
        work()
        watch.[Stop]()
        Return watch.Elapsed
    End Function
    ''' <summary>
    ''' Indents two spaces per tree level. Because Level equals the number of ancestors, the printed
    ''' C value matches the indent: an item printed with 4 spaces shows C: 2.
    ''' </summary>
    Public Sub ShowTreeData()

        Dim report As New StringBuilder
        report.AppendLine("📋 Dữ liệu hiện tại")
        report.AppendLine("================================")

        For Each item In roots
            AppendItemLine(item, report, 0)
        Next

        MessageBox.Show(report.ToString, "Tree Data", MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub
    Private Sub AppendItemLine(item As TreeItem, ByRef report As StringBuilder, indentLevel As Integer)
        Dim indent As String = New String(" "c, indentLevel * 2)
        report.AppendLine($"{indent}{item.Name} - {item.Detail} (C: {item.Level})")


        If item.Children.Count > 0 Then
            For Each child In item.Children
                AppendItemLine(child, report, indentLevel + 1)
            Next
        End If
    End Sub


    ''' <summary>
    ''' Reports a name when it already appears on an ancestor of the same item, for example A &gt; B
    ''' &gt; A gives ["A"]. The result check reports each name at most once.
    ''' </summary>
    Public Function FindRepeatedNames() As List(Of String)
        Dim result As New List(Of String)
        Dim path As New HashSet(Of String)
        For Each item In roots
            CollectRepeatedNames(item, path, result)
        Next
        Return result
    End Function
    ''' <summary>
    ''' path holds the names on the route from the root to the current item and is removed from on
    ''' the way back up, so sibling branches never see each other's names.
    ''' </summary>
    Private Sub CollectRepeatedNames(item As TreeItem, ByRef path As HashSet(Of String), ByRef result As List(Of String))
        Dim isRepeated = path.Contains(item.Name) AndAlso Not result.Contains(item.Name)

        If isRepeated Then
            result.Add(item.Name)
        Else
            path.Add(item.Name)
        End If

        For Each child In item.Children
            CollectRepeatedNames(child, path, result)
        Next

        path.Remove(item.Name)

    End Sub

    ''' <summary>
    ''' Roots are separated by one blank line. Boxes start indented by 2 spaces and gain 2 more per
    ''' level.
    ''' </summary>
    Public Function BuildTreeStructure() As String

        Dim report = New StringBuilder
        report.AppendLine($"🔍 Tree Structure")
        report.AppendLine("=================================")

        Dim isFirst As Boolean = True
        For Each item As TreeItem In roots
            If Not isFirst Then
                report.AppendLine("")
            End If

            AppendStructure(item, report, 2)
            isFirst = False

        Next

        report.AppendLine()
        report.AppendLine("")
        report.AppendLine("#####################################")

        Return report.ToString()

    End Function

    ''' <summary>
    ''' The line labeled Children prints item.Level, not a count of children. The Has Children block
    ''' appears only for items that have children.
    ''' </summary>
    Private Sub AppendStructure(item As TreeItem, ByRef report As StringBuilder, indentSize As Integer)
        Dim indent As String = New String(" "c, indentSize)

        report.AppendLine($"{indent}┌─────────────")
        report.AppendLine($"{indent} 📁 {item.Name}")
        report.AppendLine($"{indent} 📄 {item.Detail}")
        report.AppendLine($"{indent} 📊 Children: {item.Level}")
        If item.Children.Count > 0 Then
            report.AppendLine($"{indent} 👶 Has Children:")

            ' Add children
            Dim isFirst As Boolean = True

            For Each child In item.Children
                If Not isFirst Then
                    report.AppendLine("")
                End If

                AppendStructure(child, report, indentSize + 2)
                isFirst = False
            Next

            ' Blank line before the closing marker of a children block.
            report.AppendLine()
            report.AppendLine($"{indent} ⬅️ End of children")
        End If

        report.AppendLine($"{indent}└─────────────")
    End Sub

    ''' <summary>
    ''' Both readings follow a forced collection. The amount shown is the last reading minus the
    ''' first, divided by 1024 in floating point.
    ''' </summary>
    Public Sub ShowMemoryUsage()
        Dim before As Long = GC.GetTotalMemory(True)
        Dim after As Long = before
        For Each item In roots
            AllocateForItem(item, before, after)
        Next


        MessageBox.Show($"Memory allocated: {(after - before) / 1024} kb", "Memory usage", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    Private Sub AllocateForItem(item As TreeItem, ByRef before As Long, ByRef after As Long)
        ' In VB the bound is the upper index, so this array holds 1,048,577 bytes. One array is
        ' allocated per item.
        Dim buffer = New Byte(1 * 1024 * 1024) {}
        ' Overwritten at every item, so only the reading taken at the last item visited reaches
        ' ShowMemoryUsage.
        after = GC.GetTotalMemory(True)

        For Each child As TreeItem In item.Children
            AllocateForItem(child, before, after)
        Next

    End Sub
    ''' <summary>
    ''' The header text says Memory Usage, but the body is a name-and-detail tree diagram of all
    ''' roots.
    ''' </summary>
    Public Function BuildTreeDiagram() As String
        Dim report = New StringBuilder()
        report.AppendLine($"💾 Memory Usage Information")
        report.AppendLine("===================================")

        For Each item As TreeItem In roots
            AppendDiagramLine(item, report, "")
        Next
        Return report.ToString()
    End Function

    ''' <summary>
    ''' A child's prefix is its parent's prefix plus a branch, for example R with children A (which
    ''' has child X) and B prints R, "├─ A", "├─ └─ X", "└─ B".
    ''' </summary>
    Private Sub AppendDiagramLine(item As TreeItem, ByRef report As StringBuilder, prefix As String)
        report.AppendLine($"{prefix}{item.Name} ({item.Detail})")

        For index As Integer = 0 To item.Children.Count - 1
            Dim child = item.Children(index)
            Dim branch As String = If(index < item.Children.Count - 1, "├─ ", "└─ ")
            AppendDiagramLine(child, report, prefix & branch)
        Next
    End Sub


    ''' <summary>
    ''' Returns one dash-joined string per leaf, such as "R-A-X". A root without children yields
    ''' just its own name.
    ''' </summary>
    Public Function GetLeafPaths() As List(Of String)
        Dim result As New List(Of String)
        Dim path As New List(Of String)
        For Each item In roots
            CollectLeafPaths(item, path, result)
        Next
        Return result
    End Function
    Private Sub CollectLeafPaths(item As TreeItem, ByRef path As List(Of String), ByRef result As List(Of String))

        ' path is shared across the whole walk. The removal at the end restores it, so siblings
        ' start from their parent's path.
        path.Add(item.Name)

        Dim isLeaf = item.Children.Count = 0
        If isLeaf Then
            result.Add(String.Join("-", path))
        End If

        For Each child In item.Children
            CollectLeafPaths(child, path, result)
        Next

        path.RemoveAt(path.Count - 1)

    End Sub

    ''' <summary>
    ''' Starts one task per root, and each task walks its subtree one item at a time. WaitAll blocks
    ''' the caller until all of them finish, so the wait is about 500 ms times the item count of the
    ''' largest root subtree.
    ''' </summary>
    Public Sub ProcessInParallel()
        Dim tasks As New List(Of Threading.Tasks.Task)
        For Each item In roots
            ' Copying into current gives each lambda its own item to process.
            Dim current As TreeItem = item
            tasks.Add(Threading.Tasks.Task.Run(Sub() ProcessItem(current)))
        Next
        Threading.Tasks.Task.WaitAll(tasks.ToArray())


        MessageBox.Show("Doneeeeee..!!", "process", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Runs on a pool thread and only reads Children, so items are visited one after another within
    ''' one subtree.
    ''' </summary>
    Private Sub ProcessItem(item As TreeItem)
        ' Simulate một công việc chậm (0.5s)
        Thread.Sleep(500)

        For Each child In item.Children
            ProcessItem(child)
        Next

    End Sub

    ''' <summary>
    ''' Only items measured above 500 ms are kept. Because the sleep is random, the contents change
    ''' from call to call.
    ''' </summary>
    Public Function FindSlowItems() As Dictionary(Of String, TimeSpan)
        Dim slowItems = New Dictionary(Of String, TimeSpan)()
        For Each item As TreeItem In roots
            CollectSlowItems(item, slowItems)
        Next
        Return slowItems
    End Function

    ''' <summary>
    ''' Items are timed one after another, so the total run time is the sum over all items. Each
    ''' item takes 100 to 999 ms, because Next excludes its upper bound. Slow items that share a
    ''' name keep the time of the last one.
    ''' </summary>
    Private Sub CollectSlowItems(item As TreeItem, ByRef slowItems As Dictionary(Of String, TimeSpan))
        ' The measured time covers creating the Random and the sleep inside SimulateWork.
        Dim elapsed = MeasureTime(Sub() SimulateWork(item))

        If elapsed.TotalMilliseconds > 500 Then
            slowItems(item.Name) = elapsed
        End If

        For Each child In item.Children
            CollectSlowItems(child, slowItems)
        Next
    End Sub

    Private Sub SimulateWork(item As TreeItem)
        Dim rng = New Random()
        Thread.Sleep(rng.[Next](100, 1000))
    End Sub
    ''' <summary>
    ''' Maps each distinct name to the distinct child names found under any item with that name.
    ''' Leaves map to empty lists; for example, two A items with children B and C, then B, give
    ''' A→[B, C].
    ''' </summary>
    Public Function GetChildNameMap() As Dictionary(Of String, List(Of String))
        Dim map = New Dictionary(Of String, List(Of String))()

        For Each item In roots
            CollectChildNames(item, map)
        Next
        Return map

    End Function

    Private Sub CollectChildNames(item As TreeItem, ByRef map As Dictionary(Of String, List(Of String)))
        Dim isNew = Not map.ContainsKey(item.Name)
        If isNew Then
            map(item.Name) = New List(Of String)()
        End If
        For Each child In item.Children
            ' The list check keeps each child name once per parent name, at the cost of a linear
            ' search.
            Dim isMissing As Boolean = Not map(item.Name).Contains(child.Name)
            If isMissing Then
                map(item.Name).Add(child.Name)
            End If
            ' Đệ quy cho con
            CollectChildNames(child, map)
        Next
    End Sub


    ''' <summary>
    ''' Visits items in pre-order and reports an item's name when any of its libraries was already
    ''' seen on an earlier item, for example "C" followed by "python" reports "python" because both
    ''' list cstdio.
    ''' </summary>
    Public Function FindDuplicateLibraries() As List(Of String)
        Dim result = New List(Of String)()
        Dim seen = New HashSet(Of String)()
        For Each item In roots
            CollectDuplicateLibraries(item, seen, result)
        Next
        Return result
    End Function

    Private Sub CollectDuplicateLibraries(item As TreeItem, ByRef seen As HashSet(Of String), ByRef result As List(Of String))
        Dim libraries = GetLibraries(item)
        For Each library In libraries
            If seen.Contains(library) AndAlso Not result.Contains(item.Name) Then
                result.Add(item.Name)
            Else
                seen.Add(library)
            End If
        Next
        For Each child In item.Children
            CollectDuplicateLibraries(child, seen, result)
        Next

    End Sub

    ''' <summary>
    ''' Matching lowercases the name first. Names that are not listed get an empty array, so they
    ''' neither add libraries nor can be reported.
    ''' </summary>
    Private Function GetLibraries(item As TreeItem) As String()
        Select Case item.Name.ToLower
            Case "c"
                Return {"cstdio", "stdlib"}
            Case "java"
                Return {"java.util.Scanner", "java.io.File"}
            Case "python"
                Return {"cstdio"}
            Case Else
                Return New String() {}
        End Select

    End Function

    ''' <summary>
    ''' Calls visitor twice per item, once before its descendants and once after them. For example,
    ''' R with child A gives "Name: R…", "Name: A…", "Children A", "Children R".
    ''' </summary>
    Public Sub VisitAll(visitor As Action(Of String))
        For Each item In roots
            VisitItem(item, visitor)
        Next
    End Sub
    Private Sub VisitItem(item As TreeItem, visitor As Action(Of String))
        visitor.Invoke(String.Format("Name: {0}, Desc: {1}", item.Name, item.Detail))
        For Each child In item.Children
            VisitItem(child, visitor)
        Next
        visitor.Invoke(String.Format("Children {0}", item.Name))
    End Sub

    ''' <summary>
    ''' Bar length is Level times 2, with at least one block, so a root gets 1 block and a Level 2
    ''' item gets 4. The prefix grows by one marker per level.
    ''' </summary>
    Public Function BuildStatistics() As String
        Dim report = New StringBuilder()
        report.AppendLine($"📈 Statistics Summary")
        report.AppendLine("=========================")

        For Each item In roots
            AppendStatisticsLine(item, report, $"")
        Next


        Return report.ToString()
    End Function

    Private Sub AppendStatisticsLine(item As TreeItem, ByRef report As StringBuilder, prefix As String)
        Dim size As Integer = Math.Max(1, item.Level * 2)
        Dim bar As String = New String("█"c, size)
        report.AppendLine($"{prefix}📋 {item.Name}: {bar} ({item.Detail})")

        For Each child In item.Children
            AppendStatisticsLine(child, report, prefix & "└─ ")
        Next
    End Sub

    ''' <summary>
    ''' Returns names that never occur as anyone's child. A root whose name also appears deeper is
    ''' left out. The order follows HashSet enumeration.
    ''' </summary>
    Public Function FindRootNames() As List(Of String)
        Dim allNames = New HashSet(Of String)()
        Dim childNames = New HashSet(Of String)()
        Dim result = New List(Of String)()
        For Each item In roots
            CollectAllNames(item, allNames)
        Next
        ' Child names are collected from every root, so a name that is a child under a different
        ' root also excludes it.
        For Each item In roots
            CollectChildNameSet(item, childNames)
        Next
        For Each itemName In allNames


            Dim isChild = childNames.Contains(itemName)
            If Not isChild Then
                result.Add(itemName)
            End If


        Next
        Return result
    End Function

    Private Sub CollectAllNames(item As TreeItem, ByRef names As HashSet(Of String))
        names.Add(item.Name)
        For Each child In item.Children
            CollectAllNames(child, names)
        Next
    End Sub

    Private Sub CollectChildNameSet(item As TreeItem, ByRef names As HashSet(Of String))
        For Each child In item.Children
            names.Add(child.Name)
            CollectChildNameSet(child, names)
        Next
    End Sub

    ''' <summary>
    ''' The first item whose name ends in a lowercase x throws out of the whole walk, so only that
    ''' one item is reported and the rest go unchecked.
    ''' </summary>
    Public Sub ValidateNames(operationName As String)
        Try
            For Each item In roots
                ValidateItem(item, operationName)
            Next
        Catch ex As Exception
            MessageBox.Show($"Lỗi báo khi thực hiện ({operationName}): {ex.Message}", $"{operationName}", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ValidateItem(item As TreeItem, operationName As String)

        If item.Name.EndsWith("x") Then
            Throw New Exception($"{operationName}: '{item.Name}' không hợp lệ")
        End If

        For Each child In item.Children
            ValidateItem(child, operationName)
        Next
    End Sub

    ''' <summary>
    ''' Counts each Name across the tree and sorts by count, highest first. The sort is stable, so
    ''' names with equal counts keep the dictionary's enumeration order.
    ''' </summary>
    Public Function BuildKeyFrequency() As String
        Dim report = New StringBuilder()
        Dim counts = New Dictionary(Of String, Integer)()
        For Each item In roots
            CountKeys(item, counts)
        Next
        report.AppendLine($"🔢 Key Frequency Analysis")
        report.AppendLine($"$────────────────────────")


        For Each pair As KeyValuePair(Of String, Integer) In counts.OrderByDescending(Function(entry) entry.Value)
            report.AppendLine($"'{pair.Key}': {pair.Value} lần")
        Next
        Return report.ToString()
    End Function

    Private Sub CountKeys(item As TreeItem, ByRef counts As Dictionary(Of String, Integer))

        If counts.ContainsKey(item.Name) Then
            counts(item.Name) += 1
        Else
            counts(item.Name) = 1
        End If
        For Each child In item.Children
            CountKeys(child, counts)
        Next
    End Sub

    ''' <summary>
    ''' Each keyword is added to repeated on its second sighting only, and later sightings are
    ''' skipped by the Contains check.
    ''' </summary>
    Private Sub CollectKeywords(item As TreeItem, ByRef seen As HashSet(Of String), ByRef repeated As List(Of String))
        Dim keywords = GetKeywords(item)
        For Each keyword In keywords
            If Not seen.Contains(keyword) Then
                seen.Add(keyword)
            ElseIf Not repeated.Contains(keyword) Then
                repeated.Add(keyword)
            End If
        Next
        For Each child In item.Children
            CollectKeywords(child, seen, repeated)
        Next
    End Sub

    ''' <summary>
    ''' Lowercased lookup. Unknown names yield no keywords.
    ''' </summary>
    Private Function GetKeywords(item As TreeItem) As String()
        Select Case item.Name.ToLower
            Case "class"
                Return {"public", "private"}
            Case "function"
                Return {"return", "if"}
            Case "interface"
                Return {"class", "function"}
            Case Else
                Return New String() {}
        End Select
    End Function
    ''' <summary>
    ''' Counts names the same way as BuildKeyFrequency, but caps the bar at 10 blocks, for example a
    ''' count of 14 prints 10 blocks followed by (14).
    ''' </summary>
    Public Function BuildKeywordChart() As String
        Dim report = New StringBuilder()
        Dim counts = New Dictionary(Of String, Integer)()
        For Each item In roots
            CountKeywordNames(item, counts)
        Next
        report.AppendLine($"📈 Top Keywords Chart")
        report.AppendLine("==========================")

        For Each pair As KeyValuePair(Of String, Integer) In counts.OrderByDescending(Function(entry) entry.Value)
            Dim length = Math.Min(10, pair.Value)
            Dim bar = New String("█"c, length)
            report.AppendLine($"{pair.Key} {bar} ({pair.Value})")
        Next
        Return report.ToString()
    End Function


    Private Sub CountKeywordNames(item As TreeItem, ByRef counts As Dictionary(Of String, Integer))
        If counts.ContainsKey(item.Name) Then
            counts(item.Name) += 1
        Else
            counts(item.Name) = 1
        End If
        For Each child In item.Children
            CountKeywordNames(child, counts)
        Next
    End Sub

    ''' <summary>
    ''' Sums weights per exact Name while the weight lookup is lowercased, so two "Function" items
    ''' and one "function" give Function=14 and function=7.
    ''' </summary>
    Public Function GetWeights() As Dictionary(Of String, Integer)
        Dim weights = New Dictionary(Of String, Integer)()
        For Each item As TreeItem In roots
            CollectWeights(item, weights)
        Next
        Return weights
    End Function

    Private Sub CollectWeights(item As TreeItem, ByRef weights As Dictionary(Of String, Integer))
        Dim weight As Integer = GetWeight(item)
        If weights.ContainsKey(item.Name) Then
            weights(item.Name) += weight
        Else
            weights(item.Name) = weight
        End If
        For Each child In item.Children
            CollectWeights(child, weights)
        Next
    End Sub

    Private Function GetWeight(item As TreeItem) As Integer
        Select Case item.Name.ToLower
            Case "class"
                Return 5
            Case "function"
                Return 7
            Case "interface"
                Return 3
            Case Else
                Return 1
        End Select
    End Function

    ''' <summary>
    ''' total is carried by reference across the whole walk while scores keeps per-name sums; for
    ''' example, a module with two class children gives total 110.
    ''' </summary>
    Private Sub CollectScores(item As TreeItem, ByRef total As Integer, ByRef scores As Dictionary(Of String, Integer))
        Dim score = GetScore(item)
        total += score
        If scores.ContainsKey(item.Name) Then
            scores(item.Name) += score
        Else
            scores(item.Name) = score
        End If

        For Each child In item.Children
            CollectScores(child, total, scores)
        Next
    End Sub

    Private Function GetScore(item As TreeItem) As Integer
        Select Case item.Name.ToLower
            Case "module"
                Return 50
            Case "class"
                Return 30
            Case "method"
                Return 20
            Case Else
                Return 10
        End Select
    End Function

    ''' <summary>
    ''' Same tally as CountKeys, returned as the dictionary itself.
    ''' </summary>
    Public Function CountNames() As Dictionary(Of String, Integer)
        Dim counts = New Dictionary(Of String, Integer)()
        For Each item As TreeItem In roots
            CountName(item, counts)
        Next

        Return counts
    End Function

    Private Sub CountName(item As TreeItem, ByRef counts As Dictionary(Of String, Integer))
        If counts.ContainsKey(item.Name) Then
            counts(item.Name) += 1
        Else
            counts(item.Name) = 1
        End If

        For Each child In item.Children
            CountName(child, counts)
        Next
    End Sub

    ''' <summary>
    ''' Each entry is computed after its children, and a later item with the same name overwrites an
    ''' earlier one.
    ''' </summary>
    Public Function GetImportance() As Dictionary(Of String, Double)
        Dim importanceMap = New Dictionary(Of String, Double)()
        For Each item As TreeItem In roots
            CollectImportance(item, importanceMap)
        Next


        Return importanceMap
    End Function

    Private Sub CollectImportance(item As TreeItem, ByRef importanceMap As Dictionary(Of String, Double))
        Dim baseValue = GetBaseImportance(item)
        Dim childTotal As Double = 0

        For Each child In item.Children
            ' Every child adds the same 367 whatever its own value, so the child average below is
            ' 367 whenever children exist.
            childTotal += 367
            CollectImportance(child, importanceMap)
        Next

        ' Math.Max avoids dividing by zero for leaves. For example, "encoding" with two children
        ' gives 0.9 + 734/2 = 367.9, and a leaf "time" gives 0.8 + 0/1 = 0.8.
        Dim importance = baseValue + childTotal / Math.Max(1, item.Children.Count)

        importanceMap(item.Name) = importance
    End Sub

    Private Function GetBaseImportance(item As TreeItem) As Double
        Select Case item.Name.ToLower
            Case "encoding"
                Return 0.9
            Case "requires"
                Return 0.7
            Case "time"
                Return 0.8
            Case Else
                Return 0.5
        End Select
    End Function


    ''' <summary>
    ''' Lowercased lookup; any other name gets 3.
    ''' </summary>
    Private Function GetPriority(item As TreeItem) As Integer
        Select Case item.Name.ToLower
            Case "shim"
                Return 10
            Case "elements"
                Return 7
            Case "tree"
                Return 5
            Case Else
                Return 3
        End Select
    End Function

    ''' <summary>
    ''' Same shape as GetImportance, with 26 per child, for example "health" with three children
    ''' gives 0.9 + 78/3 = 26.9, and a leaf "states" gives 0.7.
    ''' </summary>
    Public Function GetHealthScores() As Dictionary(Of String, Double)
        Dim scores = New Dictionary(Of String, Double)()
        For Each item As TreeItem In roots
            CollectHealthScores(item, scores)
        Next

        Return scores
    End Function

    Private Sub CollectHealthScores(item As TreeItem, ByRef scores As Dictionary(Of String, Double))
        Dim baseValue = GetBaseHealth(item)
        Dim childTotal As Double = 0
        For Each child In item.Children
            childTotal += 26
            CollectHealthScores(child, scores)
        Next

        Dim score = baseValue + childTotal / Math.Max(1, item.Children.Count)
        scores(item.Name) = score
    End Sub

    Private Function GetBaseHealth(item As TreeItem) As Double
        Select Case item.Name.ToLower
            Case "health"
                Return 0.9
            Case "states"
                Return 0.7
            Case "games"
                Return 0.8
            Case Else
                Return 0.6
        End Select
    End Function

    ''' <summary>
    ''' All lines are gathered before any of them is written, so the header prints first and the
    ''' body follows in pre-order.
    ''' </summary>
    Public Sub WriteConsoleLog()
        Dim lines As New List(Of String)
        Console.WriteLine($"🔴 console log !")
        For Each item As TreeItem In roots
            CollectSaveMessages(item, lines)
        Next
        For Each line As String In lines
            Console.WriteLine(line)
        Next
    End Sub
    Private Sub CollectSaveMessages(item As TreeItem, ByRef messages As List(Of String))
        ' Next(1, 10) returns 1 to 9, so each item is logged with a chance of four in nine.
        Dim shouldSave = New Random().[Next](1, 10) <= 4
        If shouldSave Then
            messages.Add(String.Format("Save: {0} : {1}", GetRandomMessage(), item.Name))
        End If
        For Each child In item.Children
            CollectSaveMessages(child, messages)
        Next
    End Sub

    Private Function GetRandomMessage() As String
        Dim messages = {$"🚀 CPU VẪN BÁO OVERLOAD!", $"💡 ANH EM EX RỒI!", $"🎯 CHỈNH HẾT VỀ NHƯ CŨ", $"✅ LƯNG FIX SIÊU HẾT LỜI..!!"}
        Dim rng = New Random()
        ' Next(Length) returns 0 to 3, so each of the four messages is picked with equal chance.
        Dim message = messages(rng.[Next](messages.Length))
        Return message
    End Function

    ''' <summary>
    ''' Only names with a role get an entry. Every same-named item appends again, so two "function"
    ''' items list "Role: Transform" twice.
    ''' </summary>
    Public Function BuildRoleReport() As String
        Dim report = New StringBuilder()
        report.AppendLine($"# Số Lượt lặp lại của từ")
        report.AppendLine()
        Dim roles = New Dictionary(Of String, List(Of String))()
        For Each item As TreeItem In roots
            CollectRoles(item, roles)
        Next
        For Each entry As KeyValuePair(Of String, List(Of String)) In roles
            report.AppendLine($"    {entry.Key} :")
            For Each role In entry.Value
                report.AppendLine($"        {role}")
            Next
        Next

        Return report.ToString()
    End Function

    Private Sub CollectRoles(item As TreeItem, ByRef roles As Dictionary(Of String, List(Of String)))
        Dim itemRoles = GetRoles(item)
        If itemRoles.Count > 0 Then
            If Not roles.ContainsKey(item.Name) Then
                roles(item.Name) = New List(Of String)()
            End If
            roles(item.Name).AddRange(itemRoles)
        End If
        For Each child In item.Children
            CollectRoles(child, roles)
        Next
    End Sub

    ''' <summary>
    ''' Lowercased lookup. Other names return an empty list and are skipped by CollectRoles.
    ''' </summary>
    Private Function GetRoles(item As TreeItem) As List(Of String)
        Dim result = New List(Of String)()
        Select Case item.Name.ToLower
            Case "function"
                result.Add($"Role: Transform")
            Case "match"
                result.Add($"Role: Cleanse")
            Case "text"
                result.Add($"Role: Persist")
        End Select
        Return result
    End Function

End Class
