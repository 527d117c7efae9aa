Friend Delegate Sub Callback()
''' <summary>
''' Transform has the same shape as Selector, yet neither converts implicitly to the other.
''' </summary>
Friend Delegate Function Transform(Of TInput, TResult)(ByVal input As TInput) As TResult
Friend Delegate Function Selector(Of TSource, TResult)(ByVal source As TSource) As TResult
Friend NotInheritable Class CharTable
    Friend Shared Chars As Char()
End Class
Friend NotInheritable Class NumberTable
    Friend Shared Values As Integer()

End Class
Friend NotInheritable Class KeyChars
    Friend Shared Chars As Char()

End Class
