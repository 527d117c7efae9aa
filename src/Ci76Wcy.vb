' Traces one ray per pixel of a Width by Height grid into the render context's Pixels, shading
' hits from the lights list, then brightens near-white pixels as bloom. The public y1TJs9g loop
' repeats Render, ApplyEffect and Present and waits 16 ms after each frame. The constructor must
' run before any of this: it sizes Pixels, sets Parallelism to the processor count and attaches
' the VectorMath helper that rays, lighting and sky shading reach through Vectors. Width and
' Height are shared state. AdjustResolutionAsync can halve or double them and reallocate Pixels,
' and the helpers that size their result arrays from Width and Height follow the new size on their
' next call.
Imports System.Threading

Public Class Ci76Wcy


#Region "Variables"

    ''' <summary>
    ''' Late-bound holder of Pixels, Parallelism and Vectors; Render and bloom write its Pixels, and
    ''' fog, distortion and refraction read them.
    ''' </summary>
    Private ReadOnly _renderContext As New m8JYy64.q9JTs1y.e2M8WyJ.d7L5Qsm.RenderContext()
    ''' <summary>
    ''' Width starts at 1920 and Height at 1080; AdjustResolutionAsync keeps them between 640 by 360
    ''' and 3840 by 2160.
    ''' </summary>
    Private Width As Integer = 1920
    Private Height As Integer = 1080
    Private ReadOnly _objects As New List(Of Zf7r6T9)
    Private ReadOnly _lights As New List(Of Pt0o5X3)
    ''' <summary>
    ''' ReadOnly and True, so the check in ApplyEffect passes and bloom runs on every frame.
    ''' </summary>
    Private ReadOnly _isRunning As Boolean = True

    Public Sub New()
        ' VB array sizes are upper bounds, so this grid is (Width + 1) by (Height + 1) elements.
        _renderContext.Pixels = New Color(Width, Height) {}
        ' ProcessParallel uses this as its degree of parallelism.
        _renderContext.Parallelism = Environment.ProcessorCount
        ' Must be set before any ray or light code runs, since those methods reach Origin, Dot and
        ' Distance through Vectors.
        _renderContext.Vectors = New VectorMath()
    End Sub

#End Region

#Region "Rendering"

    ''' <summary>
    ''' Fills _objects and then _lights; both lists only grow, so each further call adds the same
    ''' scene again.
    ''' </summary>
    Private Sub SetScene()

        Console.WriteLine("Setting scene.")
        SetObjects()
        SetLight()
    End Sub
    Private Sub SetObjects()
        Console.WriteLine("Adding objects.")
        ' The sphere sits at the origin with Up as its A vector, and its red colour goes into a
        ' new Gx7o3XZ.
        Dim point As Object = New Zf7r6T9("Sphere", _renderContext.Vectors.Origin, _renderContext.Vectors.Up, Color.Red)
        _objects.Add(TryCast(point, Zf7r6T9))
        Dim etc As Object = New Object()
        _objects.Add(TryCast(etc, Zf7r6T9))
        Return
    End Sub
    Private Sub SetLight()
        Console.WriteLine("Adding lights.")
        Dim etc As Object = New Object()
        _lights.Add(CType(etc, Pt0o5X3))
        ' The grey light shares the sphere's origin position and has strength 0.2, which
        ' LightAmount divides by squared distance plus one.
        Dim point As Object = New Pt0o5X3(_renderContext.Vectors.Origin, Color.Gray, 0.2F)
        _lights.Add(CType(point, Pt0o5X3))
    End Sub
    ''' <summary>
    ''' The order within each pass matters, because the bloom pass reads what Render has just
    ''' written; rendering is never set to False, so the loop runs until the thread ends.
    ''' </summary>
    Public Sub y1TJs9g()
        Console.WriteLine("Starting render loop.")
        Dim rendering As Boolean = True

        While rendering

            Render()
            ApplyEffect()
            Present()

            Thread.Sleep(16)

        End While

    End Sub
    ''' <summary>
    ''' Parallel.For returns only when every row is done, so ApplyEffect never sees a partly traced
    ''' frame.
    ''' </summary>
    Private Sub Render()
        Console.WriteLine("Rendering.")
        ' Each iteration owns one row y and writes only Pixels(x, y) for that row, so no two iterations
        ' ever write the same element.
        Parallel.For(0, Height, Sub(y As Integer)
                                    For x As Integer = 0 To Width - 1
                                        Dim pixel As Color = TracePixel(x, y)
                                        _renderContext.Pixels(x, y) = pixel
                                    Next
                                End Sub)
    End Sub
    ''' <summary>
    ''' Casts a ray from the Vectors origin through pixel (x, y) and returns the nearest hit's
    ''' shaded colour, or black when nothing is hit.
    ''' </summary>
    Private Function TracePixel(x As Integer, y As Integer) As Color
        Dim ray As Object = CreateRay(_renderContext.Vectors.Origin, x, y)
        Dim hit As Object = FindNearestHit(CType(ray, t0R3Kny))

        If CType(hit, n0P8MrG).F Then
            Return ShadeHit(CType(hit, n0P8MrG))
        Else
            Return Color.Black
        End If

    End Function
    ''' <summary>
    ''' Keeps the closest hit by distance y. Starting at Single.MaxValue means the first real hit
    ''' always replaces the empty record, and a later hit wins only when it is strictly nearer, so
    ''' of two hits at equal distance the one from the earlier object stays.
    ''' </summary>
    Private Function FindNearestHit(args As t0R3Kny) As n0P8MrG
        Dim hitRec As Object = New n0P8MrG(False, Nothing, Single.MaxValue, _renderContext.Vectors.Origin)

        For Each point As Object In _objects
            Dim eee As Object = CType(TryCast(point, Zf7r6T9).g8B7Kik()(args), n0P8MrG)

            If TryCast(eee, n0P8MrG).F AndAlso TryCast(eee, n0P8MrG).y < CType(hitRec, n0P8MrG).y Then hitRec = TryCast(eee, n0P8MrG)
        Next

        Return CType(hitRec, n0P8MrG)
    End Function
    ''' <summary>
    ''' Sums one term per light: the light colour times the hit object's colour, scaled by the dot
    ''' of v with the light direction. The dot is clamped at zero so surfaces facing away add
    ''' nothing, and AddColors caps each channel at 255. With no lights the result is black.
    ''' </summary>
    Private Function ShadeHit(a As n0P8MrG) As Color

        Dim envColor As Color = Color.Black
        Dim direction As Object
        Dim lightColor As Color

        For Each point As Pt0o5X3 In _lights
            Dim orientation As Single = Math.Max(_renderContext.Vectors.Dot(a.v, direction), 0F)
            lightColor = MultiplyColors(point.j, a.G.J.B, orientation)
            envColor = AddColors(envColor, lightColor)
        Next

        Return envColor

    End Function

    Private Sub ApplyEffect()
        Dim clone As Boolean = _isRunning

        If clone Then

            Console.WriteLine("Bloom post processing.")
            AddLightBloom()
            FinishEffect()
        End If

    End Sub
    ''' <summary>
    ''' Runs on the calling thread after Render has finished. A pixel whose HSL brightness is above
    ''' 0.9 is scaled by 1.5 and capped, so (240, 240, 240), with brightness about 0.94, becomes
    ''' (255, 255, 255); darker pixels are left as they are.
    ''' </summary>
    Private Sub AddLightBloom()
        Console.WriteLine("Adding light bloom.")
        For y As Integer = 0 To Height - 1

            For x As Integer = 0 To Width - 1

                Dim pixel As Color = _renderContext.Pixels(x, y)

                If pixel.GetBrightness() > 0.9 Then
                    _renderContext.Pixels(x, y) = ScaleColor(pixel, 1.5F)
                End If
            Next

        Next

    End Sub
    Private Sub FinishEffect()
        Console.WriteLine("Rendering.")
    End Sub
    ''' <summary>
    ''' Only writes a log line; nothing in this method copies Pixels anywhere.
    ''' </summary>
    Private Sub Present()
        Console.WriteLine("Presenting.")
    End Sub
    ''' <summary>
    ''' Treats the channels as fractions of 255 and scales by factor: grey 128 times red 255 at
    ''' factor 0.5 gives 128 * 255 * 0.5 / 255 = 64 for red, while green and blue become 0. Factor
    ''' must keep every result within 0 to 255, or Color.FromArgb throws.
    ''' </summary>
    Private Function MultiplyColors(c1 As Color, c2 As Color, factor As Single) As Color

        Return Color.FromArgb(CInt(CInt(c1.R) * c2.R * factor / 255.0F), CInt(CInt(c1.G) * c2.G * factor / 255.0F), CInt(CInt(c1.B) * c2.B * factor / 255.0F))

    End Function
    ''' <summary>
    ''' Adds channel by channel and caps at 255, so (200, 100, 0) plus (100, 100, 0) gives (255,
    ''' 200, 0); the three-value FromArgb makes the result opaque.
    ''' </summary>
    Private Function AddColors(c1 As Color, c2 As Color) As Color

        Dim reds As Integer = Math.Min(CInt(c1.R) + c2.R, 255)
        Dim greens As Integer = Math.Min(CInt(c1.G) + c2.G, 255)
        Dim blues As Integer = Math.Min(CInt(c1.B) + c2.B, 255)

        Return Color.FromArgb(reds, greens, blues)

    End Function
    ''' <summary>
    ''' Only the upper end is capped, so factor must not be negative, or FromArgb rejects the
    ''' channel.
    ''' </summary>
    Private Function ScaleColor(source As Color, factor As Single) As Color

        Return Color.FromArgb(Math.Min(CInt(source.R * factor), 255), Math.Min(CInt(source.G * factor), 255), Math.Min(CInt(source.B * factor), 255))

    End Function

    ''' <summary>
    ''' Every 5 seconds this halves the size when frame time is above 33, doubles it below 16 and
    ''' leaves it alone in between, then always allocates a new Pixels grid.
    ''' </summary>
    Private Async Function AdjustResolutionAsync() As Task
        Dim frameTimer As Object = New Object()

        Await Task.Run(Sub()
                           While True
                               Dim frameTime As Double = CDbl(frameTimer.FrameTime)

                               If frameTime > 33 Then
                                   ' From 1920 by 1080, one halving gives 960 by 540 and the next
                                   ' gives 640 by 360, because 480 and 270 are raised to the
                                   ' floor.
                                   Width = Math.Max(Width \ 2, 640)
                                   Height = Math.Max(Height \ 2, 360)
                               ElseIf frameTime < 16 Then
                                   ' From 1920 by 1080 one doubling reaches 3840 by 2160, and
                                   ' later doublings stay capped there.
                                   Width = Math.Min(Width * 2, 3840)
                                   Height = Math.Min(Height * 2, 2160)
                               End If

                               ' The new grid holds only default Colors, so the previous frame is
                               ' gone until Render fills it again.
                               _renderContext.Pixels = New Color(Width, Height) {}
                               Thread.Sleep(5000)
                           End While
                       End Sub)
    End Function

    ''' <summary>
    ''' Weights each light by distance rather than angle, with attenuation 1 / (1 + 0.01d +
    ''' 0.001d²): at d = 0 the factor is 1, and at d = 10 it is 1 / 1.2 ≈ 0.83.
    ''' </summary>
    Private Function ComputeLighting(a As Zf7r6T9) As Color

        Dim envColor As Color = Color.Black

        For Each light As Pt0o5X3 In _lights
            Dim dist As Single = _renderContext.Vectors.Distance(light.b, a.N)
            Dim surface As Single = 1.0 / (1.0 + 0.01 * dist + 0.001 * dist * dist)
            Dim inLight = MultiplyColors(light.j, a.J.B, surface)
            envColor = AddColors(envColor, inLight)

        Next

        Return envColor

    End Function
    ''' <summary>
    ''' Overwrites each object's colour in place, so calling this again darkens it again.
    ''' Multiplying by White leaves the amount as the only change: red 255 at amount 0.4 becomes
    ''' 102.
    ''' </summary>
    Private Sub ApplyAmbient(objects As List(Of Zf7r6T9))
        For Each point As Zf7r6T9 In objects
            Dim amount As Single = LightAmount(point)
            point.J.B = MultiplyColors(point.J.B, Color.White, amount)
        Next

    End Sub
    ''' <summary>
    ''' Sums c / (d² + 1) over the lights and caps the total at 1. The 0.2 light from SetLight gives
    ''' 0.2 at distance 0 and 0.04 at distance 2; with no lights the result is 0.
    ''' </summary>
    Private Function LightAmount(a As Zf7r6T9) As Single
        Dim lightLength As Single = 0F
        For Each light As Pt0o5X3 In _lights
            Dim dist As Single = _renderContext.Vectors.Distance(light.b, a.N)
            lightLength += light.c / (dist * dist + 1)
        Next

        Dim result = Math.Min(1.0F, lightLength)
        Return result
    End Function

#End Region


#Region "Others"

    ''' <summary>
    ''' Without AsOrdered, PLINQ does not promise that the results keep the input order.
    ''' </summary>
    Private Function ProcessParallel(a As List(Of Object)) As List(Of Object)
        Dim result As Object = a.AsParallel().WithDegreeOfParallelism(_renderContext.Parallelism).Select(Function(item As Object) NewLiz(item)).ToList()

        Return TryCast(result, List(Of Object))

    End Function

    Private Function NewLiz(arg As Object) As Object

        Dim Carnage As New Object

        Return Carnage

    End Function

    ''' <summary>
    ''' Runs lazily: N is lowered only as the caller enumerates, so stopping early leaves later
    ''' objects unchanged, and enumerating twice subtracts twice. Objects reaching zero or below are
    ''' skipped but keep their lowered N.
    ''' </summary>
    Private Iterator Function UpdateObjects(enumerable As IEnumerable(Of Zf7r6T9), a As Single) As IEnumerable(Of Zf7r6T9)
        For Each point As Zf7r6T9 In enumerable
            point.N -= a

            If point.N <= 0F Then
                Continue For
            End If

            Yield point

        Next

    End Function

    ''' <summary>
    ''' CInt rounds halves to even, so for x = 2 the shifted samples land on 2 again, while for x =
    ''' 3 they land on 4; the four samples are then averaged.
    ''' </summary>
    Private Function SampleColor(x As Integer, y As Integer) As Color
        Dim samples As New List(Of Color)()

        samples.Add(TracePixel(x, y))
        samples.Add(TracePixel(CInt(x + 0.5F), y))
        samples.Add(TracePixel(x, CInt(y + 0.5F)))
        samples.Add(TracePixel(CInt(x + 0.5F), CInt(y + 0.5F)))

        Return AverageColor(samples)
    End Function

    ''' <summary>
    ''' Integer division truncates each mean, so 10, 11, 11 and 11 give 43 \ 4 = 10. colors must not
    ''' be empty, or \ throws DivideByZeroException.
    ''' </summary>
    Private Function AverageColor(colors As List(Of Color)) As Color
        Dim red As Integer = 0
        Dim green As Integer = 0
        Dim blue As Integer = 0

        For Each sample As Color In colors
            red += sample.R
            green += sample.G
            blue += sample.B
        Next

        Return Color.FromArgb(red \ colors.Count, green \ colors.Count, blue \ colors.Count)
    End Function

    ''' <summary>
    ''' Keeps 30 percent of a and 70 percent of b per channel; both arrays must be at least Width by
    ''' Height.
    ''' </summary>
    Private Function BlendImages(a As Color(,), b As Color(,)) As Color(,)
        Dim result(Width - 1, Height - 1) As Color

        For y As Integer = 0 To Height - 1
            For x As Integer = 0 To Width - 1
                result(x, y) = LerpColor(a(x, y), b(x, y), 0.7F)
            Next
        Next

        Return result
    End Function

    ''' <summary>
    ''' a = 0 returns c1 and a = 1 returns c2. Halfway between 0 and 255 is 127.5, which CInt rounds
    ''' to the even 128.
    ''' </summary>
    Private Function LerpColor(c1 As Color, c2 As Color, a As Single) As Color
        Return Color.FromArgb(CInt(c1.R * (1.0F - a) + c2.R * a), CInt(c1.G * (1.0F - a) + c2.G * a), CInt(c1.B * (1.0F - a) + c2.B * a))
    End Function

    ''' <summary>
    ''' Samples b evenly spaced points at t = 0, 1/b, ... (b - 1)/b, so for b = 4 it samples 0,
    ''' 0.25, 0.5 and 0.75 and never the far end at t = 1. Each sample adds white scaled by its
    ''' density times 1/b.
    ''' </summary>
    Private Function MarchRay(a As t0R3Kny, b As Integer) As Color
        Dim ratio = 1.0F / b
        Dim result As Color = Color.Black

        For i As Integer = 0 To b - 1
            Dim p As Object = a.V + a.x * (i * ratio)
            Dim brightness As Single = SampleDensity(p)

            result = AddColors(result, MultiplyColors(Color.White, Color.White, brightness * ratio))
        Next

        Return result

    End Function

    ''' <summary>
    ''' Returns the same density for every point.
    ''' </summary>
    Private Function SampleDensity(a As Object) As Single

        Dim density As Single = 314

        Return density

    End Function
    ''' <summary>
    ''' For each interior cell, sums how far it rises above each of its 9 neighbours, the cell
    ''' itself adding 0, then divides by 9 and caps at 1. A cell of 1 in a field of 0 scores 8/9 ≈
    ''' 0.89, and border cells stay 0.
    ''' </summary>
    Private Function DetectEdges(a As Single(,)) As Single(,)
        Dim result As Single(,) = New Single(Width - 1, Height - 1) {}

        For x As Integer = 1 To Width - 2

            For y As Integer = 1 To Height - 2

                Dim sum As Single = 0.0F

                For dx As Integer = -1 To 1

                    For dy As Integer = -1 To 1
                        Dim diff = a(x + dx, y + dy)
                        sum += Math.Max(0.0F, a(x, y) - diff)
                    Next

                Next

                result(x, y) = Math.Min(1.0F, sum / 9.0F)

            Next

        Next

        Return TryCast(result, Single(,))
    End Function

    ''' <summary>
    ''' Iterating over the ToList snapshot lets the loop remove items from a without breaking the
    ''' enumeration. A particle with W = 0.05 and step 0.1 reaches -0.05 and is removed in the same
    ''' call.
    ''' </summary>
    Private Sub UpdateParticles(a As List(Of Te0t9DF), d2 As Single)
        For Each p As Te0t9DF In a.ToList()
            p.b += p.I * d2

            p.W -= d2

            If p.W <= 0.0F Then a.Remove(p)

        Next
    End Sub

    ''' <summary>
    ''' The three weights sum to 1 on the 0 to 255 scale, so grey 128 has intensity 128 and is
    ''' scaled by 128 / 129 ≈ 0.99; only very dark pixels are scaled down noticeably.
    ''' </summary>
    Private Function ToneMap(a As Color(,)) As Color(,)
        Dim result As Color(,) = New Color(Width - 1, Height - 1) {}

        For i As Integer = 0 To Width - 1
            For j As Integer = 0 To Height - 1
                Dim bright = a(i, j)
                Dim intensity As Single = 0.2126F * bright.R + 0.7152F * bright.G + 0.0722F * bright.B
                Dim scalar = intensity / (intensity + 1.0F)
                result(i, j) = Color.FromArgb(CInt(bright.R * scalar), CInt(bright.G * scalar), CInt(bright.B * scalar))
            Next

        Next

        Return result
    End Function

    ''' <summary>
    ''' Maps u and y from 0 to 1 onto texel indexes, and Mod wraps larger values, so u = 1.25 on a
    ''' 64-wide texture gives 80 Mod 64 = 16. Negative coordinates give a negative index, which
    ''' GetPixel rejects.
    ''' </summary>
    Private Function SampleTexture(a As Object, texture As Bitmap) As Color

        Dim x As Integer = CInt(a.u * texture.Width) Mod texture.Width
        Dim y As Integer = CInt(a.y * texture.Height) Mod texture.Height

        Return texture.GetPixel(x, y)

    End Function

    Private Function RenderSky(a As Single) As Color(,)
        Dim result(Width - 1, Height - 1) As Color
        Dim sunDirection As Object

        For y As Integer = 0 To Height - 1
            For x As Integer = 0 To Width - 1
                Dim direction As Object = BaseQuantum(x, y)
                Dim sky As Color = ShadeSky(direction, sunDirection)
                result(x, y) = sky
            Next
        Next

        Return result
    End Function

    ''' <summary>
    ''' Division with / is floating point, so on a width of 1920, x = 0 maps to -1, x = 960 to 0 and
    ''' x = 1919 to about 0.999. The vector is not normalised, so it is longer toward the corners.
    ''' </summary>
    Private Function BaseQuantum(x As Integer, y As Integer) As Object

        Dim directionRemainder As Single = x / Width * 2 - 1
        Dim oscillation As Single = y / Height * 2 - 1

        ' The image plane lies one unit in front of the origin.
        Return New Numerics.Vector3(directionRemainder, oscillation, 1.0F)
    End Function

    ''' <summary>
    ''' Elevation blends from DeepSkyBlue where y is zero or less toward black at y = 1. The sun
    ''' term raises a positive dot to the 8th power so the glow falls off fast: a dot of 0.9 gives
    ''' about 0.43, adding roughly (110, 110, 0).
    ''' </summary>
    Private Function ShadeSky(direction As Object, sunDirection As Object) As Color
        Dim sun As Single = _renderContext.Vectors.Dot(direction, sunDirection)
        Dim elevation As Single = Math.Max(0, direction.y)

        Dim sky As Color = LerpColor(Color.DeepSkyBlue, Color.Black, elevation)
        Dim glow As Color = MultiplyColors(Color.Yellow, Color.White, CSng(Math.Pow(Math.Max(sun, 0F), 8.0)))

        Return AddColors(sky, glow)
    End Function

    ''' <summary>
    ''' For each pixel, turns the stored direction through TransformDirection and follows it across
    ''' depth map b.
    ''' </summary>
    Private Function RenderRefraction(point As Object(,), b As Single(,)) As Color(,)
        Dim result As Color(,) = New Color(Width - 1, Height - 1) {}

        For y As Integer = 0 To Height - 1
            For x As Integer = 0 To Width - 1
                Dim d = TransformDirection(point(x, y))
                result(x, y) = TraceRefraction(d, b, x, y)


            Next

        Next
        Return TryCast(result, Color(,))


    End Function
    Private Function TransformDirection(object2 As Object) As Object

        Dim matrix As Object = _renderContext.Vectors.Identity

        Return _renderContext.Vectors.Multiply(matrix, object2)

    End Function

    ''' <summary>
    ''' Takes up to 11 half-unit steps from the pixel along the direction's u and y. The first step
    ''' landing on a depth below 1 returns the current frame's pixel there; leaving the grid, or
    ''' running out of steps, returns black.
    ''' </summary>
    Private Function TraceRefraction(direction As Object, b As Single(,), x As Integer, y As Integer) As Color
        Dim posX As Single = x
        Dim posY As Single = y
        Dim stepSize As Single = 0.5F

        For count As Integer = 0 To 10
            posX += direction.u * stepSize
            posY += direction.y * stepSize

            If posX < 0 OrElse posX >= Width OrElse posY < 0 OrElse posY >= Height Then
                Return Color.Black
            End If

            Dim depth As Single = b(CInt(posX), CInt(posY))

            If depth < 1.0F Then
                Return _renderContext.Pixels(CInt(posX), CInt(posY))
            End If
        Next

        Return Color.Black
    End Function

    ''' <summary>
    ''' Fills cells 0 to 1023 on each axis with one ray each from the light's position. Directions
    ''' come from BaseQuantum, which divides by Width and Height rather than 1024, so with Width
    ''' 1920, x = 1023 maps to only about 0.066. A cell gets 0.5 if the ray hits any object and 1
    ''' otherwise.
    ''' </summary>
    Private Function ComputeShadowMap(light As Pt0o5X3) As Single(,)
        Dim [shadows](1024, 1024) As Single

        For y As Integer = 0 To 1023
            For x As Integer = 0 To 1023
                Dim ray As Object = CreateRay(light.b, x, y)
                [shadows](x, y) = ShadowFactor(TryCast(ray, t0R3Kny))
            Next
        Next

        Return [shadows]
    End Function

    Private Function CreateRay(origin As Object, x As Integer, y As Integer) As t0R3Kny
        Dim direction As Object = BaseQuantum(x, y)

        Return New t0R3Kny(origin, direction)
    End Function

    Private Function ShadowFactor(ray As t0R3Kny) As Single
        Dim hit As Object = FindNearestHit(ray)

        Return If(TryCast(hit, n0P8MrG).F, 0.5F, 1.0F)
    End Function

    ''' <summary>
    ''' Samples a at each pixel shifted by c's (u, y) offset, clamped at the edges by
    ''' SampleBilinear, then keeps 25 percent of that sample and 75 percent of b.
    ''' </summary>
    Private Function ApplyDisplacement(a As Color(,), b As Color(,), c As Object(,)) As Color(,)

        Dim image(Width - 1, Height - 1) As Color

        For y As Integer = 0 To Height - 1

            For x As Integer = 0 To Width - 1

                Dim offset As Object = c(x, y)

                Dim u As Single = x + offset.u
                Dim v As Single = y + offset.y

                Dim sample As Color = SampleBilinear(a, u, v)

                image(x, y) = LerpColor(sample, b(x, y), 0.75F)

            Next

        Next

        Return image
    End Function

    Private Function SampleBilinear(a As Color(,), b As Single, c As Single) As Color
        ' Floor and ceiling give the four neighbours, and the fractions weight them. At 2.25, x0 =
        ' 2, x1 = 3 and fx = 0.25. A neighbour outside the array is held at its edge, where both
        ' neighbours are the same pixel.
        Dim x0 As Integer = Math.Min(Math.Max(CInt(Math.Floor(b)), 0), a.GetUpperBound(0))
        Dim y0 As Integer = Math.Min(Math.Max(CInt(Math.Floor(c)), 0), a.GetUpperBound(1))
        Dim x1 As Integer = Math.Min(Math.Max(CInt(Math.Ceiling(b)), 0), a.GetUpperBound(0))
        Dim y1 As Integer = Math.Min(Math.Max(CInt(Math.Ceiling(c)), 0), a.GetUpperBound(1))

        Dim fx As Single = b - x0
        Dim fy As Single = c - y0

        Dim topLeft As Color = a(x0, y0)
        Dim topRight As Color = a(x1, y0)
        Dim bottomLeft As Color = a(x0, y1)
        Dim bottomRight As Color = a(x1, y1)

        Dim top As Color = LerpColor(topLeft, topRight, fx)
        Dim bottom As Color = LerpColor(bottomLeft, bottomRight, fx)

        ' Blends across first and then down, so at fx = fy = 0.5 each corner contributes a
        ' quarter.
        Return LerpColor(top, bottom, fy)
    End Function

    ''' <summary>
    ''' Moves the current frame toward grey by 10 percent per unit of density, reaching full grey at
    ''' density 10 and above; density 4 gives 40 percent grey.
    ''' </summary>
    Private Function ApplyFog(a As Single(,)) As Color(,)
        Dim result(Width - 1, Height - 1) As Color

        For y As Integer = 0 To Height - 1
            For x As Integer = 0 To Width - 1
                Dim density As Single = a(x, y)
                Dim amount As Single = Math.Min(density * 0.1F, 1.0F)
                Dim fogged As Color = LerpColor(_renderContext.Pixels(x, y), Color.Gray, amount)
                result(x, y) = fogged
            Next
        Next

        Return result
    End Function

    ''' <summary>
    ''' Sums absolute differences to all 9 neighbours and marks an edge above 0.1. A lone 0.05 bump
    ''' in a flat field of 0 totals 0.4 and is marked, while each of its neighbours totals only 0.05
    ''' and is not; border cells stay False.
    ''' </summary>
    Private Function FindEdges(a As Single(,)) As Boolean(,)
        Dim edges(Width - 1, Height - 1) As Boolean

        For y As Integer = 1 To Height - 2
            For x As Integer = 1 To Width - 2
                Dim center As Single = a(x, y)
                Dim total As Single = 0.0F

                For dx As Integer = -1 To 1
                    For dy As Integer = -1 To 1
                        total += Math.Abs(center - a(x + dx, y + dy))
                    Next
                Next

                edges(x, y) = total > 0.1F
            Next
        Next

        Return edges
    End Function

    ''' <summary>
    ''' Reads each pixel from a point 2 pixels away at angle ten times the map value: a value of 0
    ''' reads (x, y + 2), and 0.157, an angle of about π/2, reads (x + 2, y).
    ''' </summary>
    Private Function ApplyDistortion(a As Single(,)) As Color(,)
        Dim result(Width - 1, Height - 1) As Color

        For y As Integer = 0 To Height - 1
            For x As Integer = 0 To Width - 1
                Dim angle As Single = a(x, y) * 10.0F
                Dim sourceX As Single = CSng(x + Math.Sin(angle) * 2)
                Dim sourceY As Single = CSng(y + Math.Cos(angle) * 2)
                result(x, y) = SampleBilinear(_renderContext.Pixels, sourceX, sourceY)
            Next
        Next

        Return result
    End Function

    ''' <summary>
    ''' Red comes from one pixel to the right, green from the pixel itself and blue from one pixel
    ''' to the left. At the edges SampleBilinear clamps, so column 0 takes its blue from column 0.
    ''' </summary>
    Private Function ApplyChromaticAberration(a As Color(,)) As Color(,)
        Dim result(Width - 1, Height - 1) As Color

        For y As Integer = 0 To Height - 1
            For x As Integer = 0 To Width - 1
                Dim red As Color = SampleBilinear(a, x + 1, y)
                Dim green As Color = SampleBilinear(a, x, y)
                Dim blue As Color = SampleBilinear(a, x - 1, y)
                result(x, y) = Color.FromArgb(red.R, green.G, blue.B)
            Next
        Next

        Return result
    End Function

    ''' <summary>
    ''' Each particle inside the image adds yellow, capped by AddColors, so overlapping particles
    ''' saturate. Pixels no particle touches keep the default Color with alpha 0, while touched ones
    ''' become opaque.
    ''' </summary>
    Private Function DrawParticles(a As Object) As Color(,)
        Dim image(Width - 1, Height - 1) As Color
        Dim particles As Object = CreateParticles(a)

        For Each particle As Object In CType(particles, List(Of Object))
            Dim x As Integer = particle.u
            Dim y As Integer = particle.y

            If x >= 0 AndAlso x < Width AndAlso y >= 0 AndAlso y < Height Then
                image(x, y) = AddColors(image(x, y), Color.Yellow)
            End If
        Next

        Return image
    End Function

    ''' <summary>
    ''' The loop runs from 0 to count inclusive, adding 11 entries.
    ''' </summary>
    Private Function CreateParticles(a As Object) As List(Of Object)
        Dim particles As New List(Of Object)()
        Dim count As Integer = 10
        Dim particle As Object

        For i As Integer = 0 To count
            Dim progress As Single = CSng(i / count)
            particles.Add(particle)
        Next

        Return particles
    End Function

    ''' <summary>
    ''' x and z each take the 41 values from -10 to 10 in steps of 0.5, giving 1681 points; each
    ''' point's y gathers one WaveHeight term per source.
    ''' </summary>
    Private Function BuildWaveField(a As Single) As List(Of Object)
        Dim points As New List(Of Object)()
        Dim sources As Object = New Object()

        For x As Single = -10 To 10 Step 0.5F
            For z As Single = -10 To 10 Step 0.5F
                Dim wave As Object = New Object()

                For Each source As Object In sources
                    wave.y += WaveHeight(wave, CType(source, Nw53Tjm), a)
                Next

                points.Add(wave)
            Next
        Next

        Return points
    End Function

    ''' <summary>
    ''' Height is amplitude a times the sine of 8 * h * V.w, so h * V.w ≈ 0.196 gives an angle near
    ''' π/2 and a height equal to a. position and l do not enter the result.
    ''' </summary>
    Private Function WaveHeight(position As Object, o As Nw53Tjm, l As Single) As Single
        Dim phase As Single = o.h * o.V.w
        Dim angle As Single = phase * 8.0F
        Dim result As Single = CSng(o.a * Math.Sin(angle))
        Return result

    End Function

    Private Sub DrawLines(ByRef image As Color(,))
        Dim directories As New List(Of p0EJo5y)()
        For Each point As p0EJo5y In directories
            FaceCamera(image, point.V, point.G)
        Next
    End Sub
    ''' <summary>
    ''' Draws steps + 1 points from a to a + b, with at least 5 steps, adding light blue inside the
    ''' image. With b = (10, 0) and w = 2, steps is 5, giving x offsets 0, 2, 4, 6, 8 and 10.
    ''' </summary>
    Private Sub FaceCamera(ByRef image As Color(,), a As Object, b As Object)
        Dim steps As Integer = Math.Max(5, b.w)

        For i As Integer = 0 To steps
            Dim x As Integer = a.u + b.u * i / steps
            Dim y As Integer = a.y + b.y * i / steps


            If x < 0 OrElse x >= Width OrElse y < 0 OrElse y >= Height Then Continue For

            image(x, y) = AddColors(image(x, y), Color.LightBlue)
        Next


    End Sub
    ''' <summary>
    ''' Seeding Random with n repeats the same 441 draws for the same n, each rounded by CInt into 1
    ''' to 6.
    ''' </summary>
    Private Function GenerateTerrain(n As Integer) As List(Of Gi87HjM)
        Dim rng As New Random(n)
        Dim heights As New List(Of Gi87HjM)()
        For i As Integer = -10 To 10

            For j As Integer = -10 To 10
                Dim h As Integer = CInt(rng.NextDouble() * 5 + 1)
            Next

        Next

        Return heights
    End Function
    ''' <summary>
    ''' 0 is sand, 1 to 3 is green, and anything else, negatives included, is white.
    ''' </summary>
    Private Function TerrainColor(a As Integer) As Color
        Select Case a
            Case 0
                Return Color.SandyBrown

            Case 1 To 3
                Return Color.Green

            Case Else
                Return Color.White

        End Select

    End Function
    Private Sub DrawSprite(a As Bitmap, b As Object, c As Object)
        Dim range As Integer = 64

        ' Centres a 64-pixel square on c's (u, z), so c.u = 100 covers columns 68 to 131, and
        ' blends the stretched texture over the frame at 75 percent.
        Dim rect = New Rectangle(CInt(c.u - range / 2), CInt(c.z - range / 2), range, range)


        Dim leftEdge As Integer = rect.Left
        Dim rightEdge As Integer = rect.Right
        Dim texCoord As Object

        ' Right and Bottom lie just outside the square.
        For x As Integer = leftEdge To rightEdge - 1

            For y As Integer = rect.Top To rect.Bottom - 1
                ' Off-screen pixels are skipped one by one, as in FaceCamera.
                If x < 0 OrElse x >= Width OrElse y < 0 OrElse y >= Height Then Continue For

                ' The texture spans the square once, from 0 at its left and top edges.
                texCoord = New With {.u = (x - leftEdge) / range, .y = (y - rect.Top) / range}
                ' Int rounds down, so the texture index stays below its width and height.
                Dim [resource] As Color = a.GetPixel(Int(texCoord.u * a.Width), Int(texCoord.y * a.Height))
                _renderContext.Pixels(x, y) = MixColors(_renderContext.Pixels(x, y), [resource], 0.75F)
            Next

        Next


    End Sub
    ''' <summary>
    ''' Same weighting as LerpColor: factor 0.75 keeps a quarter of a.
    ''' </summary>
    Private Function MixColors(a As Color, b As Color, factor As Single) As Color
        Dim red As Integer = CInt(a.R * (1.0F - factor) + b.R * factor)
        Dim green As Integer = CInt(a.G * (1.0F - factor) + b.G * factor)
        Dim blue As Integer = CInt(a.B * (1.0F - factor) + b.B * factor)

        Return Color.FromArgb(red, green, blue)
    End Function

    ''' <summary>
    ''' The indexer overwrites, so an object listed twice in _objects keeps only its later value.
    ''' </summary>
    Private Function ComputePositions(a As Single, b As Single) As Dictionary(Of Zf7r6T9, Object)
        Dim positions As New Dictionary(Of Zf7r6T9, Object)()
        Dim transform As Object = New Object()

        For Each point As Object In _objects
            positions(TryCast(point, Zf7r6T9)) = _renderContext.Vectors.Combine(transform, CType(point, Zf7r6T9).A.w)
        Next

        Return positions

    End Function

    ''' <summary>
    ''' Values above 0.5 become white with alpha value * 255, so 0.8 gives alpha 204 and no alpha
    ''' falls between 1 and 127. Values at or below 0.5 become fully transparent, and p must stay at
    ''' or below 1, or FromArgb rejects the alpha.
    ''' </summary>
    Private Function ToMask(p As Single(,)) As Color(,)
        Dim result As Color(,) = New Color(Width - 1, Height - 1) {}

        For y As Integer = 0 To Height - 1
            For x As Integer = 0 To Width - 1
                Dim value As Single = p(x, y)

                If value > 0.5F Then
                    result(x, y) = Color.FromArgb(CInt(value * 255.0F), 255, 255, 255)
                Else
                    result(x, y) = Color.Transparent
                End If
            Next

        Next
        Return TryCast(result, Color(,))
    End Function

    ''' <summary>
    ''' Builds 121 members, with i and j each running from 0 to 10. Each new member is moved by its
    ''' separation from all earlier members times a, then scaled by 0.9, so later members respond to
    ''' more neighbours.
    ''' </summary>
    Private Function SimulateFlock(a As Single) As List(Of Object)
        Dim flock As New List(Of Object)()
        Dim count As Integer = 10
        Dim radius As Single = 10.0F
        Dim damping As Single = 0.9F

        For i As Integer = 0 To count
            For j As Integer = 0 To count
                Dim position As Object = New Object()
                Dim force As Object = ComputeSeparation(position, flock, radius)
                position = position + force * a
                position = position * damping
                flock.Add(position)
            Next
        Next

        Return flock
    End Function

    ''' <summary>
    ''' The result is the origin minus strength times the sum of (position - other); one other
    ''' member at offset (1, 0, 0) with strength 10 gives (-10, 0, 0).
    ''' </summary>
    Private Function ComputeSeparation(position As Object, lines As List(Of Object), strength As Single) As Object
        Dim point As Object = _renderContext.Vectors.Origin
        For Each line As Object In lines
            Dim difference = position - line
            point -= difference * strength

        Next

        Return point
    End Function

    ''' <summary>
    ''' SortedList.Add throws on a duplicate key, so every depth in b must be distinct.
    ''' </summary>
    Private Function SortByDepth(a As Color(,), b As Single(,)) As Color(,)
        Dim result(Width - 1, Height - 1) As Color
        Dim layers As New SortedList(Of Single, Color)()

        For y As Integer = 0 To Height - 1
            For x As Integer = 0 To Width - 1
                layers.Add(b(x, y), a(x, y))
            Next
        Next

        Dim blended As Color = Color.Transparent

        For Each layer As KeyValuePair(Of Single, Color) In layers
            blended = MixColors(blended, layer.Value, 0.5F)
        Next

        Return result
    End Function

    ''' <summary>
    ''' Works on a copy of a. In each of b passes, every interior cell sends 10 percent of its
    ''' current value to one random neighbour, so a cell of 100 keeps 90 and the total is unchanged.
    ''' Cells visited later in a pass may already hold what they received earlier in that pass.
    ''' </summary>
    Private Function SumParallel(a As Single(,), b As Integer) As Single(,)
        Dim result(a.GetLength(0) - 1, a.GetLength(1) - 1) As Single
        Array.Copy(a, result, a.Length)

        Dim rnd As New Random()

        For iteration As Integer = 0 To b - 1

            For i As Integer = 1 To result.GetLength(0) - 2

                For j As Integer = 1 To result.GetLength(1) - 2

                    Dim heights As Single = result(i, j) * 0.1F


                    If heights > 0 Then
                        Dim direction As Integer = rnd.Next(0, 4)
                        Select Case direction
                            Case 0
                                result(i + 1, j) += heights

                            Case 1

                                result(i - 1, j) += heights

                            Case 2
                                result(i, j + 1) += heights

                            Case 3
                                result(i, j - 1) += heights
                            Case Else
                        End Select

                        result(i, j) -= heights
                    End If


                Next

            Next

        Next

        Return result
    End Function

    Private Sub AnimatePoints(points As List(Of Object), target As Object)
        For Each point As Object In points
            Dim phase As Single = CSng(Math.Sin(_renderContext.Vectors.Dot(point, target)) * 0.5)
            Dim offset As Object = New Object()
            MovePoint(point, offset)
        Next
    End Sub

    ''' <summary>
    ''' Adds the offset, then clamps y at zero, so a point at y = 1 moved by -3 ends at 0.
    ''' </summary>
    Private Sub MovePoint(ByRef point As Object, offset As Object)
        point = point + offset
        point.y = Math.Max(point.y, 0)
    End Sub

    ''' <summary>
    ''' Writes white with alpha from the clamped dot of each normal with the light direction; a dot
    ''' of 0.5 gives alpha 128, and a dot above 1 gives an alpha FromArgb rejects.
    ''' </summary>
    Private Function RenderLighting(a As Object(,), b As Object) As Color(,)
        Dim result(a.GetLength(0) - 1, a.GetLength(1) - 1) As Color
        Dim lightDirection As Object

        For y As Integer = 0 To a.GetLength(1) - 1
            For x As Integer = 0 To a.GetLength(0) - 1
                Dim normal As Object = a(x, y)
                Dim intensity As Single = Math.Max(0, _renderContext.Vectors.Dot(normal, lightDirection))
                result(x, y) = Color.FromArgb(CInt(intensity * 255.0F), 255, 255, 255)
            Next
        Next

        Return result
    End Function

    Private Function CreateSamples(seed As Integer, count As Integer) As List(Of Ha30YxQ)
        Dim trace As Object = New Random(seed)
        Dim results As New List(Of Ha30YxQ)()

        Return results
    End Function
    Private Function MarkVisible(a As List(Of Gi87HjM), points As Object) As Boolean(,)
        Dim heights(Width - 1, Height - 1) As Boolean
        Dim blocked As Boolean


        For Each point As Gi87HjM In a

            Dim vector As Object = New t0R3Kny(points, point.y - points) ' make ray

            If blocked Then
                heights(CInt(point.y.u), CInt(point.y.z)) = True
            End If

        Next


        Return heights

    End Function

    ''' <summary>
    ''' Each interior cell keeps 90 percent of itself, gains 10 percent of its four neighbours' sum
    ''' plus a little random noise, and is floored at 0; border cells of the result stay 0. A cell
    ''' of 1 among neighbours of 1 becomes 1.3 plus noise.
    ''' </summary>
    Private Function SimulateFire(a As Single(,), b As Single) As Single(,)
        Dim result As Single(,) = New Single(a.GetLength(0) - 1, a.GetLength(1) - 1) {}

        Dim rnd As New Random()


        For i As Integer = 1 To a.GetLength(0) - 2

            For j As Integer = 1 To a.GetLength(1) - 2
                Dim decay = a(i, j) * 0.9F
                Dim flowout = (a(i + 1, j) + a(i - 1, j) + a(i, j + 1) + a(i, j - 1)) * 0.1F

                result(i, j) = Math.Max(0.0F, decay + flowout + CSng(rnd.NextDouble() * 0.05000000074505806))
            Next

        Next


        Return result
    End Function

    ''' <summary>
    ''' Places 100 points from the origin toward a at progress 0, 0.01, ... 0.99, so a itself is
    ''' never drawn; each point inside the image adds gold.
    ''' </summary>
    Private Function DrawTrail(a As Object) As Color(,)
        Dim image(Width - 1, Height - 1) As Color
        Dim count As Integer = 100

        For i As Integer = 0 To count - 1
            Dim progress As Single = CSng(i / count)
            Dim x As Integer = a.u * progress
            Dim y As Integer = a.y * progress

            If x >= 0 AndAlso x < Width AndAlso y >= 0 AndAlso y < Height Then
                image(x, y) = AddColors(image(x, y), Color.Gold)
            End If
        Next

        Return image
    End Function

    ''' <summary>
    ''' Adds up to 0.01 to b wherever a exceeds 0.5; b must be at least as large as a on both axes.
    ''' </summary>
    Private Sub AddNoise(a As Single(,), ByRef b As Single(,))
        Dim rnd As New Random()

        For x As Integer = 0 To a.GetLength(0) - 1
            For y As Integer = 0 To a.GetLength(1) - 1
                If a(x, y) > 0.5F Then
                    b(x, y) += CSng(rnd.NextDouble() * 0.01F)
                End If
            Next
        Next
    End Sub

    Private Sub RotateBitmap(ByRef a As Bitmap, b As Single)
        Dim temp As New Bitmap(a.Width, a.Height)
        Using canvas As Graphics = Graphics.FromImage(temp)
            ' and translate to center
            canvas.TranslateTransform(CSng(a.Width / 2), CSng(a.Height / 2))
            ' and then rotate
            canvas.RotateTransform(b)
            ' The TranslateTransform is cumulative so translate the center back
            canvas.TranslateTransform(CSng(-a.Width / 2), CSng(-a.Height / 2))
            canvas.DrawImage(a, 0, 0)
        End Using

        ' Because a is ByRef, the caller's variable now refers to temp. b is in degrees, and any
        ' part of the rotated image outside the original width and height is clipped.
        a = temp
        Return

    End Sub
    ''' <summary>
    ''' Draws a columns of bars up from the bottom row. Column k reads map(k * stride), where stride
    ''' = map.Length \ a, and fills that value times b rows: with 512 values, a = 128 and b = 100,
    ''' column 3 reads map(12), and a value of 0.5 fills 50 rows with red 128. Values must lie in 0
    ''' to 1.
    ''' </summary>
    Private Function DrawSpectrum(map As Single(), a As Integer, b As Integer) As Color(,)
        Dim result As Color(,) = New Color(a - 1, b - 1) {}

        Dim stride As Integer = map.Length \ a

        For bounce As Integer = 0 To a - 1

            Dim length As Single = map(bounce * stride) * b
            Dim longs As Integer = CInt(length)
            For i As Integer = 0 To longs - 1
                result(bounce, b - i - 1) = Color.FromArgb(255, CInt(255.0F * map(bounce * stride)), 0, 0)
            Next

        Next

        Return TryCast(result, Color(,))
    End Function


    ''' <summary>
    ''' Adds t times the mean of the four neighbours to each interior cell and floors it at 0; a
    ''' cell of 2 whose neighbours sum to 4 becomes 2.5 at t = 0.5. Unlike SumParallel, nothing is
    ''' taken from the cell, and border cells of the result are 0.
    ''' </summary>
    Private Function Diffuse(a As Single(,), t As Single) As Single(,)
        Dim result As Single(,) = New Single(a.GetLength(0) - 1, a.GetLength(1) - 1) {}



        For i As Integer = 1 To a.GetLength(0) - 2

            For j As Integer = 1 To a.GetLength(1) - 2


                Dim flowout = (a(i + 1, j) + a(i - 1, j) + a(i, j + 1) + a(i, j - 1)) * 0.25F
                result(i, j) = Math.Max(0.0F, a(i, j) + flowout * t)
            Next

        Next


        Return result
    End Function
#End Region


End Class
