''' <summary>
''' Declares delegate shapes and holder types: three classes each hold one shared array field that
''' is Nothing until assigned, and every other class is empty.
''' </summary>
Friend Delegate Sub Callback()
''' <summary>
''' Transform has the same shape as Selector, yet neither converts implicitly to the other.
''' </summary>
Friend Delegate Function Transform(Of TInput, TResult)(ByVal input As TInput) As TResult
Friend Delegate Function Selector(Of TSource, TResult)(ByVal source As TSource) As TResult
Friend NotInheritable Class CharTable
    ''' <summary>
    ''' Being Shared, one array serves every reader, so replacing it or writing its elements is seen
    ''' by all of them.
    ''' </summary>
    Friend Shared Chars As Char()
End Class
Friend NotInheritable Class p8T9Gcw
    Friend Shared x As Integer()

End Class
Friend NotInheritable Class KeyChars
    Friend Shared Chars As Char()

End Class
Namespace Yy71Z
    Friend Class w2P7 : End Class
    Friend Class a2NQ : End Class
End Namespace
Namespace x1T3D
    Friend Class Eb41B : End Class
End Namespace
Namespace s7HEx5p.Ys9k0WR
    Namespace Lw26F
        Friend Class r5KFd(Of T) : End Class
    End Namespace
    Friend Class m6H2S : End Class
    Friend Class Bn12X : End Class
End Namespace
Friend Class z9D8KdZ : End Class
Friend Class q1RSm78 : End Class
Friend Class Ba94NmE : End Class
Friend Class b6F1Bsr : End Class
