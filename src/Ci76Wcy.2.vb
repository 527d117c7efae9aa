' Declares the plain data holders that Ci76Wcy passes between its tracing, lighting and effect
' methods: scene objects, their colours, lights, rays, hit records, particles, wave sources, line
' segments and terrain cells. Most fields are typed Object, so member access on them such as .u,
' .y or .w is resolved at run time. An object's colour lives in a separate Gx7o3XZ instance that
' the object holds by reference, so assigning J.B in place changes the colour that every later
' read of that object sees.
Partial Public Class Ci76Wcy

    ''' <summary>
    ''' A scene object: o is a label, N is the point that ComputeLighting and LightAmount measure
    ''' light distance from, and J.B is the colour that ShadeHit reads and ApplyAmbient overwrites.
    ''' </summary>
    Public Class Zf7r6T9

        Public o As String

        Public N As Object
        Public A
        Public J As Gx7o3XZ

        Public Sub New(ByVal o As String, ByVal N As Object, ByVal A As Object, ByVal barycentric As Color)
            Me.o = o
            Me.N = N
            Me.A = A
            J = New Gx7o3XZ(barycentric)
        End Sub

        Public Function g8B7Kik() As Object

            Dim etc As New Object

            Return etc

        End Function

    End Class

    Public Class Gx7o3XZ

        Public B As Color

        Public Sub New(ByVal BG As Color)

            B = BG

        End Sub

    End Class
    ''' <summary>
    ''' A light: b is its position and the ray origin in ComputeShadowMap, j is its colour, and c is
    ''' its strength, which LightAmount divides by squared distance plus one.
    ''' </summary>
    Public Class Pt0o5X3

        Public b As Object
        Public j As Color
        Public c As Single

        Public Sub New(ByVal b As Object, ByVal surface As Color, ByVal emitter As Single)
            Me.b = b
            Me.j = surface
            Me.c = emitter
        End Sub

    End Class
    Public Class j4JXm0d

        Public c, g, K As Object

        Public Sub New(ByVal b As Object, ByVal g As Object, ByVal K As Object)
            Me.c = b
            Me.g = g
            Me.K = K
        End Sub
        Public Function x9E3QsA(a As Integer, b As Integer, d As Integer, e As Integer) As t0R3Kny


            Dim tuv3 As Object = CType(New Object(), t0R3Kny)

            Return TryCast(tuv3, t0R3Kny)

        End Function
    End Class
    ''' <summary>
    ''' A ray: CreateRay puts the origin in V and the direction in x, and MarchRay samples the
    ''' points V + x * t.
    ''' </summary>
    Public Class t0R3Kny

        Public V, x As Object

        Public Sub New(ByVal V As Object, ByVal x As Object)
            Me.V = V
            Me.x = x
        End Sub

    End Class
    ''' <summary>
    ''' Hit record: F says whether anything was hit, G which object, y the hit distance, and v the
    ''' vector ShadeHit dots with the light direction.
    ''' </summary>
    Public Class n0P8MrG

        Public F As Boolean
        Public G As Zf7r6T9
        Public y As Single
        Public v As Object

        Public Sub New(ByVal F As Boolean, ByVal G As Zf7r6T9, ByVal y As Single, ByVal v As Object)

            Me.F = F
            Me.G = G
            Me.y = y
            Me.v = v

        End Sub
    End Class

    Public Class Te0t9DF

        Public I As Object
        Public W As Single
        Public b As Object

    End Class

    Public Class Nw53Tjm

        Public a, h, t As Single
        Public V As Object

    End Class
    Public Class p0EJo5y
        Public G As Object
        Public V As Object

    End Class
    Public Class Ha30YxQ

        Public V As Single
        Public B As Object

    End Class


    Public Class Gi87HjM

        Public y As Object
        Public j As Color

    End Class

    Friend Class Zf0g6PD : End Class

    ''' <summary>
    ''' The vector helper of the render context, bound late as Vectors. The render loop reads its
    ''' Origin.
    ''' </summary>
    Public Class VectorMath

        Public ReadOnly Origin As Numerics.Vector3 = Numerics.Vector3.Zero

    End Class
End Class
