''' <summary>
''' Prints sample results: a palindrome check, a Roman numeral value, then a call tree built by
''' RunLevelOne, its diagram and its leaf paths.
''' </summary>
Module Program

    Sub Main()
        Dim functions As New c1B6()
        Console.WriteLine("IsPalindrome(""Never odd or even""): " & functions.IsPalindrome("Never odd or even"))
        Console.WriteLine("RomanToInteger(""MCMXCIV""): " & functions.RomanToInteger("MCMXCIV"))

        Dim tracker As New CallTreeTracker()
        tracker.RunLevelOne()
        Console.WriteLine(tracker.BuildTreeDiagram())
        Console.WriteLine("Leaf paths: " & String.Join(", ", tracker.GetLeafPaths()))
    End Sub

End Module
