''' <summary>
''' Tests CallTreeTracker through its public calls. RunLevelOne yields a three-level chain, and
''' AddSampleItem and CloseCurrentItem add and end single roots. The tests check the text reports,
''' the name analyses and the message boxes against exact strings, which are built from the tracker
''' type's namespace and assembly-qualified name.
''' </summary>
Public Class CallTreeTrackerTests

    ''' <summary>
    ''' The RunLevelOne chain alternates these two values: the root is named Space with description
    ''' Full, the child is named Full with description Space, and the grandchild is named like the
    ''' root.
    ''' </summary>
    Private Shared ReadOnly Space As String = GetType(CallTreeTracker).Namespace
    Private Shared ReadOnly Full As String = GetType(CallTreeTracker).AssemblyQualifiedName

    <Fact>
    Public Sub RunLevelOneBuildsAClosedChainAndCloseCurrentItemEndsARoot()
        Dim tracker As New CallTreeTracker()
        tracker.RunLevelOne()
        tracker.AddSampleItem()
        tracker.CloseCurrentItem()
        tracker.AddSampleItem()
        ' After the closed chain, each sample item becomes a separate childless root, so there are
        ' three leaves: the chain's path joined by dashes, then each lone root's name.
        Assert.Equal({$"{Space}-{Full}-{Space}", Space, Space}, tracker.GetLeafPaths())
        ' One item a level: the bar is twice the level, at least one block.
        Assert.Equal({"📈 Statistics Summary", "=========================",
                      $"📋 {Space}: █ ({Full})", $"└─ 📋 {Full}: ██ ({Space})", $"└─ └─ 📋 {Space}: ████ ({Full})",
                      $"📋 {Space}: █ ({Full})", $"📋 {Space}: █ ({Full})", ""}, Lines(tracker.BuildStatistics()))
    End Sub

    <Fact>
    Public Sub ReportsShowTheItemsInTheirShape()
        Dim tracker As New CallTreeTracker()
        tracker.RunLevelOne()
        Assert.Equal({"💾 Memory Usage Information", "===================================",
                      $"{Space} ({Full})", $"└─ {Full} ({Space})", $"└─ └─ {Space} ({Full})", ""}, Lines(tracker.BuildTreeDiagram()))
        Dim boxes = tracker.BuildTreeStructure()
        ' Contains matches a substring, so the two spaces before the folder only bound its indent
        ' from below, while each line after a newline must start exactly as written.
        Assert.Contains($"  📁 {Space}{Environment.NewLine}   📄 {Full}{Environment.NewLine}   📊 Children: 0{Environment.NewLine}   👶 Has Children:", boxes)
        Assert.Contains($"      📁 {Space}", boxes)
        Assert.Equal($"'{Space}': 2 lần", Lines(tracker.BuildKeyFrequency())(2))
        Assert.Equal($"{Space} ██ (2)", Lines(tracker.BuildKeywordChart())(2))
        Assert.Equal({"# Số Lượt lặp lại của từ", "", ""}, Lines(tracker.BuildRoleReport()))
        Dim visits As New List(Of String)
        ' VisitAll calls the given routine once per line: one Name line per item from root down,
        ' then one Children line per item in the same order.
        tracker.VisitAll(AddressOf visits.Add)
        Assert.Equal({$"Name: {Space}, Desc: {Full}", $"Name: {Full}, Desc: {Space}", $"Name: {Space}, Desc: {Full}",
                      $"Children {Space}", $"Children {Full}", $"Children {Space}"}, visits)
        ' About four items in nine get a save line; with 40 roots some do.
        Dim many As New CallTreeTracker()
        For i = 1 To 40
            many.AddSampleItem()
            many.CloseCurrentItem()
        Next
        ' Console output is swapped for a StringWriter and restored in Finally, so a throw inside
        ' WriteConsoleLog cannot leave later tests writing into this log.
        Dim original = Console.Out
        Dim log As New StringWriter()
        Console.SetOut(log)
        Try
            many.WriteConsoleLog()
        Finally
            Console.SetOut(original)
        End Try
        Dim logged = Lines(log.ToString()).Where(Function(line) line <> "").ToArray()
        Assert.Equal("🔴 console log !", logged(0))
        ' The log holds at least the header and one save line, and at most one save line per root,
        ' so 1 + 40 = 41; at about four in nine, some 18 are expected.
        Assert.InRange(logged.Length, 2, 41)
        For Each line In logged.Skip(1)
            Assert.Matches($"^Save: .+ : {Space}$", line)
        Next
    End Sub

    <Fact>
    Public Sub AnalysesFollowTheirRules()
        Dim tracker As New CallTreeTracker()
        tracker.AddSampleItem()
        ' A lone root: no child, so its base values stand.
        Assert.Equal({Space}, tracker.FindRootNames())
        Assert.Equal(0.5, tracker.GetImportance()(Space))
        Assert.Equal(0.6, tracker.GetHealthScores()(Space))
        tracker.CloseCurrentItem()
        tracker.RunLevelOne()
        ' The name of the roots also stands as a grandchild, so no name is a root name only.
        Assert.Empty(tracker.FindRootNames())
        Assert.Equal({Space}, tracker.FindRepeatedNames())
        Assert.Equal(New Dictionary(Of String, Integer) From {{Space, 3}, {Full, 1}}, tracker.CountNames())
        Assert.Equal(New Dictionary(Of String, Integer) From {{Space, 3}, {Full, 1}}, tracker.GetWeights())
        Dim children = tracker.GetChildNameMap()
        Assert.Equal({Full}, children(Space))
        Assert.Equal({Space}, children(Full))
        Assert.Empty(tracker.FindDuplicateLibraries())
        ' The second root has a child, and it is the later one with that name.
        Assert.Equal(0.5 + 367, tracker.GetImportance()(Space))
        ' The precision argument rounds both sides to six decimals, because 0.6 + 26 need not be
        ' exact in binary; 0.5 + 367 is exact, so it is compared directly.
        Assert.Equal(0.6 + 26, tracker.GetHealthScores()(Space), 6)
        ' Nested items are scored too.
        Assert.Equal(0.5 + 367, tracker.GetImportance()(Full))
        Assert.Equal(0.6 + 26, tracker.GetHealthScores()(Full), 6)
        ' Ten roots share one name; more than one of them is almost always slow.
        Dim same As New CallTreeTracker()
        For i = 1 To 10
            same.AddSampleItem()
            same.CloseCurrentItem()
        Next
        ' Assert.All also passes on an empty result, so this only checks that any slow entry has
        ' the shared name and takes over 500 ms.
        Assert.All(same.FindSlowItems(), Sub(entry)
                                            Assert.Equal(Space, entry.Key)
                                            Assert.True(entry.Value.TotalMilliseconds > 500)
                                        End Sub)
    End Sub

    <Fact>
    Public Sub MessageBoxesShowTheTree()
        Dim tracker As New CallTreeTracker()
        tracker.RunLevelOne()
        Dim shown As New List(Of String)
        ' A WinForms timer ticks on the UI thread, and message boxes run their own message loop,
        ' so ticks still fire while a box is open and close it.
        Dim closer As New Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    ' ToList copies the open forms first, because closing a form
                                    ' while enumerating Application.OpenForms would change that
                                    ' collection.
                                    For Each box As Form In Application.OpenForms.Cast(Of Form).ToList()
                                        ' Mono draws the message itself and keeps it in this field.
                                        Dim text = box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)
                                        shown.Add($"{box.Text}: {text}")
                                        box.Close()
                                    Next
                                End Sub
        closer.Start()
        Try
            tracker.ShowTreeData()
            tracker.ShowMemoryUsage()
            tracker.ProcessInParallel()
            tracker.ValidateNames("check")
        Finally
            closer.Stop()
        End Try
        Assert.Equal(3, shown.Count)
        Assert.Equal({"Tree Data: 📋 Dữ liệu hiện tại", "================================", $"{Space} - {Full} (C: 0)",
                      $"  {Full} - {Space} (C: 1)", $"    {Space} - {Full} (C: 2)", ""}, Lines(shown(0)))
        Assert.Matches("^Memory usage: Memory allocated: [\d.,E+-]+ kb$", shown(1))
        Assert.Equal("process: Doneeeeee..!!", shown(2))
    End Sub

    ''' <summary>
    ''' StringSplitOptions.None keeps empty entries, so a trailing newline becomes the final empty
    ''' string that the expected arrays include.
    ''' </summary>
    Private Shared Function Lines(text As String) As String()
        Return text.Split({Environment.NewLine}, StringSplitOptions.None)
    End Function

End Class
