''' <summary>
''' Tests c1B6's file, cipher, text, number, list and graph helpers against fixed inputs and exact
''' results. xUnit creates a new test class instance for each test, so each test gets its own c1B6
''' from the field.
''' </summary>
Public Class c1B6Tests

    Private ReadOnly functions As New c1B6()

    <Fact>
    Public Sub LoadSaveAndFileExistsWorkOnFiles()
        ' GetTempFileName creates an empty file, while the output path is a fresh name that Save
        ' creates.
        Dim input = Path.GetTempFileName()
        Dim output = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Try
            File.WriteAllLines(input, {"first", "second"})
            functions.Load(input)
            ' Nothing was parsed, so Save writes an empty file.
            functions.Save(output)
            Assert.True(functions.FileExists(output))
            Assert.Empty(File.ReadAllLines(output))
            Assert.Equal(0, functions.GetCounter())
            Assert.False(functions.FileExists(output & ".missing"))
            Assert.Throws(Of FileNotFoundException)(Sub() functions.Load(output & ".missing"))
        Finally
            File.Delete(input)
            File.Delete(output)
        End Try
    End Sub

    <Fact>
    Public Sub EncryptThenDecryptWithTheSameKeyGivesTheTextBack()
        Dim cipher = functions.Encrypt("Hello, World!", "key")
        Assert.NotEqual("Hello, World!", cipher)
        Assert.Equal("Hello, World!", functions.Decrypt(cipher, "key"))
        Assert.NotEqual("Hello, World!", functions.Decrypt(cipher, "other"))
    End Sub

    <Fact>
    Public Sub TextFunctions()
        Assert.True(functions.IsPalindrome("A man, a plan, a canal: Panama"))
        Assert.False(functions.IsPalindrome("palindrome"))
        Assert.True(functions.AreAnagrams("Listen", "Silent"))
        ' The trailing ! counts, so non-letters are not dropped here as they are for palindromes.
        Assert.False(functions.AreAnagrams("listen", "silent!"))
        Assert.False(functions.AreAnagrams("aab", "abb"))
        ' Words are lowercased and stripped of punctuation, so The and the both count as the.
        Assert.Equal(New Dictionary(Of String, Integer) From {{"the", 2}, {"cat", 1}, {"dog", 1}}, functions.CountWords("The cat, the dog."))
        ' Each run is written as its count, then its character, so aaa gives 3a.
        Assert.Equal("3a1b2c", functions.RunLengthEncode("aaabcc"))
        Assert.Equal("", functions.RunLengthEncode(""))
        ' Case is kept, z wraps to a, and punctuation passes through unchanged.
        Assert.Equal("Bcd, Yza!", functions.EncryptCaesarCipher("Abc, Xyz!", 1))
        Assert.Equal("Abc, Xyz!", functions.DecryptCaesarCipher("Bcd, Yza!", 1))
        Assert.Equal("bc", functions.LongestCommonSubstring("abcd", "zbc"))
        Assert.Equal("", functions.LongestCommonSubstring("abc", "xyz"))
        ' Going from kitten to sitting needs three edits: substitute k→s and e→i, then insert g.
        Assert.Equal(3, functions.LevenshteinDistance("kitten", "sitting"))
        Assert.Equal(3, functions.CalculateLevenshteinDistance("kitten", "sitting"))
        Assert.Equal(2, functions.CalculateLevenshteinDistance("", "ab"))
        ' The order is checked, not only the set, so cba must come before cab.
        Assert.Equal({"abc", "acb", "bac", "bca", "cba", "cab"}, functions.GetPermutations("abc"))
        Assert.Equal("xxx", functions.RepeatCharacter("x"c, 3))
    End Sub

    <Fact>
    Public Sub NumberFunctions()
        Assert.Equal(120, functions.Factorial(5))
        Assert.Equal(1, functions.Factorial(0))
        Assert.Equal("1010", functions.ConvertToBinary(10))
        Assert.Equal({0, 1, 1, 2, 3}, functions.Fibonacci(5))
        ' An even count averages the middle two of the sorted list: (2 + 3) / 2 = 2.5.
        Assert.Equal(2.5, functions.CalculateMedian(New List(Of Integer) From {4, 1, 3, 2}))
        Assert.Equal(3.0, functions.CalculateMedian(New List(Of Integer) From {5, 3, 1}))
        Assert.Equal({2, 3, 5, 7, 11, 13}, functions.SieveOfEratosthenes(13))
        Assert.Equal({False, True, True, False, False}, {1, 2, 3, 9, 15}.Select(AddressOf functions.IsPrime))
        Assert.Equal(6, functions.GreatestCommonDivisor(12, 18))
        Assert.Equal(36, functions.LeastCommonMultiple(12, 18))
        Assert.Equal(255, functions.HexToInt("FF"))
        Assert.Equal(6, functions.SumOfDigits(-123))
        Assert.Equal(32.0, functions.Power(2, 5))
        ' A negative exponent gives the reciprocal: 1 / 2^3 = 0.125.
        Assert.Equal(0.125, functions.Power(2, -3))
        Assert.Equal(1994, functions.RomanToInteger("MCMXCIV"))
        Assert.Equal(3.0, functions.CalculateRoot(27, 3), 5)
        Assert.Equal({2, 2, 3, 7}, functions.PrimeFactors(84))
        ' Each decimal digit becomes four bits: 5 → 0101 and 9 → 1001.
        Assert.Equal("01011001", functions.ToBcd(59))
        ' 1900 is divisible by 100 but not by 400, so it is not a leap year.
        Assert.Equal({True, False, True, False}, {2024, 1900, 2000, 2023}.Select(AddressOf functions.IsLeapYear))
        Assert.Equal(2, functions.HammingDistance(1, 4))
        ' -1 has all 32 bits set, so every bit differs from 0.
        Assert.Equal(32, functions.HammingDistance(-1, 0))
        ' With capacity 4, weights 1 + 3 give 15 + 20 = 35, which beats the single weight-4 item's
        ' 30.
        Assert.Equal(35, functions.Knapsack(New List(Of Integer) From {1, 3, 4}, New List(Of Integer) From {15, 20, 30}, 4))
    End Sub

    <Fact>
    Public Sub LongestIncreasingSubsequenceCountsEveryElementOfTheRun()
        Assert.Equal(1, functions.LongestIncreasingSubsequence(New List(Of Integer) From {7}))
        Assert.Equal(3, functions.LongestIncreasingSubsequence(New List(Of Integer) From {1, 2, 3}))
        Assert.Equal(4, functions.LongestIncreasingSubsequence(New List(Of Integer) From {10, 9, 2, 5, 3, 7, 101, 18}))
    End Sub

    <Fact>
    Public Sub QuickSelectAndMovingAverageCheckTheirInput()
        Assert.Equal(1, functions.QuickSelect(New List(Of Integer) From {3, 1, 2}, 1))
        ' k counts from 1: sorted, the list is 1, 3, 5, 7, 9, so the fourth is 7.
        Assert.Equal(7, functions.QuickSelect(New List(Of Integer) From {9, 7, 1, 5, 3}, 4))
        Assert.Throws(Of ArgumentException)(Sub() functions.QuickSelect(New List(Of Integer)(), 1))
        ' A window of 2 over four values gives 4 − 2 + 1 = 3 averages.
        Assert.Equal({1.5, 2.5, 3.5}, functions.MovingAverage(New List(Of Double) From {1, 2, 3, 4}, 2))
        Assert.Throws(Of ArgumentException)(Sub() functions.MovingAverage(New List(Of Double)(), 1))
    End Sub

    <Fact>
    Public Sub GraphFunctions()
        Dim graph As New Dictionary(Of Integer, List(Of Integer)) From {
            {1, New List(Of Integer) From {2, 3}}, {2, New List(Of Integer) From {4}},
            {3, New List(Of Integer) From {4}}, {4, New List(Of Integer) From {5}},
            {5, New List(Of Integer)()}, {6, New List(Of Integer) From {1}}}
        Assert.Equal({1, 2, 4, 5}, functions.FindPath(graph, 1, 5))
        ' Node 6 points to 1, but no edge leads back to 6, so there is no path.
        Assert.Null(functions.FindPath(graph, 1, 6))

        Dim square As Integer(,) = {{0, 1, 0, 1}, {1, 0, 1, 0}, {0, 1, 0, 1}, {1, 0, 1, 0}}
        Dim triangle As Integer(,) = {{0, 1, 1}, {1, 0, 1}, {1, 1, 0}}
        ' The square is a four-cycle that splits into even and odd nodes, while the triangle's odd
        ' cycle cannot be two-coloured.
        Assert.True(functions.IsBipartite(square))
        Assert.False(functions.IsBipartite(triangle))

        Dim grid As Char(,) = {{"1"c, "1"c, "0"c, "0"c}, {"0"c, "1"c, "0"c, "1"c}, {"1"c, "0"c, "0"c, "1"c}}
        ' Only side-by-side cells join: the bottom-left 1 touches the top island diagonally yet
        ' stands alone, giving three islands.
        Assert.Equal(3, functions.CountIslands(grid))

        Dim maze = functions.GenerateMaze(4, 3)
        Assert.Equal({4, 3}, {maze.GetLength(0), maze.GetLength(1)})
        Assert.All(maze.Cast(Of Integer), Sub(cell) Assert.Equal(1, cell))
    End Sub

End Class
