' Reads a text file's lines, replaces each line that matches a pattern with a formatted rewrite,
' writes the result to another file and counts the rewritten lines. Run drives Load, Parse and
' Save in that order and then prints the count. Parse fills the translations table on its first
' call, reads data set by Load and appends to files, which Save writes; nothing clears files or
' counter, so both keep growing across repeated Parse calls on one instance. The other public
' methods are standalone string, number, graph and grid helpers that share no state with that
' pipeline and call only each other.
Imports System.Text
Imports System.Text.RegularExpressions

Public Class c1B6
    ''' <summary>
    ''' Output lines in input order; only Parse adds to this list and Save writes it out.
    ''' </summary>
    Private files As List(Of String)
    ''' <summary>
    ''' Input lines; each Load replaces the whole list, and Parse reads it without changing it.
    ''' </summary>
    Private data As List(Of String)
    ''' <summary>
    ''' Number of lines Parse has rewritten, summed over every Parse call on this instance.
    ''' </summary>
    Private counter As Integer
    ''' <summary>
    ''' Its J dictionary maps a key to a composite format string, which Translit fills with one
    ''' argument.
    ''' </summary>
    Private translations As New m8JYy64.q9JTs1y.e2M8WyJ.d7L5Qsm.TranslationTable()

    ''' <summary>
    ''' Starts with empty lists and a zero count, so Parse before Load adds nothing and Save would
    ''' then write an empty file.
    ''' </summary>
    Public Sub New()
        ' A fresh dictionary with the default comparer, so keys match by exact, case-sensitive
        ' text. The first Parse fills it through LoadTranslations.
        Me.translations.J = New Dictionary(Of String, String)()

        Me.files = New List(Of String)()
        Me.data = New List(Of String)()
        Me.counter = 0
    End Sub

    ''' <summary>
    ''' Dictionary.Add throws ArgumentException on a duplicate key, so this may only run while J is
    ''' empty; the Count check in Parse ensures that on its one call path.
    ''' </summary>
    Private Sub LoadTranslations()
        translations.J.Add(m8JYy64.q9JTs1y.e2M8WyJ.d7L5Qsm.Fw43Xis(2, 1171305734, Nothing, 4), m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.p9KPj4m(1300133694, Nothing, 2))
        translations.J.Add(m8JYy64.q9JTs1y.e2M8WyJ.Sf06Ria(Nothing, 4, 432816878, 0), m8JYy64.q9JTs1y.e2M8WyJ.d7L5Qsm.Fw43Xis(8, 1171305786, Nothing, 15))
        translations.J.Add(m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.We0t6YQ(GetType(p6RGb9t.Yd82XcK), 8, 833584918), m8JYy64.q9JTs1y.e2M8WyJ.Sf06Ria(Nothing, 12, 432816870, 0))
        translations.J.Add(m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.p9KPj4m(1300133715, Nothing, 8), m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.We0t6YQ(GetType(Yy71Z.w2P7), 4, 833584898))
    End Sub

    ''' <summary>
    ''' Regex.IsMatch succeeds on a match anywhere in the line unless the pattern anchors itself;
    ''' lines from ReadAllLines are never null, so the null-argument exception cannot arise from
    ''' Parse.
    ''' </summary>
    Private Function IsCyrillic(ByVal input As String) As Boolean
        Return Regex.IsMatch(input, m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.We0t6YQ(GetType(Transform(Of ,)), 7, 833584984))
    End Function

    ''' <summary>
    ''' A known symbol selects its own format string and an unknown one falls back to a fixed
    ''' format; either way defResult fills placeholder {0}. String.Format throws FormatException if
    ''' the chosen format refers to an index above {0} or has unbalanced braces.
    ''' </summary>
    Private Function Translit(ByVal symbol As String, ByVal defResult As String) As String
        Dim s As String

        If Me.translations.J.ContainsKey(symbol) Then
            s = String.Format(Me.translations.J(symbol), defResult)
        Else
            s = String.Format(m8JYy64.q9JTs1y.e2M8WyJ.Sf06Ria(Nothing, 1, 432816817, 7), defResult)
        End If

        Return s
    End Function

    ''' <summary>
    ''' A missing file raises FileNotFoundException carrying the path before any read; other IO
    ''' failures from ReadAllLines propagate unchanged. Line breaks are stripped from each line.
    ''' </summary>
    Public Sub Load(ByVal path As String)
        If Not System.IO.File.Exists(path) Then
            Throw New System.IO.FileNotFoundException(m8JYy64.q9JTs1y.e2M8WyJ.d7L5Qsm.Fw43Xis(2, 1171305882, Nothing, 10), path)
        End If
        Me.data = System.IO.File.ReadAllLines(path).ToList()
    End Sub

    ''' <summary>
    ''' Each matching line becomes Translit's output for one fixed key, with ParseType's capture as
    ''' the argument, and is counted; every other line is copied unchanged, so each call adds
    ''' exactly as many lines to files as data holds.
    ''' </summary>
    Public Sub Parse()
        If Me.translations.J.Count = 0 Then Me.LoadTranslations()
        For Each str As String In Me.data
            If IsCyrillic(str) Then
                Me.files.Add(Translit(m8JYy64.q9JTs1y.e2M8WyJ.d7L5Qsm.Fw43Xis(7, 1171305731, Nothing, 2), Me.ParseType(str)))
                Me.counter += 1
            Else
                Me.files.Add(str)
            End If
        Next
    End Sub

    ''' <summary>
    ''' File.WriteAllLines creates or overwrites the target, writing one entry per line; because
    ''' files accumulates, two Parse calls before one Save write both passes.
    ''' </summary>
    Public Sub Save(ByVal path As String)
        System.IO.File.WriteAllLines(path, Me.files)
    End Sub

    ''' <summary>
    ''' The first capture group of the first match, trimmed, is returned; with no match, or no group
    ''' 1 in the pattern, the result is an empty string, which Translit then formats as an empty
    ''' argument.
    ''' </summary>
    Private Function ParseType(ByVal str As String) As String
        Dim result As Match = Regex.Match(str, m8JYy64.q9JTs1y.e2M8WyJ.Sf06Ria(Nothing, 11, 432816810, 6))
        Dim s As String = If(result.Success, result.Groups(1).Value.Trim(), String.Empty)
        Return s
    End Function

    Public Function GetCounter() As Integer
        Return Me.counter
    End Function

    Public Function FileExists(ByVal path As String) As Boolean
        Return System.IO.File.Exists(path)
    End Function

    ''' <summary>
    ''' Save must follow Parse, since files is empty until Parse has run.
    ''' </summary>
    Public Sub Run()
        Console.WriteLine(m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.We0t6YQ(GetType(p6RGb9t.Ja6k0S2(Of ).b2RBm6c), 2, 833585014))

        Try
            Dim inputPath As String = m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.We0t6YQ(GetType(m8JYy64.Sx10Xfi), 4, 833585038)
            Dim outputPath As String = m8JYy64.q9JTs1y.e2M8WyJ.Sf06Ria(Nothing, 15, 432816654, 1)
            Me.Load(inputPath)
            Me.Parse()
            Me.Save(outputPath)
            Console.WriteLine(String.Format(m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.We0t6YQ(GetType(o2Q5JrR.p1C8DrY), 7, 833585030), Me.GetCounter()))

            Console.WriteLine(m8JYy64.q9JTs1y.e2M8WyJ.d7L5Qsm.Fw43Xis(0, 1171305553, Nothing, 3))
        Catch ex As Exception
            ' Every failure from Load, Parse or Save, including the missing-file case, ends here
            ' with only its Message printed, so callers of Run never see an exception.
            Console.WriteLine(String.Format(m8JYy64.q9JTs1y.e2M8WyJ.Sf06Ria(Nothing, 6, 432816700, 7), ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Each character's UTF-16 code is XORed with the key character at the same position modulo the
    ''' key length, so a three-character key repeats every three characters; the result is UTF-8
    ''' encoded and then Base64 encoded. For example 'A' (65) XOR 'B' (66) gives 3. An empty key
    ''' makes i Mod 0 throw DivideByZeroException.
    ''' </summary>
    Public Function Encrypt(ByVal plainText As String, ByVal key As String) As String
        Dim builder As New StringBuilder()
        Dim num As Integer = plainText.Length - 1
        Dim i As Integer = 0
        While i <= num
            builder.Append(Convert.ToChar(AscW(plainText(i)) Xor AscW(key(i Mod key.Length))))
            i += 1
        End While

        Return Convert.ToBase64String(Encoding.UTF8.GetBytes(builder.ToString()))
    End Function

    ''' <summary>
    ''' Undoes Base64 and then UTF-8, and applies the same position-wise XOR, since XORing again
    ''' with the same key code restores the original: 3 XOR 66 is 65. Invalid Base64 throws
    ''' FormatException.
    ''' </summary>
    Public Function Decrypt(ByVal cipherText As String, ByVal key As String) As String
        Dim bytes As Byte() = Convert.FromBase64String(cipherText)
        Dim str As String = Encoding.UTF8.GetString(bytes)
        Dim builder As New StringBuilder()
        Dim num As Integer = str.Length - 1
        Dim i As Integer = 0
        While i <= num
            builder.Append(Convert.ToChar(AscW(str(i)) Xor AscW(key(i Mod key.Length))))
            i += 1
        End While
        Return builder.ToString()
    End Function

    ''' <summary>
    ''' Each of the length characters is drawn independently from chars with one Random instance;
    ''' zero or negative length returns an empty string.
    ''' </summary>
    Public Function GenerateRandomString(ByVal length As Integer) As String
        Dim chars As String = m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.p9KPj4m(1300133775, Nothing, 4)
        Dim randomizer As New Random()
        Dim builder As New StringBuilder()
        Dim num As Integer = length
        Dim i As Integer = 1
        While i <= num
            builder.Append(chars(randomizer.Next(chars.Length)))
            i += 1
        End While
        Return builder.ToString()
    End Function

    ''' <summary>
    ''' matrix(i, j) holds the length of the common run ending at s1(i-1) and s2(j-1); row and
    ''' column 0 stay zero as the base case. For "abcde" and "xbcdy" the run "bcd" ends at i = 4
    ''' with length 3, so Substring(1, 3) gives "bcd". Only a strictly longer run replaces the best,
    ''' so the earliest longest run in s1 wins; with no common character the result is an empty
    ''' string.
    ''' </summary>
    Public Function LongestCommonSubstring(ByVal s1 As String, ByVal s2 As String) As String
        Dim length1 As Integer = s1.Length
        Dim length2 As Integer = s2.Length
        Dim matrix As Integer(,) = New Integer(length1, length2) {}
        Dim maxLength As Integer = 0
        Dim endIndex As Integer = 0

        For i As Integer = 1 To length1
            For j As Integer = 1 To length2
                If s1(i - 1) = s2(j - 1) Then
                    matrix(i, j) = matrix(i - 1, j - 1) + 1
                    If matrix(i, j) > maxLength Then
                        maxLength = matrix(i, j)
                        endIndex = i
                    End If
                Else
                    matrix(i, j) = 0
                End If
            Next
        Next

        Return s1.Substring(endIndex - maxLength, maxLength)
    End Function

    ''' <summary>
    ''' The loop runs i one past the last index so the final run is flushed: "aaab" gives "3a" when
    ''' 'b' breaks the run and "1b" at the end, producing "3a1b". Runs longer than nine produce
    ''' multi-digit counts such as "12a"; empty input returns an empty string.
    ''' </summary>
    Public Function RunLengthEncode(ByVal input As String) As String
        Dim builder As New StringBuilder()
        Dim count As Integer = 1

        For i As Integer = 1 To input.Length
            If i < input.Length AndAlso input(i) = input(i - 1) Then
                count += 1
            Else
                builder.Append(count.ToString() & input(i - 1))
                count = 1
            End If
        Next

        Return builder.ToString()
    End Function

    ''' <summary>
    ''' Only text inside matches is used: group 1 is parsed as the repeat count and group 2 is
    ''' appended that many times. Integer.Parse throws if group 1 holds no integer.
    ''' </summary>
    Public Function RunLengthDecode(ByVal input As String) As String
        Dim builder As New StringBuilder()
        Dim parser As New Regex(m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.p9KPj4m(1300133832, Nothing, 2))
        Dim matches As MatchCollection = parser.Matches(input)

        For Each item As Match In matches
            Dim count As Integer = Integer.Parse(item.Groups(1).Value)
            Dim value As String = item.Groups(2).Value
            For i As Integer = 1 To count
                builder.Append(value)
            Next
        Next

        Return builder.ToString()
    End Function

    Public Function RepeatCharacter(ByVal c As Char, ByVal count As Integer) As String
        Return New String(c, count)
    End Function

    Public Function IsValidFormat(ByVal input As String) As Boolean
        Dim pattern As String = m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.We0t6YQ(GetType(p6RGb9t.TermCounter), 0, 833585063)
        Return Regex.IsMatch(input, pattern)
    End Function

    ''' <summary>
    ''' Any n of 1 or less, negatives included, returns 1; 5 gives 5 * 4 * 3 * 2 * 1 = 120.
    ''' </summary>
    Public Function Factorial(ByVal n As Integer) As Integer
        Dim result As Integer
        If n <= 1 Then
            result = 1
        Else
            result = n * Me.Factorial(n - 1)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Convert.ToString with base 2 writes negatives in two's complement, so -1 becomes thirty-two
    ''' ones.
    ''' </summary>
    Public Function ConvertToBinary(ByVal number As Integer) As String
        Return Convert.ToString(number, 2)
    End Function

    ''' <summary>
    ''' Seeds with 0 and 1, then appends until the list holds count items: 5 gives 0, 1, 1, 2, 3.
    ''' Counts below 3 skip the loop and return both seeds.
    ''' </summary>
    Public Function Fibonacci(ByVal count As Integer) As List(Of Integer)
        Dim values As List(Of Integer) = New List(Of Integer)() From {0, 1}
        Dim num As Integer = count - 1
        For i As Integer = 2 To num
            values.Add(values(i - 1) + values(i - 2))
        Next
        Return values
    End Function

    ''' <summary>
    ''' List.Sort reorders the caller's list. For {7, 1, 5, 3} the sorted middle pair is 3 and 5 at
    ''' num - 1 and num = 2, and / yields 4.0; an odd count returns the single middle item.
    ''' </summary>
    Public Function CalculateMedian(ByVal numbers As List(Of Integer)) As Double
        numbers.Sort()

        Dim num As Integer = numbers.Count \ 2
        Return If(numbers.Count Mod 2 = 0, (numbers(num - 1) + numbers(num)) / 2, CDbl(numbers(num)))
    End Function

    ''' <summary>
    ''' Words are split on spaces, commas and periods with empty pieces dropped, then lowercased so
    ''' "The" and "the" share one entry.
    ''' </summary>
    Public Function CountWords(ByVal s As String) As Dictionary(Of String, Integer)
        Dim words As String() = s.Split(New Char() {" "c, ","c, "."c}, StringSplitOptions.RemoveEmptyEntries)
        Dim result As New Dictionary(Of String, Integer)()

        For Each item As String In words
            Dim word As String = item.ToLower().Trim()
            If result.ContainsKey(word) Then
                result(word) = result(word) + 1
            Else
                result(word) = 1
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' Trial division stops at the square root rounded by CInt, which never falls below its floor,
    ''' so no divisor is missed. For 25 the bound is 5 and 25 Mod 5 = 0 gives False; for 2 the bound
    ''' is 1, the loop is skipped and the result is True.
    ''' </summary>
    Public Function IsPrime(ByVal n As Integer) As Boolean
        Dim flag As Boolean
        If n <= 1 Then
            flag = False
        Else
            Dim num As Integer = CInt(Math.Sqrt(CDbl(n)))
            Dim num1 As Integer = 2
            While num1 <= num
                If n Mod num1 = 0 Then
                    flag = False
                    Return flag
                End If

                num1 += 1
            End While
            flag = True
        End If
        Return flag
    End Function

    ''' <summary>
    ''' Needs n of at least 1 so that index 1 exists. Crossing starts at i * i because smaller
    ''' multiples were already removed by smaller primes; for n = 10 the pass for 2 removes 4, 6, 8,
    ''' 10, the pass for 3 removes 9, leaving 2, 3, 5, 7.
    ''' </summary>
    Public Function SieveOfEratosthenes(ByVal n As Integer) As List(Of Integer)
        Dim flags As New BitArray(n + 1, True)
        flags(0) = False
        flags(1) = False
        Dim num As Integer = CInt(Math.Sqrt(CDbl(n)))
        For i As Integer = 2 To num
            If flags(i) Then
                For j As Integer = i * i To n Step i
                    flags(j) = False
                Next
            End If
        Next

        Dim primes As New List(Of Integer)()
        For k As Integer = 2 To n
            If flags(k) Then
                primes.Add(k)
            End If
        Next

        Return primes
    End Function

    ''' <summary>
    ''' Euclid's algorithm: (48, 18) steps to (18, 12), (12, 6), (6, 0) and returns 6; with b = 0 it
    ''' returns a unchanged.
    ''' </summary>
    Public Function GreatestCommonDivisor(ByVal a As Integer, ByVal b As Integer) As Integer
        While b <> 0
            Dim temp As Integer = b
            b = a Mod b
            a = temp
        End While
        Return a
    End Function

    ''' <summary>
    ''' Base-16 parsing accepts an optional 0x prefix and reads eight digits as a 32-bit pattern, so
    ''' "FFFFFFFF" gives -1.
    ''' </summary>
    Public Function HexToInt(ByVal hex As String) As Integer
        Return Convert.ToInt32(hex, 16)
    End Function

    Public Function FormatInteger(ByVal number As Integer) As String
        Return number.ToString(m8JYy64.q9JTs1y.e2M8WyJ.d7L5Qsm.Fw43Xis(7, 1171305581, Nothing, 5))
    End Function

    ''' <summary>
    ''' Works on the absolute value, so -123 gives 6 and 0 gives 0; Math.Abs throws
    ''' OverflowException for Integer.MinValue.
    ''' </summary>
    Public Function SumOfDigits(ByVal number As Integer) As Integer
        Dim sum As Integer = 0
        Dim value As Integer = Math.Abs(number)
        While value > 0
            sum += value Mod 10
            value \= 10
        End While
        Return sum
    End Function

    ''' <summary>
    ''' Splits on single spaces and keeps empty pieces, so runs of spaces survive the join; letters
    ''' within each word are reversed while word order stays the same, so "abc de" yields "cba" and
    ''' "ed".
    ''' </summary>
    Public Function ReverseWords(ByVal input As String) As String
        Dim words As String() = input.Split(New Char() {" "c})
        Dim reversed As String() = Array.ConvertAll(Of String, String)(words, Function(word) New String(word.Reverse().ToArray()))
        Return String.Join(m8JYy64.q9JTs1y.e2M8WyJ.d7L5Qsm.Fw43Xis(7, 1171305577, input, 3), reversed)
    End Function

    ''' <summary>
    ''' Lowercasing and keeping only letters and digits makes "A man, a plan" compare as
    ''' "amanaplan"; a string with none left compares two empty sequences and returns True.
    ''' </summary>
    Public Function IsPalindrome(ByVal input As String) As Boolean
        Dim str As String = input.ToLower()
        Dim str1 As String = New String(str.Where(Function(x) Char.IsLetterOrDigit(x)).ToArray())
        Return str1.SequenceEqual(str1.Reverse())
    End Function

    ''' <summary>
    ''' Halving n bounds recursion depth by about log2(n). For 3^5, Power(3, 2) returns 9 and the
    ''' odd exponent gives 9 * 9 * 3 = 243; a negative n takes the reciprocal of the positive power.
    ''' </summary>
    Public Function Power(ByVal x As Double, ByVal n As Integer) As Double
        Dim num As Double
        If n = 0 Then
            num = 1
        Else
            If n < 0 Then
                num = 1 / Me.Power(x, -n)
            Else
                Dim num1 As Double = Me.Power(x, n \ 2)
                If n Mod 2 = 0 Then
                    num = num1 * num1
                Else
                    num = num1 * num1 * x
                End If
            End If
        End If
        Return num
    End Function

    ''' <summary>
    ''' Reads right to left and subtracts a numeral smaller than the one to its right: "MCMIV" goes
    ''' +5, -1, +1000, -100, +1000 for 1904. Any character outside the seven keys, lowercase
    ''' included, throws KeyNotFoundException; an empty string gives 0.
    ''' </summary>
    Public Function RomanToInteger(ByVal s As String) As Integer
        Dim values As New Dictionary(Of Char, Integer)() From {
            {"I"c, 1},
            {"V"c, 5},
            {"X"c, 10},
            {"L"c, 50},
            {"C"c, 100},
            {"D"c, 500},
            {"M"c, 1000}
        }
        Dim num As Integer = 0
        Dim num1 As Integer = 0
        Dim num2 As Integer = s.Length - 1
        While num2 >= 0
            Dim item As Integer = values(s(num2))
            If item < num1 Then
                num -= item
            Else
                num += item
            End If
            num1 = item
            num2 += -1
        End While
        Return num
    End Function

    ''' <summary>
    ''' Greedy from the largest value; symbols(i) is paired with values(i) by position, so both
    ''' arrays must stay aligned. 1994 takes 1000, 900, 90 and 4; zero or negative input returns an
    ''' empty string.
    ''' </summary>
    Public Function IntegerToRoman(ByVal number As Integer) As String
        Dim values As Integer() = New Integer() {1000, 900, 500, 400, 100, 90, 50, 40, 10, 9, 5, 4, 1}
        Dim symbols As String() = New String() {
            m8JYy64.q9JTs1y.e2M8WyJ.Sf06Ria(Nothing, number, 432816692, 2),
            m8JYy64.q9JTs1y.e2M8WyJ.Sf06Ria(Nothing, 15, 432816681, 3),
            m8JYy64.q9JTs1y.e2M8WyJ.Sf06Ria(Nothing, number, 432816682, 7),
            m8JYy64.q9JTs1y.e2M8WyJ.Sf06Ria(Nothing, number, 432816672, 1),
            m8JYy64.q9JTs1y.e2M8WyJ.Sf06Ria(Nothing, 13, 432816678, 2),
            m8JYy64.q9JTs1y.e2M8WyJ.Sf06Ria(Nothing, number, 432817112, 0),
            m8JYy64.q9JTs1y.e2M8WyJ.Sf06Ria(Nothing, number, 432817105, 2),
            m8JYy64.q9JTs1y.e2M8WyJ.Sf06Ria(Nothing, 9, 432817106, 5),
            m8JYy64.q9JTs1y.e2M8WyJ.d7L5Qsm.Fw43Xis(6, 1171305580, Nothing, 12),
            m8JYy64.q9JTs1y.e2M8WyJ.Sf06Ria(Nothing, number, 432817098, 0),
            m8JYy64.q9JTs1y.e2M8WyJ.Sf06Ria(Nothing, 7, 432817096, 5),
            m8JYy64.q9JTs1y.e2M8WyJ.Sf06Ria(Nothing, 3, 432817094, 7),
            m8JYy64.q9JTs1y.e2M8WyJ.Sf06Ria(Nothing, number, 432817088, 4)
        }
        Dim builder As New StringBuilder()

        For i As Integer = 0 To values.Length - 1
            While number >= values(i)
                builder.Append(symbols(i))
                number -= values(i)
            End While
        Next

        Return builder.ToString()
    End Function

    ''' <summary>
    ''' k is a 1-based rank, so k = 1 asks for the smallest value. Partition reorders the caller's
    ''' list. For {7, 2, 9, 4} and k = 2, the first partition around 4 leaves {2, 4, 9, 7} with the
    ''' pivot at index 1, which equals k - 1, so the result is 4.
    ''' </summary>
    Public Function QuickSelect(ByVal numbers As List(Of Integer), ByVal k As Integer) As Integer
        If numbers Is Nothing OrElse numbers.Count = 0 Then
            Throw New ArgumentException(m8JYy64.q9JTs1y.e2M8WyJ.Sf06Ria(Nothing, k, 432817149, 5))
        End If

        If k < 1 OrElse k > numbers.Count Then
            Throw New ArgumentOutOfRangeException(m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.We0t6YQ(GetType(o2Q5JrR.a3C2Pbq), 4, 833585142))
        End If

        Return Me.QuickSelectRecursive(numbers, 0, numbers.Count - 1, k - 1)
    End Function

    ''' <summary>
    ''' Partition leaves the pivot at its final sorted index, so only the side containing k needs
    ''' searching; a one-element range is the answer.
    ''' </summary>
    Private Function QuickSelectRecursive(ByVal numbers As List(Of Integer), ByVal low As Integer, ByVal high As Integer, ByVal k As Integer) As Integer
        Dim num As Integer
        If low <> high Then
            Dim pivotIndex As Integer = Me.Partition(numbers, low, high)
            If k = pivotIndex Then
                num = numbers(k)
            ElseIf k < pivotIndex Then
                num = Me.QuickSelectRecursive(numbers, low, pivotIndex - 1, k)
            Else
                num = Me.QuickSelectRecursive(numbers, pivotIndex + 1, high, k)
            End If
        Else
            num = numbers(low)
        End If
        Return num
    End Function

    ''' <summary>
    ''' Lomuto scheme: the last element is the pivot, items no greater than it are swapped to the
    ''' front, and the pivot is swapped into storeIndex, which is returned.
    ''' </summary>
    Private Function Partition(ByVal numbers As List(Of Integer), ByVal low As Integer, ByVal high As Integer) As Integer
        Dim pivot As Integer = numbers(high)
        Dim storeIndex As Integer = low

        For i As Integer = low To high - 1
            If numbers(i) <= pivot Then
                Me.Swap(numbers, storeIndex, i)
                storeIndex += 1
            End If
        Next

        Me.Swap(numbers, storeIndex, high)
        Return storeIndex
    End Function

    Private Sub Swap(ByVal numbers As List(Of Integer), ByVal i As Integer, ByVal j As Integer)
        Dim item As Integer = numbers(i)
        numbers(i) = numbers(j)
        numbers(j) = item
    End Sub

    ''' <summary>
    ''' Keeps a running window sum, adding the newest value and, once past the first window,
    ''' subtracting the one leaving. {1, 2, 3, 4} with period 2 gives 1.5, 2.5, 3.5, that is Count -
    ''' period + 1 averages.
    ''' </summary>
    Public Function MovingAverage(ByVal values As List(Of Double), ByVal period As Integer) As List(Of Double)
        If values Is Nothing OrElse values.Count = 0 Then
            Throw New ArgumentException(m8JYy64.q9JTs1y.e2M8WyJ.Sf06Ria(Nothing, period, 432817148, 4))
        End If
        If period <= 0 OrElse period > values.Count Then
            Throw New ArgumentOutOfRangeException(m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.We0t6YQ(GetType(Selector(Of ,)), 0, 833584671))
        End If

        Dim averages As New List(Of Double)()
        Dim sum As Double = 0

        For i As Integer = 0 To values.Count - 1
            sum += values(i)
            If i >= period Then
                sum -= values(i - period)
            End If
            If i >= period - 1 Then
                averages.Add(sum / period)
            End If
        Next

        Return averages
    End Function

    ''' <summary>
    ''' Unequal lengths exit early; otherwise the lowercased character counts must match exactly, so
    ''' "Listen" and "Silent" are anagrams, while spaces and punctuation count like letters.
    ''' </summary>
    Public Function AreAnagrams(ByVal s1 As String, ByVal s2 As String) As Boolean
        If s1.Length <> s2.Length Then
            Return False
        End If

        Dim letters1 As Dictionary(Of Char, Integer) = Me.CountLetters(s1)
        Dim letters2 As Dictionary(Of Char, Integer) = Me.CountLetters(s2)
        Return letters1.Count = letters2.Count AndAlso letters1.All(Function(pair) letters2.ContainsKey(pair.Key) AndAlso letters2(pair.Key) = pair.Value)
    End Function

    ''' <summary>
    ''' Counts every character of the lowercased string, not only letters.
    ''' </summary>
    Private Function CountLetters(ByVal s As String) As Dictionary(Of Char, Integer)
        Dim letters As New Dictionary(Of Char, Integer)()
        Dim lower As String = s.ToLower()

        Dim num As Integer = 0
        While num < lower.Length
            Dim chr As Char = lower(num)
            If letters.ContainsKey(chr) Then
                letters(chr) = letters(chr) + 1
            Else
                letters(chr) = 1
            End If

            num += 1
        End While

        Return letters
    End Function

    ''' <summary>
    ''' Row and column 0 hold the cost of deleting or inserting a whole prefix; each cell takes the
    ''' cheapest of delete, insert or substitute, the last free on equal characters. "kitten" to
    ''' "sitting" gives 3.
    ''' </summary>
    Public Function LevenshteinDistance(ByVal s1 As String, ByVal s2 As String) As Integer
        Dim length1 As Integer = s1.Length
        Dim length2 As Integer = s2.Length

        Dim matrix As Integer(,) = New Integer(length1, length2) {}

        For i As Integer = 0 To length1
            matrix(i, 0) = i
        Next

        For j As Integer = 0 To length2
            matrix(0, j) = j
        Next

        For i As Integer = 1 To length1
            For j As Integer = 1 To length2
                Dim cost As Integer = If(s1(i - 1) = s2(j - 1), 0, 1)
                matrix(i, j) = Math.Min(Math.Min(matrix(i - 1, j) + 1, matrix(i, j - 1) + 1), matrix(i - 1, j - 1) + cost)
            Next
        Next

        Return matrix(length1, length2)
    End Function

    ''' <summary>
    ''' Returns n! strings, with repeats when characters repeat: "aab" yields six entries. An empty
    ''' string gives an empty list, since left 0 never equals right -1 and the loop has no range.
    ''' </summary>
    Public Function GetPermutations(ByVal s As String) As List(Of String)
        Dim permutations As New List(Of String)()
        Me.GenerateCombinations(s.ToCharArray(), 0, s.Length - 1, permutations)
        Return permutations
    End Function

    ''' <summary>
    ''' The second Swap restores the array before the next choice of i, so every branch starts from
    ''' the same order; without it later branches would miss or repeat orders. New String copies
    ''' arr, so later swaps do not alter stored results.
    ''' </summary>
    Private Sub GenerateCombinations(ByVal arr As Char(), ByVal left As Integer, ByVal right As Integer, ByVal combinations As List(Of String))
        If left = right Then
            combinations.Add(New String(arr))
        Else
            For i As Integer = left To right
                Me.Swap(arr, left, i)
                Me.GenerateCombinations(arr, left + 1, right, combinations)
                Me.Swap(arr, left, i)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Overload for character arrays; calls pass a Char array and pick this one rather than the
    ''' list version.
    ''' </summary>
    Private Sub Swap(ByVal arr As Char(), ByVal i As Integer, ByVal j As Integer)
        Dim chr As Char = arr(i)
        arr(i) = arr(j)
        arr(j) = chr
    End Sub

    ''' <summary>
    ''' Newton's method on g^n - number, starting at half the number and stopping once g^n is within
    ''' 0.000001 of it. For 16 and n = 2 the guesses go 8, 5, 4.1, 4.0012 and on toward 4.
    ''' </summary>
    Public Function CalculateRoot(ByVal number As Double, ByVal n As Integer) As Double
        If n <= 0 Then
            Throw New ArgumentException(m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.p9KPj4m(1300133876, Nothing, 3))
        End If

        Dim guess As Double = number / 2
        Dim epsilon As Double = 0.000001
        While Math.Abs(Math.Pow(guess, n) - number) > epsilon
            guess -= (Math.Pow(guess, n) - number) / (n * Math.Pow(guess, n - 1))
        End While
        Return guess
    End Function

    ''' <summary>
    ''' Colour -1 marks an unvisited vertex; each one still uncoloured starts a new breadth-first
    ''' pass, so disconnected parts are all checked. graph is an adjacency matrix where 1 means an
    ''' edge.
    ''' </summary>
    Public Function IsBipartite(ByVal graph As Integer(,)) As Boolean
        Dim length As Integer = graph.GetLength(0)
        Dim colors As Integer() = New Integer(length - 1) {}

        For i As Integer = 0 To length - 1
            colors(i) = -1
        Next

        For i As Integer = 0 To length - 1
            If colors(i) = -1 AndAlso Not Me.CheckBipartite(graph, i, colors) Then
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' A neighbour gets the opposite colour 1 - c; meeting a neighbour of the same colour means an
    ''' odd cycle, so False. A vertex with a 1 on its own diagonal fails this way.
    ''' </summary>
    Private Function CheckBipartite(ByVal graph As Integer(,), ByVal start As Integer, ByVal colors As Integer()) As Boolean
        Dim pending As New Queue(Of Integer)()
        pending.Enqueue(start)
        colors(start) = 0

        While pending.Count > 0
            Dim node As Integer = pending.Dequeue()
            For neighbor As Integer = 0 To graph.GetLength(1) - 1
                If graph(node, neighbor) = 1 Then
                    If colors(neighbor) = -1 Then
                        colors(neighbor) = 1 - colors(node)
                        pending.Enqueue(neighbor)
                    ElseIf colors(neighbor) = colors(node) Then
                        Return False
                    End If
                End If
            Next
        End While

        Return True
    End Function

    ''' <summary>
    ''' Moves n - 1 disks onto the spare rod, prints the move of disk n, then moves the n - 1 disks
    ''' on top of it, printing 2^n - 1 lines; 3 disks give 7.
    ''' </summary>
    Public Sub PrintHanoiTower(ByVal n As Integer, ByVal fromRod As String, ByVal toRod As String, ByVal auxRod As String)
        If n = 1 Then
            Console.WriteLine(String.Format(m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.p9KPj4m(1300133862, Nothing, 8), fromRod, toRod))
        Else
            Me.PrintHanoiTower(n - 1, fromRod, auxRod, toRod)
            Console.WriteLine(String.Format(m8JYy64.q9JTs1y.e2M8WyJ.Sf06Ria(Nothing, 10, 432817054, 8), n, fromRod, toRod))
            Me.PrintHanoiTower(n - 1, auxRod, toRod, fromRod)
        End If
    End Sub

    ''' <summary>
    ''' Letters shift within their case band using base 65 or 97: 'y' with shift 3 gives (24 + 3)
    ''' Mod 26 = 1, so 'b'. Other characters are copied unchanged.
    ''' </summary>
    Public Function EncryptCaesarCipher(ByVal input As String, ByVal shift As Integer) As String
        Dim builder As New StringBuilder()
        For Each c As Char In input
            If Char.IsLetter(c) Then
                Dim i As Integer = If(Char.IsUpper(c), 65, 97)
                builder.Append(Chr((Asc(c) - i + shift) Mod 26 + i))
            Else
                builder.Append(c)
            End If
        Next
        Return builder.ToString()
    End Function

    Public Function DecryptCaesarCipher(ByVal input As String, ByVal shift As Integer) As String
        ' Shifting forward by 26 - (shift Mod 26) completes the cycle of 26: with shift 3 the
        ' forward shift is 23, taking 'b' back to 'y'.
        Return Me.EncryptCaesarCipher(input, 26 - (shift Mod 26))
    End Function

    ''' <summary>
    ''' Each divisor is divided out completely before the next is tried, so only primes are
    ''' recorded; any remainder above 1 is a prime larger than the square root. 84 gives 2, 2, 3, 7,
    ''' and n of 1 or less gives an empty list.
    ''' </summary>
    Public Function PrimeFactors(ByVal n As Integer) As List(Of Integer)
        Dim factors As New List(Of Integer)()
        Dim divisor As Integer = 2

        While divisor * divisor <= n
            While n Mod divisor = 0
                factors.Add(divisor)
                n = CInt(n / divisor)
            End While
            divisor += 1
        End While

        If n > 1 Then
            factors.Add(n)
        End If

        Return factors
    End Function

    Public Function LeastCommonMultiple(ByVal a As Integer, ByVal b As Integer) As Integer
        ' Computes |a * b| / gcd, so 4 and 6 give 24 \ 2 = 12; the product is formed in Integer
        ' before the division, so its range bounds the inputs.
        Return Math.Abs(a * b) \ Me.GreatestCommonDivisor(a, b)
    End Function

    ''' <summary>
    ''' Each decimal digit becomes a 4-bit group, so 59 gives "0101" followed by "1001".
    ''' </summary>
    Public Function ToBcd(ByVal number As Integer) As String
        Dim builder As New StringBuilder()
        Dim digits As String = number.ToString()
        For Each digit As Char In digits
            builder.Append(Convert.ToString(Val(digit), 2).PadLeft(4, "0"c))
        Next
        Return builder.ToString()
    End Function

    ''' <summary>
    ''' Tokens are split on single spaces; numbers are pushed, and any other token pops two operands
    ''' with the right one first, so for "a b op" left is a and right is b. A token matching no
    ''' operator pops both and pushes nothing; too few operands makes Stack.Pop throw
    ''' InvalidOperationException.
    ''' </summary>
    Public Function EvaluatePostfix(ByVal expression As String) As Double
        Dim operands As New Stack(Of Double)()
        Dim tokens As String() = expression.Split(New Char() {" "c})

        For Each token As String In tokens
            Dim value As Double = 0
            If Double.TryParse(token, value) Then
                operands.Push(Double.Parse(token))
            Else
                Dim right As Double = operands.Pop()
                Dim left As Double = operands.Pop()
                Select Case token
                    Case m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.We0t6YQ(GetType(m8JYy64.Sx10Xfi.a0T5LgG), 2, 833584644)
                        operands.Push(left + right)
                    Case m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.We0t6YQ(GetType(Ci76Wcy.Zf0g6PD), 4, 833584679)
                        operands.Push(left - right)
                    Case m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.We0t6YQ(GetType(Ry1e4D.Az6s1H7), 2, 833584733)
                        operands.Push(left * right)
                    Case m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.We0t6YQ(GetType(o2Q5JrR.FileCoverage), 1, 833584730)
                        operands.Push(left / right)
                End Select
            End If
        Next

        Return operands.Pop()
    End Function

    Public Function IsLeapYear(ByVal year As Integer) As Boolean
        ' AndAlso binds tighter than OrElse, so this reads (divisible by 4 and not by 100) or
        ' divisible by 400: 8 and 400 give True, 100 gives False.
        Return year Mod 4 = 0 AndAlso year Mod 100 <> 0 OrElse year Mod 400 = 0
    End Function

    ''' <summary>
    ''' Breadth-first search over whole paths, so the first path that ends at goal has the fewest
    ''' edges; start equal to goal returns a one-item path. A node is marked visited only when
    ''' dequeued, so it may be queued through several paths but is expanded once. Every node reached
    ''' needs a key in graph, or the lookup throws KeyNotFoundException; an unreachable goal returns
    ''' Nothing.
    ''' </summary>
    Public Function FindPath(ByVal graph As Dictionary(Of Integer, List(Of Integer)), ByVal start As Integer, ByVal goal As Integer) As List(Of Integer)
        Dim pending As New Queue(Of List(Of Integer))()
        Dim visited As New HashSet(Of Integer)()
        pending.Enqueue(New List(Of Integer)() From {start})

        While pending.Count > 0
            Dim path As List(Of Integer) = pending.Dequeue()

            Dim last As Integer = path.Last()

            If last = goal Then
                Return path
            End If

            If Not visited.Contains(last) Then
                visited.Add(last)

                For Each item As Integer In graph(last)
                    Dim newPath As List(Of Integer) = path.ToList()
                    newPath.Add(item)
                    pending.Enqueue(newPath)
                Next
            End If
        End While

        Return Nothing
    End Function

    ''' <summary>
    ''' Each cell still "1" starts a new island, and FloodFill turns its whole four-way connected
    ''' region to "0" so it is not counted again; the caller's grid is changed, with every land cell
    ''' ending as "0".
    ''' </summary>
    Public Function CountIslands(ByVal grid As Char(,)) As Integer
        Dim rows As Integer = grid.GetLength(0)
        Dim cols As Integer = grid.GetLength(1)

        Dim num As Integer = 0

        For i As Integer = 0 To rows - 1
            For j As Integer = 0 To cols - 1
                If grid(i, j) = "1"c Then
                    FloodFill(grid, i, j)
                    num += 1
                End If
            Next
        Next

        Return num
    End Function

    Private Sub FloodFill(ByRef grid As Char(,), ByVal x As Integer, ByVal y As Integer)
        ' AndAlso stops at the first failed bound, so out-of-range coordinates are never used as
        ' indexes.
        If x >= 0 AndAlso x < grid.GetLength(0) AndAlso y >= 0 AndAlso y < grid.GetLength(1) AndAlso grid(x, y) = "1"c Then
            grid(x, y) = "0"c

            FloodFill(grid, x + 1, y)
            FloodFill(grid, x - 1, y)
            FloodFill(grid, x, y + 1)
            FloodFill(grid, x, y - 1)
        End If
    End Sub

    ''' <summary>
    ''' 5 (101) and 3 (011) XOR to 110, which has two set bits, so the distance is 2.
    ''' </summary>
    Public Function HammingDistance(ByVal a As Integer, ByVal b As Integer) As Integer
        ' The XOR is read as 32 unsigned bits, so a negative input counts its sign bits too.
        Dim difference As Long = (a Xor b) And &HFFFFFFFFL
        Dim distance As Integer = 0
        While difference > 0
            distance += difference And 1
            difference >>= 1
        End While
        Return distance
    End Function

    ''' <summary>
    ''' lengths(i) counts the earlier elements in the best strictly increasing chain ending at
    ''' numbers(i). For {3, 1, 4, 1, 5} the lengths are 0, 0, 1, 0, 2, so the result is 3.
    ''' </summary>
    Public Function LongestIncreasingSubsequence(ByVal numbers As List(Of Integer)) As Integer
        Dim lengths As Integer() = New Integer(numbers.Count - 1) {}

        For i As Integer = 1 To numbers.Count - 1
            For j As Integer = 0 To i - 1
                If numbers(j) < numbers(i) Then
                    lengths(i) = Math.Max(lengths(i), lengths(j) + 1)
                End If
            Next
        Next

        ' Each length leaves out numbers(i) itself, so the run is one longer.
        Return lengths.Max() + 1
    End Function

    ''' <summary>
    ''' table(i, w) holds the best value from the first i items within weight w, with row 0 left at
    ''' zero. Each row reads only the row before it, so an item is used at most once. Weights {1, 3,
    ''' 4}, values {15, 20, 30} and capacity 4 give 35 from the first two items.
    ''' </summary>
    Public Function Knapsack(ByVal weights As List(Of Integer), ByVal values As List(Of Integer), ByVal capacity As Integer) As Integer
        Dim count As Integer = weights.Count
        Dim table As Integer(,) = New Integer(count, capacity) {}

        For i As Integer = 1 To count
            For w As Integer = 0 To capacity
                If weights(i - 1) <= w Then
                    table(i, w) = Math.Max(table(i - 1, w), table(i - 1, w - weights(i - 1)) + values(i - 1))
                Else
                    table(i, w) = table(i - 1, w)
                End If
            Next
        Next

        Return table(count, capacity)
    End Function

    ''' <summary>
    ''' Breadth-first fill from a random cell: a cell becomes 1 when first dequeued, and queued
    ''' duplicates are skipped by the zero check.
    ''' </summary>
    Public Function GenerateMaze(ByVal width As Integer, ByVal height As Integer) As Integer(,)
        Dim maze As Integer(,) = New Integer(width - 1, height - 1) {}
        Dim randomizer As New Random()
        Dim pending As New Queue(Of Tuple(Of Integer, Integer))()

        Dim start As Tuple(Of Integer, Integer) = Tuple.Create(randomizer.Next(width), randomizer.Next(height))
        pending.Enqueue(start)

        While pending.Count > 0
            Dim cell As Tuple(Of Integer, Integer) = pending.Dequeue()
            Dim x As Integer = cell.Item1
            Dim y As Integer = cell.Item2

            If maze(x, y) = 0 Then
                maze(x, y) = 1

                Dim directions As New List(Of Tuple(Of Integer, Integer))() From {
                    Tuple.Create(-1, 0),
                    Tuple.Create(1, 0),
                    Tuple.Create(0, -1),
                    Tuple.Create(0, 1)
                }

                ' The shuffle varies only the order in which neighbours join the queue.
                Me.Shuffle(directions, randomizer)

                For Each direction As Tuple(Of Integer, Integer) In directions
                    Dim nx As Integer = x + direction.Item1
                    Dim ny As Integer = y + direction.Item2

                    If nx >= 0 AndAlso nx < width AndAlso ny >= 0 AndAlso ny < height AndAlso maze(nx, ny) = 0 Then
                        pending.Enqueue(Tuple.Create(nx, ny))
                    End If
                Next
            End If
        End While

        Return maze
    End Function

    ''' <summary>
    ''' Fisher-Yates: each position from the end swaps with a random index at or below it, so every
    ''' ordering is equally likely.
    ''' </summary>
    Private Sub Shuffle(Of T)(ByRef items As List(Of T), ByVal randomizer As Random)
        For i As Integer = items.Count - 1 To 1 Step -1
            Dim j As Integer = randomizer.Next(i + 1)
            Dim item As T = items(i)
            items(i) = items(j)
            items(j) = item
        Next
    End Sub

    ''' <summary>
    ''' Fills the same table as LevenshteinDistance, so both return equal values for any pair of
    ''' strings.
    ''' </summary>
    Public Function CalculateLevenshteinDistance(ByVal word1 As String, ByVal word2 As String) As Integer
        Dim length As Integer = word1.Length
        Dim length1 As Integer = word2.Length

        Dim numArray As Integer(,) = New Integer(length, length1) {}

        For i As Integer = 0 To length
            numArray(i, 0) = i
        Next i

        For j As Integer = 0 To length1
            numArray(0, j) = j
        Next j

        For k As Integer = 1 To length
            For l As Integer = 1 To length1
                Dim num As Integer = If(word1(k - 1) = word2(l - 1), 0, 1)
                numArray(k, l) = Math.Min(Math.Min(numArray(k - 1, l) + 1, numArray(k, l - 1) + 1), numArray(k - 1, l - 1) + num)
            Next l
        Next k

        Return numArray(length, length1)
    End Function

End Class
