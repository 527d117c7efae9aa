' Rebuilds strings from character arrays held in shared fields and caches each result. The two
' decoding functions use one scheme. Their integer arguments are XORed with a constant to give a
' start offset into a source array, and a cache slot is taken from two characters there. On a
' cache miss, a header character gives the length, and each output character is the XOR of a
' per-string key character, an encoded character read backwards, and a character from a shared key
' array. Each function runs as a loop in which a state integer picks the next step.
Imports Fk75Rar
Imports System.Reflection
Imports System.Text

Namespace Global.m8JYy64
Partial Friend NotInheritable Class q9JTs1y
    Partial Friend NotInheritable Class e2M8WyJ
        Partial Friend NotInheritable Class d7L5Qsm
            ''' <summary>
            ''' Holds a single string field and has no behavior of its own.
            ''' </summary>
            Friend NotInheritable Class Tj7a2M1
                Friend A As String
            End Class

            ''' <summary>
            ''' Holds a single dictionary field and has no methods.
            ''' </summary>
            Friend NotInheritable Class TranslationTable
                Friend J As Dictionary(Of String, String)
            End Class

            ''' <summary>
            ''' Pairs a date with a flag; the shown code neither reads nor writes either field.
            ''' </summary>
            Friend NotInheritable Class Wc14BjS
                Friend F As Date
                Friend o As Boolean
            End Class

            ''' <summary>
            ''' Holds a two-dimensional Color grid, an integer and an untyped object, with no
            ''' methods.
            ''' </summary>
            Friend NotInheritable Class RenderContext
                Friend Pixels As Color(,)
                Friend Parallelism As Integer
                Friend Vectors As Object
            End Class

            ''' <summary>
            ''' Another function of the hidden strings. Its table is not in these sources, so it
            ''' decodes nothing and returns Nothing.
            ''' </summary>
            Friend Shared Function Fw43Xis(a As Integer, b As Integer, c As String, d As Integer) As String
                ' None of the four parameters is read.
                Return Nothing
            End Function
        End Class

        ''' <summary>
        ''' Another function of the hidden strings. Its table is not in these sources, so it
        ''' decodes nothing and returns Nothing.
        ''' </summary>
        Friend Shared Function Sf06Ria(a As String, b As Integer, c As Integer, d As Integer) As String
            ' None of the four parameters is read.
            Return Nothing
        End Function

        Partial Friend NotInheritable Class d3PEs18

            ''' <summary>
            ''' p9KPj4m reads [i] as its Char() key array and V as its encoded source, and uses D as
            ''' its String() cache indexed by slot.
            ''' </summary>
            Private Shared ReadOnly [i] As [Array]
            Private Shared ReadOnly V As [Array]
            Shared ReadOnly D As [Array]
            ''' <summary>
            ''' n, x and W play the same three roles (key, source, cache) for We0t6YQ.
            ''' </summary>
            Shared ReadOnly n As [Array]
            Shared ReadOnly x As Object
            Shared ReadOnly W As [Array]

            ''' <summary>
            ''' The Assembly argument b is never read; only a and c pick the string. A string
            ''' decoded once is stored in D and returned from there on later calls that reach the
            ''' same slot.
            ''' </summary>
            Friend Shared Function p9KPj4m(a As Integer, b As Assembly, c As Integer) As String
                Dim result As String = Nothing
                Dim builder As StringBuilder = Nothing
                Dim keyChar As Char = Nothing
                Dim header As Integer = 0
                Dim length As Integer = 0
                Dim keyLength As Integer = 0
                Dim index As Integer = 0
                Dim encoded As Char() = Nothing
                Dim key As Char() = Nothing
                Dim position As Integer = 0
                Dim offset As Integer
                Dim slot As Integer
                Dim source As Object = Nothing
                Dim state As Integer
                Dim table As Integer() = Fk75Rar.p8T9Gcw.x
                Dim cached As String

                state = 1
                Do
                    Select Case state
                        Case 0, 12
                            Return result
                        Case 1
                            ' XOR is order-independent, so swapping a and c gives the same offset.
                            offset = a Xor 1300133649 Xor c
                            source = V
                            Dim sourceChars As Char() = DirectCast(source, Char())
                            ' The slot is the character code at offset XORed with the one at
                            ' offset plus 2. The first of these doubles as the per-string key
                            ' character read in state 10.
                            slot = AscW(sourceChars(offset))
                            slot = AscW(sourceChars(offset + 2)) Xor slot
                            ' The next state comes from an entry of the shared table
                            ' Fk75Rar.p8T9Gcw.x rather than from a literal.
                            state = table(90) - 25190
                        Case 2
                            position += 3
                            ' Bit 5 of the header is a flag, so bits 6 to 15 shift down one place
                            ' to close the gap. For example, header 69 gives 5 Or 32 = 37 with the
                            ' flag clear, while header 37 gives 5 with the flag set.
                            length = (header And 31) Or ((header And 65472) >> 1)
                            state = 8
                        Case 3
                            index = 1
                            state = 6
                        Case 4
                            keyLength = key.Length
                            index = 1
                            state = 6
                        Case 5
                            index += 1
                            state = 6
                        Case 6
                            If index <= length Then
                                state = 11
                            Else
                                state = 15
                            End If
                        Case 7, 10
                            builder = New StringBuilder()
                            ' The character at the offset is the per-string key, and the next one,
                            ' XORed with it, is the header. Together with the slot character these
                            ' make up the three-character preamble skipped in state 2.
                            keyChar = encoded(position)
                            header = AscW(encoded(position + 1)) Xor AscW(keyChar)
                            state = 2
                        Case 8
                            ' With bit 32 set, the length continues into one more character (state
                            ' 13). Otherwise decoding starts at once.
                            If (header And 32) = 0 Then
                                state = 4
                            Else
                                state = 13
                            End If
                        Case 9
                            Return result
                        Case 11
                            ' The encoded text is read backwards. With length 3 at position p,
                            ' index 1 reads encoded(p+2) with key((p+18) Mod keyLength), and index
                            ' 3 reads encoded(p). The Mod keeps the key index inside the key
                            ' array.
                            builder.Append(ChrW(AscW(keyChar) Xor AscW(encoded(position + length - index)) Xor AscW(key((index + position + 17) Mod keyLength))))
                            state = 5
                        Case 13
                            ' The 15-bit value read so far becomes the high part. The character
                            ' after the preamble, unmasked by the key character, supplies the low
                            ' 15 bits, and position moves past it so the text starts right after.
                            length = (length << 15) Or (AscW(encoded(position)) Xor AscW(keyChar))
                            position += 1
                            state = 4
                        Case 14
                            encoded = DirectCast(source, Char())
                            key = DirectCast(CObj([i]), Char())
                            position = offset
                            state = 10
                        Case 15
                            result = builder.ToString()
                            ' Writing to the cache lets state 17 return this string on the next
                            ' call with the same slot, without decoding again.
                            DirectCast(CObj(D), String())(slot) = result
                            state = 9
                        Case 17
                            cached = DirectCast(CObj(D), String())(slot)
                            result = cached
                            If cached Is Nothing Then
                                state = 14
                            Else
                                state = 12
                            End If
                        Case Else
                            ' Any state not listed sends control back to the start.
                            state = 1
                    End Select
                Loop
            End Function

            ''' <summary>
            ''' Mirrors p9KPj4m step for step, with its own constant and fields. The Type argument a
            ''' is never read, and the offset comes from b and c.
            ''' </summary>
            Friend Shared Function We0t6YQ(a As Type, b As Integer, c As Integer) As String
                Dim result As String = Nothing
                Dim builder As StringBuilder = Nothing
                Dim keyChar As Char = Nothing
                Dim header As Integer = 0
                Dim length As Integer = 0
                Dim keyLength As Integer = 0
                Dim index As Integer = 0
                Dim encoded As Char() = Nothing
                Dim key As Char() = Nothing
                Dim position As Integer = 0
                Dim offset As Integer
                Dim slot As Integer
                Dim source As Object = Nothing
                Dim state As Integer
                Dim cached As String

                state = 12
                Do
                    Select Case state
                        Case 0, 8
                            Return result
                        Case 1
                            length = (length << 15) Or (AscW(encoded(position)) Xor AscW(keyChar))
                            position += 1
                            state = 9
                        Case 2, 9
                            keyLength = key.Length
                            index = 1
                            state = 7
                        Case 4
                            builder = New StringBuilder()
                            keyChar = encoded(position)
                            header = AscW(encoded(position + 1)) Xor AscW(keyChar)
                            state = 10
                        Case 5
                            index = 1
                            state = 7
                        Case 6
                            index += 1
                            state = 7
                        Case 7
                            If index <= length Then
                                state = 15
                            Else
                                state = 17
                            End If
                        Case 10
                            position += 3
                            length = (header And 31) Or ((header And 65472) >> 1)
                            state = 14
                        Case 11
                            encoded = DirectCast(source, Char())
                            key = DirectCast(CObj(n), Char())
                            position = offset
                            state = 4
                        Case 12
                            ' As in p9KPj4m, the two integers combine by XOR with a fixed
                            ' constant, so their order does not matter.
                            offset = c Xor 833584926 Xor b
                            source = x
                            Dim sourceChars As Char() = DirectCast(source, Char())
                            slot = AscW(sourceChars(offset))
                            slot = AscW(sourceChars(offset + 2)) Xor slot
                            state = 16
                        Case 13
                            Return result
                        Case 14
                            ' A clear flag goes straight to state 9, which sets up the key length.
                            ' A set flag first passes through state 1 to extend the length.
                            If (header And 32) = 0 Then
                                state = 9
                            Else
                                state = 1
                            End If
                        Case 15
                            ' Uses the same backward read and key indexing as state 11 of p9KPj4m,
                            ' here with key array n.
                            builder.Append(ChrW(AscW(keyChar) Xor AscW(encoded(position + length - index)) Xor AscW(key((index + position + 17) Mod keyLength))))
                            state = 6
                        Case 16
                            cached = DirectCast(CObj(W), String())(slot)
                            result = cached
                            If cached Is Nothing Then
                                state = 11
                            Else
                                state = 13
                            End If
                        Case 17
                            result = builder.ToString()
                            ' Cached in W, so later calls landing on the same slot return at state
                            ' 16.
                            DirectCast(CObj(W), String())(slot) = result
                            state = 8
                        Case Else
                            state = 12
                    End Select
                Loop
            End Function
        End Class
    End Class
End Class
End Namespace
