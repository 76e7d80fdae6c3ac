Imports System.Net.Mail
Imports System.Security.Permissions
Imports ICSharpCode.SharpZipLib.Zip

Imports System.Data.SQLite
Imports System.Data.Common
Imports CubeDoc.Types
Imports CubeDoc.Consts
Imports CubeDoc.Strings
Imports CubeDoc.Utilities
Imports CubeDoc.Validations
Imports LibrettoMisure
Imports ArchPunti
Imports CaratteristichePuntiGPS
Imports System.Net.NetworkInformation
Imports MappeInternet
Imports CoordinateSystems
Imports CubeOffice.ModuloGestioneSquadre
Imports ThEditor
Imports CubeDoc
Imports AppShared
Imports RefSystemDatum
Imports CubeADriver
Imports TriVinc
Imports Postprocessing
Imports ImgStore
Imports ICSharpCode.SharpZipLib.Zip.FastZip
Imports Pregeo1060
Imports Pregeo1060.Specifiche
Imports ExifMetadata
Imports Ribbon1.CubeOfficeRibbon
Imports Ribbon1.Specifiche
Imports ActivationCube

Partial Public Class rito
    Inherits RibbonForm

#Region "Routines"

    ''' <summary>
    ''' Draws the marker of Punto into BufferGraphic according to Punto.Simbolo. Values 1 to 15 are
    ''' built-in shapes and values above 100 use the segment list in Punto.VertSimb. Any other value
    ''' draws nothing. DimSimb is the symbol span in world units. Each vertex is offset from
    ''' Punto.Pos, made relative to OrigineVista3D, projected with the view sines and cosines and
    ''' DistPtoVis, and then mapped to screen units.
    ''' </summary>
    Private Sub DisegnaSimboloPunto3D(Punto As CubeDoc.CubePuntoTopo, Penna As Pen, BufferGraphic As Graphics)
        ' PuntiSimbolo holds System.Drawing.Point values, whose X and Y are Integer, so every
        ' projected screen coordinate is stored as a whole number. The array is local to the call.
        ' Each case sizes it with ReDim before writing. Cases that draw two figures either ReDim
        ' again or overwrite every element they use. Nothing in this method creates or disposes
        ' Penna or BufferGraphic, so both stay owned by the caller, which also decides what
        ' surface the lines land on.
        Dim PuntiSimbolo() As Point
        ' One loop variable is shared by the ring loops (0 to 100 step 1), the cross and star
        ' loops (step 2) and the custom-segment loop. It is never read after a loop ends, so each
        ' loop can safely start it afresh.
        Dim counter As Integer

        ' The four values are passed to From3Dto2DX and From3Dto2DY in the order SinOriz, SinVert,
        ' CosOriz, CosVert, sines first. That differs from the order in which they are assigned
        ' below. Every call in this method keeps that argument order. A new call written in
        ' declaration order would hand the functions different values in those slots.
        Dim SinOriz, CosOriz, SinVert, CosVert As Double

        ' This sets the width on the pen the caller passed in. The caller's pen is still width 1
        ' after this method returns.
        Penna.Width = 1
        ' AngOriz and AngVert are angles in a 400-unit full turn, and π/200 turns them into
        ' radians. Example: 100 gives π/2, 200 gives π, 400 gives 2π. RotSimb goes into Math.Sin
        ' and Math.Cos with no conversion, so the symbol rotation is already in radians and must
        ' not get this factor.
        SinOriz = Math.Sin(AngOriz * Math.PI / 200)
        ' Another example on the same 400-unit scale: AngOriz 50 gives π/4, so SinOriz and CosOriz
        ' are both about 0.7071. AngOriz 0 gives SinOriz 0 and CosOriz 1.
        CosOriz = Math.Cos(AngOriz * Math.PI / 200)
        ' AngVert uses the same 400-unit scale as AngOriz. Example: AngVert 300 gives 3π/2, so
        ' SinVert is −1. CosVert is then not exactly 0 but about −1.8e−16, because Math.Cos of the
        ' floating-point 3π/2 is not exact.
        SinVert = Math.Sin(AngVert * Math.PI / 200)
        ' The view sines and cosines are computed once per call. Every vertex is projected twice,
        ' once for X and once for Y, so a 101-point ring alone uses them in 202 projections.
        CosVert = Math.Cos(AngVert * Math.PI / 200)

        ' In the built-in shapes an offset at angle a is (sin a, cos a) times the radius, measured
        ' from +Y. RotSimb 0 therefore points the first arm along +Y, and a growing RotSimb turns
        ' it clockwise toward +X. Every vertex keeps Punto.Pos.z, so each marker is a flat figure
        ' in the horizontal plane through the point and tilts with the view like the rest of the
        ' drawing.
        Select Case Punto.Simbolo
            ' Each Case stands alone. Visual Basic does not fall through, so once the matched
            ' branch finishes, control leaves the Select Case and the sub returns. Case 1 is a
            ' plain cross. Example with RotSimb π/2 and DimSimb 2: point 0 is at offset (−1, 0),
            ' point 1 at (+1, 0), point 2 at (0, +1) and point 3 at (0, −1). The cross keeps its
            ' shape and only turns.
            Case 1
                ' ReDim with bound 3 gives four elements, indexes 0 to 3, one pair per arm. Points
                ' 0 and 1 lie DimSimb/2 on either side of the centre along RotSimb. Points 2 and 3
                ' lie along RotSimb + π/2. Each arm therefore spans DimSimb. Example: DimSimb 2
                ' gives arms reaching 1 from the point in each direction.
                ReDim PuntiSimbolo(3)
                '1° punto
                PuntiSimbolo(0).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                ' The Y coordinate projects the same world point as X, with identical arguments.
                ' Any change to the offsets has to be made in both calls, or X and Y will come
                ' from different points.
                PuntiSimbolo(0).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '2° punto
                PuntiSimbolo(1).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                ' Trace for point 1 with Pos (10, 20, 5), DimSimb 2, RotSimb 0 and OrigineVista3D
                ' (0, 0, 0). The offset is (+1·sin 0, +1·cos 0) = (0, 1), so both projection calls
                ' receive (10, 21, 5). Point 0 receives (10, 19, 5), which gives the vertical arm
                ' at RotSimb 0.
                PuntiSimbolo(1).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '3° punto
                PuntiSimbolo(2).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                ' Adding π/2 to the angle swaps the roles of sine and cosine: sin(R+π/2) = cos R
                ' and cos(R+π/2) = −sin R. With RotSimb 0 and DimSimb 2 this point therefore gets
                ' offset −(1·1, 1·0) = (−1, 0), the left end of the horizontal arm.
                PuntiSimbolo(2).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '4° punto
                PuntiSimbolo(3).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                ' This is the opposite end of the second arm. With RotSimb 0 and DimSimb 2 its
                ' offset is (+1, 0). Points 2 and 3 are exact negatives of each other, so the arm
                ' stays centred on Punto.Pos at any RotSimb.
                PuntiSimbolo(3).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '
                For counter = 0 To 3 Step 2
                    ' Step 2 draws 0–1 and 2–3 as two separate segments. Drawing all four points
                    ' as one path would add an extra segment from 1 to 2.
                    BufferGraphic.DrawLine(Penna, PuntiSimbolo(counter), PuntiSimbolo(counter + 1))
                Next counter
            ' A plain circle of diameter DimSimb, with radius DimSimb/2 in world units.
            Case 2
                ' Bound 100 gives 101 elements, one per ring vertex.
                ReDim PuntiSimbolo(100)
                ' Counter 0 to 100 gives 101 vertices spaced 2π/100 (3.6°) apart. Vertex 100 falls
                ' on the same angle as vertex 0, so the ring is already closed before DrawPolygon
                ' adds its own closing side. RotSimb is not used here because a circle looks the
                ' same at any rotation.
                For counter = 0 To 100 Step 1
                    ' Math.PI * 2 / 100 * counter is evaluated left to right as (2π/100)·counter,
                    ' about 0.0628 rad per step. Counter 25 gives π/2, counter 50 gives π and
                    ' counter 75 gives 3π/2. The sine feeds x and the cosine feeds y, so vertex 0
                    ' is at the top (+Y), vertex 25 at +X and vertex 50 at −Y. The ring is
                    ' therefore traced clockwise with +Y up.
                    PuntiSimbolo(counter).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                              Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Math.PI * 2 / 100 * counter) - OrigineVista3D.x, _
                                              Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Math.PI * 2 / 100 * counter) - OrigineVista3D.y, _
                                              Punto.Pos.z - OrigineVista3D.z))
                    ' This is the same world point as the X assignment above. For DimSimb 2 and
                    ' counter 25, both calls get Pos + (1, 0) minus OrigineVista3D.
                    PuntiSimbolo(counter).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                              Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Math.PI * 2 / 100 * counter) - OrigineVista3D.x, _
                                              Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Math.PI * 2 / 100 * counter) - OrigineVista3D.y, _
                                              Punto.Pos.z - OrigineVista3D.z))
                Next counter
                ' The ring is drawn only when its radius times FattScreen3D lies strictly between
                ' 0.1 and 100000. Example: DimSimb 1 with FattScreen3D 50 gives 25, so it is
                ' drawn. DimSimb 0.001 with the same scale gives 0.025, so it is skipped. The test
                ' looks only at FattScreen3D, not at DistPtoVis or the view angles. The
                ' straight-line shapes have no such test and are always drawn.
                If Punto.DimSimb / 2 * FattScreen3D > 0.1F And Punto.DimSimb / 2 * FattScreen3D < 100000 Then
                    ' All 202 ring projections have already run when the test is reached, so a
                    ' ring that fails the test still costs the full computation. A negative
                    ' DimSimb or a negative FattScreen3D makes the product negative, which fails
                    ' the lower bound, so the ring is skipped. VB's And evaluates both
                    ' comparisons, and only their combined result decides the draw.
                    BufferGraphic.DrawPolygon(Penna, PuntiSimbolo)
                End If
            ' An equilateral triangle inscribed in the circle of radius DimSimb/2, with the first
            ' vertex at RotSimb and the others 120° and 240° further on. Side = DimSimb/2·√3 ≈
            ' 0.866·DimSimb, so DimSimb 2 gives a side of 1.732. Point 3 repeats point 0 so that
            ' DrawLines closes the third side.
            Case 3
                ' Example with RotSimb 0 and DimSimb 2: vertex 0 is at offset (0, 1), vertex 1 at
                ' (sin 120°, cos 120°) = (0.866, −0.5) and vertex 2 at (−0.866, −0.5). The apex
                ' points along +Y and the base lies 0.5 below the centre. The triangle therefore
                ' reaches 1 above Punto.Pos but only 0.5 below it, so it is not vertically centred
                ' in its span.
                ReDim PuntiSimbolo(3)
                '1° punto
                PuntiSimbolo(0).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                ' Unlike the cross, all triangle vertices use a + sign, and the three positions
                ' come only from the added angle: 0, 2π/3 and 4π/3. VB's / always divides in
                ' floating point, so DimSimb 3 gives a circumradius of 1.5, not 1.
                PuntiSimbolo(0).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '2° punto
                PuntiSimbolo(1).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI * 2 / 3) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI * 2 / 3) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                ' Math.PI * 2 / 3 is (2π)/3 ≈ 2.094 rad, or 120°. The 4π/3 vertex below depends on
                ' the same step, so changing one without the other makes the triangle irregular.
                PuntiSimbolo(1).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI * 2 / 3) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI * 2 / 3) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '3° punto
                PuntiSimbolo(2).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI * 4 / 3) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI * 4 / 3) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                ' Math.PI * 4 / 3 ≈ 4.189 rad, or 240°. With RotSimb π this vertex and vertex 1
                ' swap sides, and the apex points along −Y.
                PuntiSimbolo(2).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI * 4 / 3) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI * 4 / 3) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '4° punto
                PuntiSimbolo(3).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                ' Element 3 is computed again with the same arguments as element 0 instead of
                ' being copied by assignment as the square cases do. Any edit to vertex 0 has to
                ' be repeated here, or the outline will not close on its start.
                PuntiSimbolo(3).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '
                BufferGraphic.DrawLines(Penna, PuntiSimbolo)
            ' A square of side DimSimb, centred on the point and turned by RotSimb.
            Case 4
                ' The corner distance is DimSimb·0.70710677 (√2/2 as Single), half the diagonal of
                ' a square of side DimSimb. Example: DimSimb 2 puts the corners 1.414 from the
                ' centre and gives sides of 2. The minus sign adds π, so the corners come at 5π/4,
                ' 7π/4, π/4 and 3π/4 past RotSimb, in order around the square. Element 4 repeats
                ' element 0 because DrawLines leaves the path open and would otherwise miss the
                ' fourth side.
                ReDim PuntiSimbolo(4)
                '1° punto
                PuntiSimbolo(0).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI / 4 + Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI / 4 + Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                ' Example with RotSimb π/4 and DimSimb 2: the angle becomes π/2, so this corner's
                ' offset is −1.414·(1, 0) = (−1.414, 0). The square then stands on a corner, as a
                ' diamond with its corners on the axes 1.414 from the point.
                PuntiSimbolo(0).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI / 4 + Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI / 4 + Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '2° punto
                PuntiSimbolo(1).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 3 / 4 + Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 3 / 4 + Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                ' With RotSimb 0 and DimSimb 2 this second corner is at offset (−1, +1), since
                ' sin(3π/4) = 0.707 and cos(3π/4) = −0.707. The first corner was (−1, −1), so the
                ' first side runs parallel to Y at x = −1, with length 2.
                PuntiSimbolo(1).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 3 / 4 + Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 3 / 4 + Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '3° punto
                PuntiSimbolo(2).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 5 / 4 + Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 5 / 4 + Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                ' Continuing the RotSimb 0, DimSimb 2 example, this corner is at (+1, +1) because
                ' sin(5π/4) and cos(5π/4) are both −0.707 and the leading minus flips them.
                PuntiSimbolo(2).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 5 / 4 + Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 5 / 4 + Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '4° punto
                PuntiSimbolo(3).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 7 / 4 + Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 7 / 4 + Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                ' The fourth corner of the same example is (+1, −1). DrawLines then traces (−1,−1)
                ' → (−1,1) → (1,1) → (1,−1) → (−1,−1), once element 4 copies element 0.
                PuntiSimbolo(3).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 7 / 4 + Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 7 / 4 + Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '5° punto
                PuntiSimbolo(4) = PuntiSimbolo(0)
                '
                BufferGraphic.DrawLines(Penna, PuntiSimbolo)
            ' A circle of diameter DimSimb with a cross of the same span over it. The arm ends
            ' touch the ring. The cross is outside the size test, so it is drawn even when the
            ' ring is skipped.
            Case 5
                ' The ring uses the same formula and sizes as case 2. Cases 2, 5, 9, 11 and 13
                ' each ReDim to 100 and loop 0 to 100, so a change of ring resolution has to be
                ' made in all five.
                ReDim PuntiSimbolo(100)
                ' The loop bound has to match the ReDim bound: 0 To 100 fills all 101 elements. A
                ' lower bound would leave the trailing elements at the default Point (0, 0), and
                ' DrawPolygon would run sides to the surface origin.
                For counter = 0 To 100 Step 1
                    ' With DimSimb 2, counter 0 lands at Pos + (0, 1). With RotSimb 0, that is
                    ' also the end of the cross's +RotSimb arm drawn afterwards.
                    PuntiSimbolo(counter).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                              Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Math.PI * 2 / 100 * counter) - OrigineVista3D.x, _
                                              Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Math.PI * 2 / 100 * counter) - OrigineVista3D.y, _
                                              Punto.Pos.z - OrigineVista3D.z))
                    PuntiSimbolo(counter).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                              Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Math.PI * 2 / 100 * counter) - OrigineVista3D.x, _
                                              Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Math.PI * 2 / 100 * counter) - OrigineVista3D.y, _
                                              Punto.Pos.z - OrigineVista3D.z))
                Next counter
                ' These are the same bounds as case 2. For DimSimb 2 the product is just
                ' FattScreen3D, so the ring shows for FattScreen3D above 0.1 and below 100000.
                If Punto.DimSimb / 2 * FattScreen3D > 0.1F And Punto.DimSimb / 2 * FattScreen3D < 100000 Then
                    BufferGraphic.DrawPolygon(Penna, PuntiSimbolo)
                End If
                ' ReDim replaces the 101-point ring with a new four-element array for the cross.
                ' The ring points are no longer needed once DrawPolygon has run.
                ReDim PuntiSimbolo(3)
                '1° punto
                PuntiSimbolo(0).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                ' Cross point 0 lies DimSimb/2 back along RotSimb. Example with RotSimb π and
                ' DimSimb 2: sin π ≈ 0 and cos π = −1, so the offset is (0, +1). The arm ends
                ' swap, and a symmetric cross looks the same as at RotSimb 0.
                PuntiSimbolo(0).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '2° punto
                PuntiSimbolo(1).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(1).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '3° punto
                PuntiSimbolo(2).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(2).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '4° punto
                PuntiSimbolo(3).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(3).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '
                For counter = 0 To 3 Step 2
                    ' With DimSimb 0 both endpoints coincide, so each DrawLine receives the same
                    ' point twice. The ring above was already skipped, because 0 fails the > 0.1
                    ' test.
                    BufferGraphic.DrawLine(Penna, PuntiSimbolo(counter), PuntiSimbolo(counter + 1))
                Next counter
            ' A square of side DimSimb with a cross of span DimSimb. With the shared RotSimb the
            ' arms end at the midpoints of the sides, DimSimb/2 from the centre, and not at the
            ' corners, 0.707·DimSimb away.
            Case 6
                ' The square uses the same corner formula as case 4, √2/2·DimSimb at steps of π/2
                ' from π/4. With RotSimb 0 and DimSimb 2 its corners are (±1, ±1).
                ReDim PuntiSimbolo(4)
                '1° punto
                PuntiSimbolo(0).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI / 4 + Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI / 4 + Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                ' The shared RotSimb keeps the arm ends on the side midpoints at any rotation.
                ' Example with RotSimb π/4 and DimSimb 2: the corners come at (−1.414, 0) and (0,
                ' 1.414), and that side's midpoint (−0.707, 0.707) is exactly where the cross
                ' point at RotSimb + π/2 lands.
                PuntiSimbolo(0).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI / 4 + Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI / 4 + Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '2° punto
                PuntiSimbolo(1).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 3 / 4 + Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 3 / 4 + Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(1).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 3 / 4 + Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 3 / 4 + Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '3° punto
                PuntiSimbolo(2).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 5 / 4 + Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 5 / 4 + Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(2).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 5 / 4 + Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 5 / 4 + Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '4° punto
                PuntiSimbolo(3).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 7 / 4 + Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 7 / 4 + Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(3).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 7 / 4 + Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 7 / 4 + Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '5° punto
                PuntiSimbolo(4) = PuntiSimbolo(0)
                ' The square path is drawn before the array is reallocated for the cross.
                BufferGraphic.DrawLines(Penna, PuntiSimbolo)
                ' The cross array has four elements, not five. The step-2 loop draws pairs and
                ' never needs a closing point.
                ReDim PuntiSimbolo(3)
                '1° punto
                PuntiSimbolo(0).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(0).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '2° punto
                PuntiSimbolo(1).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(1).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '3° punto
                PuntiSimbolo(2).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(2).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '4° punto
                PuntiSimbolo(3).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(3).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                ' Counter 0 draws the arm along RotSimb (points 0–1), and counter 2 draws the
                ' perpendicular arm (points 2–3).
                For counter = 0 To 3 Step 2
                    BufferGraphic.DrawLine(Penna, PuntiSimbolo(counter), PuntiSimbolo(counter + 1))
                Next counter
            ' A triangle inscribed in the circle of radius DimSimb/2, plus a cross of span
            ' DimSimb. The first triangle vertex falls on the end of the +RotSimb arm.
            Case 7
                ' The triangle matches case 3. Example with DimSimb 2 and RotSimb 0: the base lies
                ' at y = −0.5, while the −RotSimb cross arm reaches y = −1, so that arm extends
                ' 0.5 past the base. The side arms reach x = ±1, but the triangle sides cross the
                ' x axis at about ±0.577, so each side arm sticks out about 0.42.
                ReDim PuntiSimbolo(3)
                '1° punto
                PuntiSimbolo(0).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(0).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '2° punto
                PuntiSimbolo(1).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI * 2 / 3) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI * 2 / 3) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                ' This is the second triangle vertex, 120° past RotSimb. With DimSimb 2 and
                ' RotSimb 0 it is (0.866, −0.5), inside the reach of the +X arm, which ends at (1,
                ' 0).
                PuntiSimbolo(1).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI * 2 / 3) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI * 2 / 3) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '3° punto
                PuntiSimbolo(2).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI * 4 / 3) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI * 4 / 3) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(2).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI * 4 / 3) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI * 4 / 3) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '4° punto
                PuntiSimbolo(3).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                ' The closing vertex repeats vertex 0, which also coincides with the +RotSimb end
                ' of the cross computed below. An edit to either formula moves only one of them.
                PuntiSimbolo(3).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '
                BufferGraphic.DrawLines(Penna, PuntiSimbolo)
                ' ReDim with bound 3 again gives the four cross endpoints. The triangle points
                ' have already been drawn.
                ReDim PuntiSimbolo(3)
                '1° punto
                PuntiSimbolo(0).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                ' The cross starts at the −RotSimb end. With RotSimb 0 and DimSimb 2 that is (0,
                ' −1), below the triangle's base.
                PuntiSimbolo(0).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '2° punto
                PuntiSimbolo(1).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(1).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '3° punto
                PuntiSimbolo(2).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(2).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '4° punto
                PuntiSimbolo(3).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(3).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                For counter = 0 To 3 Step 2
                    BufferGraphic.DrawLine(Penna, PuntiSimbolo(counter), PuntiSimbolo(counter + 1))
                Next counter
            ' An eight-ray star spanning DimSimb, with no enclosing circle.
            Case 8
                ' Eight endpoints forming four diameters, along RotSimb, RotSimb + 90°, RotSimb +
                ' 45° and RotSimb + 135°. Each consecutive pair holds the two opposite ends of one
                ' diameter.
                ReDim PuntiSimbolo(7)
                '1° punto
                PuntiSimbolo(0).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                ' Example with RotSimb 0 and DimSimb 2: points 0 and 1 are (0, −1) and (0, 1), and
                ' points 2 and 3 are (−1, 0) and (1, 0). So far this is the same cross as case 1.
                PuntiSimbolo(0).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '2° punto
                PuntiSimbolo(1).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(1).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '3° punto
                PuntiSimbolo(2).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(2).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '4° punto
                PuntiSimbolo(3).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(3).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '5° punto
                PuntiSimbolo(4).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                ' Points 4 and 5 use RotSimb + π/4. With RotSimb 0 and DimSimb 2 they are (−0.707,
                ' −0.707) and (0.707, 0.707), the diagonal from lower left to upper right.
                PuntiSimbolo(4).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '6° punto
                PuntiSimbolo(5).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(5).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '7° punto
                PuntiSimbolo(6).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI * 3 / 4) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI * 3 / 4) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                ' Points 6 and 7 use RotSimb + 3π/4, where sine is 0.707 and cosine is −0.707.
                ' Point 6 is therefore (−0.707, +0.707) and point 7 is (0.707, −0.707), the other
                ' diagonal. The four diameters are 45° apart, so the eight tips are evenly spaced
                ' on the circle of radius DimSimb/2.
                PuntiSimbolo(6).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI * 3 / 4) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI * 3 / 4) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '8° punto
                PuntiSimbolo(7).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI * 3 / 4) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI * 3 / 4) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(7).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI * 3 / 4) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI * 3 / 4) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '
                For counter = 0 To 7 Step 2
                    ' Counter takes 0, 2, 4 and 6, so four lines are drawn, each through the
                    ' centre. Together they make an eight-pointed star spanning DimSimb.
                    BufferGraphic.DrawLine(Penna, PuntiSimbolo(counter), PuntiSimbolo(counter + 1))
                Next counter
            ' A circle of diameter DimSimb with the eight-ray star over it. Both use radius
            ' DimSimb/2, so the star tips touch the ring.
            Case 9
                ' The ring has no RotSimb term, but the star does. Turning the symbol moves the
                ' star tips around a fixed ring.
                ReDim PuntiSimbolo(100)
                ' The ring is a 100-sided polygon, so between vertices it lies inside the true
                ' circle by up to r·(1 − cos 1.8°), about 0.05% of r. With RotSimb 0, the star
                ' tips at 0°, 90°, 180° and 270° fall on vertices 0, 25, 50 and 75. The 45° tips
                ' fall between vertices 12 and 13 and reach that tiny margin past the drawn ring.
                For counter = 0 To 100 Step 1
                    PuntiSimbolo(counter).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                              Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Math.PI * 2 / 100 * counter) - OrigineVista3D.x, _
                                              Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Math.PI * 2 / 100 * counter) - OrigineVista3D.y, _
                                              Punto.Pos.z - OrigineVista3D.z))
                    PuntiSimbolo(counter).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                              Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Math.PI * 2 / 100 * counter) - OrigineVista3D.x, _
                                              Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Math.PI * 2 / 100 * counter) - OrigineVista3D.y, _
                                              Punto.Pos.z - OrigineVista3D.z))
                Next counter
                ' If the ring fails the size test, the star below is still drawn.
                If Punto.DimSimb / 2 * FattScreen3D > 0.1F And Punto.DimSimb / 2 * FattScreen3D < 100000 Then
                    BufferGraphic.DrawPolygon(Penna, PuntiSimbolo)
                End If
                ' The star needs eight endpoints, so the ring array is replaced by an
                ' eight-element one.
                ReDim PuntiSimbolo(7)
                '1° punto
                PuntiSimbolo(0).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                ' The eight star endpoints are built exactly as in case 8. An edit to the star has
                ' to be made in both cases to keep them matching.
                PuntiSimbolo(0).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '2° punto
                PuntiSimbolo(1).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(1).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '3° punto
                PuntiSimbolo(2).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(2).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '4° punto
                PuntiSimbolo(3).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(3).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '5° punto
                PuntiSimbolo(4).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(4).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '6° punto
                PuntiSimbolo(5).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(5).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '7° punto
                PuntiSimbolo(6).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI * 3 / 4) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI * 3 / 4) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(6).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI * 3 / 4) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI * 3 / 4) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '8° punto
                PuntiSimbolo(7).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI * 3 / 4) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI * 3 / 4) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(7).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI * 3 / 4) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI * 3 / 4) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '
                For counter = 0 To 7 Step 2
                    BufferGraphic.DrawLine(Penna, PuntiSimbolo(counter), PuntiSimbolo(counter + 1))
                Next counter
            ' The four corners lie DimSimb/2 from the centre at 45° and 135° either side of
            ' RotSimb. That puts them on the circle used by the round symbols. Example: DimSimb 2
            ' puts each corner 1 from the point.
            Case 10
                ' The corners are used in the order 5π/4, π/4, 3π/4, 7π/4 past RotSimb, then back
                ' to 5π/4. With RotSimb 0 and DimSimb 2 the path runs (−0.707,−0.707) →
                ' (0.707,0.707) → (0.707,−0.707) → (−0.707,0.707) → back to the start. This draws
                ' both diagonals plus the two sides parallel to Y, a bow-tie shape, and the sides
                ' parallel to X are not drawn.
                ReDim PuntiSimbolo(4)
                '1° punto
                PuntiSimbolo(0).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                ' Points 0 and 1 are opposite ends of one diameter, at RotSimb + π/4 with a minus
                ' and a plus sign. With RotSimb 0 and DimSimb 2 they are (−0.707, −0.707) and
                ' (0.707, 0.707).
                PuntiSimbolo(0).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '2° punto
                PuntiSimbolo(1).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(1).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '3° punto
                PuntiSimbolo(2).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI * 3 / 4) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI * 3 / 4) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                ' Point 2 takes + at 3π/4 and gives (0.707, −0.707). Point 3 takes − at 3π/4 and
                ' gives (−0.707, 0.707). Because of this ordering, each side drawn joins corners
                ' with the same x coordinate.
                PuntiSimbolo(2).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI * 3 / 4) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI * 3 / 4) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '4° punto
                PuntiSimbolo(3).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI * 3 / 4) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI * 3 / 4) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(3).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI * 3 / 4) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI * 3 / 4) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '5° punto
                PuntiSimbolo(4) = PuntiSimbolo(0)
                '
                For counter = 0 To 7 Step 2
                    BufferGraphic.DrawLines(Penna, PuntiSimbolo)
                Next counter
            ' A circle of radius DimSimb/4, half the size of the ring in case 2, inside a cross of
            ' span DimSimb. The arms extend DimSimb/4 beyond the ring on each side.
            Case 11
                ' The ring radius here is DimSimb/4. Example with DimSimb 4: the ring has radius 1
                ' and its vertex 0 sits at Pos + (0, 1), while the cross arms reach 2 from the
                ' point.
                ReDim PuntiSimbolo(100)
                For counter = 0 To 100 Step 1
                    PuntiSimbolo(counter).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                              Punto.Pos.x + Punto.DimSimb / 4 * Math.Sin(Math.PI * 2 / 100 * counter) - OrigineVista3D.x, _
                                              Punto.Pos.y + Punto.DimSimb / 4 * Math.Cos(Math.PI * 2 / 100 * counter) - OrigineVista3D.y, _
                                              Punto.Pos.z - OrigineVista3D.z))
                    PuntiSimbolo(counter).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                              Punto.Pos.x + Punto.DimSimb / 4 * Math.Sin(Math.PI * 2 / 100 * counter) - OrigineVista3D.x, _
                                              Punto.Pos.y + Punto.DimSimb / 4 * Math.Cos(Math.PI * 2 / 100 * counter) - OrigineVista3D.y, _
                                              Punto.Pos.z - OrigineVista3D.z))
                Next counter
                ' The size test uses DimSimb/4, the radius actually drawn, with the same 0.1 and
                ' 100000 bounds.
                If Punto.DimSimb / 4 * FattScreen3D > 0.1F And Punto.DimSimb / 4 * FattScreen3D < 100000 Then
                    BufferGraphic.DrawPolygon(Penna, PuntiSimbolo)
                End If
                ' Four entries for the cross, which spans DimSimb, twice the diameter of the ring
                ' above.
                ReDim PuntiSimbolo(3)
                '1° punto
                PuntiSimbolo(0).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                ' The cross endpoints use DimSimb/2, not the ring's DimSimb/4. Changing one factor
                ' does not change the other.
                PuntiSimbolo(0).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '2° punto
                PuntiSimbolo(1).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(1).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '3° punto
                PuntiSimbolo(2).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(2).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '4° punto
                PuntiSimbolo(3).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(3).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '
                For counter = 0 To 3 Step 2
                    BufferGraphic.DrawLine(Penna, PuntiSimbolo(counter), PuntiSimbolo(counter + 1))
                Next counter
            ' A square of side DimSimb/2 (the extra 0.5 factor) with a cross of span DimSimb. The
            ' arms cross the sides DimSimb/4 from the centre and end DimSimb/2 away. Example:
            ' DimSimb 4 gives corners 1.414 from the point and arm ends 2 from it.
            Case 12
                ' The corner distance is DimSimb·0.5·0.70710677 ≈ 0.354·DimSimb. Example with
                ' DimSimb 2 and RotSimb 0: the corners are (±0.5, ±0.5), giving a side of 1. The
                ' cross then reaches (0, ±1) and (±1, 0), twice as far as the sides.
                ReDim PuntiSimbolo(4)
                '1° punto
                PuntiSimbolo(0).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb * 0.5 * 0.70710677F * Math.Sin(Math.PI / 4 + Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb * 0.5 * 0.70710677F * Math.Cos(Math.PI / 4 + Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(0).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb * 0.5 * 0.70710677F * Math.Sin(Math.PI / 4 + Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb * 0.5 * 0.70710677F * Math.Cos(Math.PI / 4 + Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '2° punto
                PuntiSimbolo(1).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb * 0.5 * 0.70710677F * Math.Sin(Math.PI * 3 / 4 + Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb * 0.5 * 0.70710677F * Math.Cos(Math.PI * 3 / 4 + Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(1).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb * 0.5 * 0.70710677F * Math.Sin(Math.PI * 3 / 4 + Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb * 0.5 * 0.70710677F * Math.Cos(Math.PI * 3 / 4 + Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '3° punto
                PuntiSimbolo(2).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb * 0.5 * 0.70710677F * Math.Sin(Math.PI * 5 / 4 + Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb * 0.5 * 0.70710677F * Math.Cos(Math.PI * 5 / 4 + Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(2).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb * 0.5 * 0.70710677F * Math.Sin(Math.PI * 5 / 4 + Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb * 0.5 * 0.70710677F * Math.Cos(Math.PI * 5 / 4 + Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '4° punto
                PuntiSimbolo(3).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb * 0.5 * 0.70710677F * Math.Sin(Math.PI * 7 / 4 + Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb * 0.5 * 0.70710677F * Math.Cos(Math.PI * 7 / 4 + Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(3).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb * 0.5 * 0.70710677F * Math.Sin(Math.PI * 7 / 4 + Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb * 0.5 * 0.70710677F * Math.Cos(Math.PI * 7 / 4 + Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '
                PuntiSimbolo(4) = PuntiSimbolo(0)
                BufferGraphic.DrawLines(Penna, PuntiSimbolo)
                ' ReDim gives four fresh entries for the cross. The square path has already been
                ' drawn.
                ReDim PuntiSimbolo(3)
                '1° punto
                PuntiSimbolo(0).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                ' The cross uses DimSimb/2 and ignores the square's 0.5 factor, so its arms always
                ' end twice as far out as the square's sides whatever the DimSimb.
                PuntiSimbolo(0).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '2° punto
                PuntiSimbolo(1).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(1).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '3° punto
                PuntiSimbolo(2).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(2).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '4° punto
                PuntiSimbolo(3).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(3).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                For counter = 0 To 3 Step 2
                    BufferGraphic.DrawLine(Penna, PuntiSimbolo(counter), PuntiSimbolo(counter + 1))
                Next counter
            ' Two concentric circles of radius DimSimb/2 and DimSimb/4 share the same 101-element
            ' array. The second loop overwrites every entry, so no ReDim is needed between them.
            Case 13
                '
                ReDim PuntiSimbolo(100)
                ' The outer ring is the case 2 ring, radius DimSimb/2, and it is tested and drawn
                ' before the inner loop overwrites the array.
                For counter = 0 To 100 Step 1
                    PuntiSimbolo(counter).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                              Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Math.PI * 2 / 100 * counter) - OrigineVista3D.x, _
                                              Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Math.PI * 2 / 100 * counter) - OrigineVista3D.y, _
                                              Punto.Pos.z - OrigineVista3D.z))
                    PuntiSimbolo(counter).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                              Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Math.PI * 2 / 100 * counter) - OrigineVista3D.x, _
                                              Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Math.PI * 2 / 100 * counter) - OrigineVista3D.y, _
                                              Punto.Pos.z - OrigineVista3D.z))
                Next counter
                If Punto.DimSimb / 2 * FattScreen3D > 0.1F And Punto.DimSimb / 2 * FattScreen3D < 100000 Then
                    BufferGraphic.DrawPolygon(Penna, PuntiSimbolo)
                End If
                '
                For counter = 0 To 100 Step 1
                    ' The inner ring uses DimSimb/4, with the same 101 angles. Example with
                    ' DimSimb 4: the outer radius is 2, the inner radius is 1, and the gap between
                    ' the rings is 1 all round. Vertex 0 of each ring sits on the +Y axis through
                    ' the point.
                    PuntiSimbolo(counter).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                              Punto.Pos.x + Punto.DimSimb / 4 * Math.Sin(Math.PI * 2 / 100 * counter) - OrigineVista3D.x, _
                                              Punto.Pos.y + Punto.DimSimb / 4 * Math.Cos(Math.PI * 2 / 100 * counter) - OrigineVista3D.y, _
                                              Punto.Pos.z - OrigineVista3D.z))
                    PuntiSimbolo(counter).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                              Punto.Pos.x + Punto.DimSimb / 4 * Math.Sin(Math.PI * 2 / 100 * counter) - OrigineVista3D.x, _
                                              Punto.Pos.y + Punto.DimSimb / 4 * Math.Cos(Math.PI * 2 / 100 * counter) - OrigineVista3D.y, _
                                              Punto.Pos.z - OrigineVista3D.z))
                Next counter
                ' The inner ring has its own test, on DimSimb/4. When DimSimb·FattScreen3D is
                ' between 0.2 and 0.4 only the outer ring is drawn. Between 200000 and 400000 only
                ' the inner ring is drawn.
                If Punto.DimSimb / 4 * FattScreen3D > 0.1F And Punto.DimSimb / 4 * FattScreen3D < 100000 Then
                    BufferGraphic.DrawPolygon(Penna, PuntiSimbolo)
                End If
                '
            Case 14
                ' An outer square of side DimSimb, then an inner square of side DimSimb/2 (the
                ' extra 0.5 factor), with the same centre and rotation. The five-element array is
                ' reused without ReDim because both paths need exactly five entries and every
                ' entry is overwritten.
                ReDim PuntiSimbolo(4)
                '1° punto
                PuntiSimbolo(0).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI / 4 + Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI / 4 + Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                ' The outer square uses √2/2·DimSimb to the corners. With DimSimb 2 and RotSimb 0
                ' the corners are (±1, ±1). The inner square drawn next has corners at (±0.5,
                ' ±0.5).
                PuntiSimbolo(0).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI / 4 + Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI / 4 + Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '2° punto
                PuntiSimbolo(1).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 3 / 4 + Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 3 / 4 + Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(1).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 3 / 4 + Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 3 / 4 + Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '3° punto
                PuntiSimbolo(2).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 5 / 4 + Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 5 / 4 + Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(2).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 5 / 4 + Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 5 / 4 + Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '4° punto
                PuntiSimbolo(3).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 7 / 4 + Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 7 / 4 + Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(3).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 7 / 4 + Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 7 / 4 + Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '5° punto
                PuntiSimbolo(4) = PuntiSimbolo(0)
                ' The outer square is drawn here, before its corners in the array are overwritten
                ' by the inner square below.
                BufferGraphic.DrawLines(Penna, PuntiSimbolo)
                '1° punto
                PuntiSimbolo(0).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb * 0.5 * 0.70710677F * Math.Sin(Math.PI / 4 + Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb * 0.5 * 0.70710677F * Math.Cos(Math.PI / 4 + Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                ' The inner corners use the extra 0.5 factor and the same angles. With DimSimb 2
                ' and RotSimb 0 this first inner corner is (−0.5, −0.5), halfway between the
                ' centre and the outer corner (−1, −1).
                PuntiSimbolo(0).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb * 0.5 * 0.70710677F * Math.Sin(Math.PI / 4 + Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb * 0.5 * 0.70710677F * Math.Cos(Math.PI / 4 + Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '2° punto
                PuntiSimbolo(1).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb * 0.5 * 0.70710677F * Math.Sin(Math.PI * 3 / 4 + Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb * 0.5 * 0.70710677F * Math.Cos(Math.PI * 3 / 4 + Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(1).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb * 0.5 * 0.70710677F * Math.Sin(Math.PI * 3 / 4 + Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb * 0.5 * 0.70710677F * Math.Cos(Math.PI * 3 / 4 + Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '3° punto
                PuntiSimbolo(2).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb * 0.5 * 0.70710677F * Math.Sin(Math.PI * 5 / 4 + Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb * 0.5 * 0.70710677F * Math.Cos(Math.PI * 5 / 4 + Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(2).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb * 0.5 * 0.70710677F * Math.Sin(Math.PI * 5 / 4 + Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb * 0.5 * 0.70710677F * Math.Cos(Math.PI * 5 / 4 + Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '4° punto
                PuntiSimbolo(3).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb * 0.5 * 0.70710677F * Math.Sin(Math.PI * 7 / 4 + Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb * 0.5 * 0.70710677F * Math.Cos(Math.PI * 7 / 4 + Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(3).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x - Punto.DimSimb * 0.5 * 0.70710677F * Math.Sin(Math.PI * 7 / 4 + Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y - Punto.DimSimb * 0.5 * 0.70710677F * Math.Cos(Math.PI * 7 / 4 + Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '5° punto
                PuntiSimbolo(4) = PuntiSimbolo(0)
                ' Point is a structure, so the earlier assignment to element 4 copied a value and
                ' did not link it to element 0. It was redone after the inner corners were
                ' recomputed. Without that the inner path would end on a corner of the outer
                ' square.
                BufferGraphic.DrawLines(Penna, PuntiSimbolo)
            ' Two concentric triangles with the same orientation, circumradius DimSimb/2 and
            ' DimSimb/4. Example: DimSimb 4 puts the outer vertices 2 from the point and the inner
            ' ones 1 from it.
            Case 15
                ' Example with DimSimb 4 and RotSimb 0: the outer vertices are (0, 2), (1.732, −1)
                ' and (−1.732, −1). The inner vertices are (0, 1), (0.866, −0.5) and (−0.866,
                ' −0.5). The gap between the triangles is 1 at the apex but 0.5 along the base.
                ReDim PuntiSimbolo(3)
                '1° punto
                PuntiSimbolo(0).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(0).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '2° punto
                PuntiSimbolo(1).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI * 2 / 3) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI * 2 / 3) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(1).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI * 2 / 3) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI * 2 / 3) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '3° punto
                PuntiSimbolo(2).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI * 4 / 3) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI * 4 / 3) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(2).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI * 4 / 3) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI * 4 / 3) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '4° punto
                PuntiSimbolo(3).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(3).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                ' The outer triangle is drawn before its entries are overwritten by the smaller
                ' triangle below.
                BufferGraphic.DrawLines(Penna, PuntiSimbolo)
                '1° punto
                PuntiSimbolo(0).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 4 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 4 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                ' The inner apex uses DimSimb/4 along RotSimb, so it lies on the same ray as the
                ' outer apex, halfway out.
                PuntiSimbolo(0).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 4 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 4 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '2° punto
                PuntiSimbolo(1).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 4 * Math.Sin(Punto.RotSimb + Math.PI * 2 / 3) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 4 * Math.Cos(Punto.RotSimb + Math.PI * 2 / 3) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                ' The inner vertices keep the 2π/3 and 4π/3 steps of the outer triangle. The inner
                ' side is DimSimb/4·√3 ≈ 0.433·DimSimb, half the outer side.
                PuntiSimbolo(1).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 4 * Math.Sin(Punto.RotSimb + Math.PI * 2 / 3) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 4 * Math.Cos(Punto.RotSimb + Math.PI * 2 / 3) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '3° punto
                PuntiSimbolo(2).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 4 * Math.Sin(Punto.RotSimb + Math.PI * 4 / 3) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 4 * Math.Cos(Punto.RotSimb + Math.PI * 4 / 3) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(2).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 4 * Math.Sin(Punto.RotSimb + Math.PI * 4 / 3) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 4 * Math.Cos(Punto.RotSimb + Math.PI * 4 / 3) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                '4° punto
                PuntiSimbolo(3).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 4 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 4 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                PuntiSimbolo(3).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                    Punto.Pos.x + Punto.DimSimb / 4 * Math.Sin(Punto.RotSimb) - OrigineVista3D.x, _
                                    Punto.Pos.y + Punto.DimSimb / 4 * Math.Cos(Punto.RotSimb) - OrigineVista3D.y, _
                                    Punto.Pos.z - OrigineVista3D.z))
                ' The four-element array is reused for the inner triangle. Element 3 was
                ' recomputed from the inner first vertex, so this path closes on the inner
                ' triangle and not on the outer one.
                BufferGraphic.DrawLines(Penna, PuntiSimbolo)
            ' No branch changes Penna after the width set at the start. A Simbolo that draws
            ' nothing still leaves the caller's pen at width 1. The custom branch also has no size
            ' test like the rings, so its segments are drawn at any DimSimb.
            Case Else
                ' Values 0, negatives and 16 to 100 reach this branch and draw nothing. Above 100
                ' the shape comes entirely from Punto.VertSimb, scaled and turned like the
                ' built-in ones.
                If Punto.Simbolo > 100 Then
                    '
                    ReDim PuntiSimbolo(1)
                    ' Vertices are read in pairs (1,2), (3,4), (5,6) and so on, and each pair
                    ' becomes one separate segment, so index 0 is never read. With upper bound 4
                    ' two segments are drawn. With upper bound 5 the last vertex has no partner
                    ' and is ignored. With upper bound 0 or 1 the loop does not run and nothing
                    ' appears. If VertSimb is Nothing, GetUpperBound throws before anything is
                    ' drawn.
                    For counter = 2 To Punto.VertSimb.GetUpperBound(0) Step 2
                        ' Each custom vertex is turned clockwise by RotSimb with +Y up, then
                        ' scaled by DimSimb: x = X·cos(RotSimb) + Y·sin(RotSimb) and y =
                        ' −X·sin(RotSimb) + Y·cos(RotSimb). Example: vertex (0, 0.5) with DimSimb
                        ' 2 gives offset (0, 1) at RotSimb 0 and (1, 0) at RotSimb π/2. This is
                        ' the same turning direction as the built-in shapes, so a custom marker
                        ' and a built-in one with equal RotSimb stay aligned.
                        PuntiSimbolo(0).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                     Punto.Pos.x + Punto.VertSimb(counter - 1).X * Math.Cos(Punto.RotSimb) * Punto.DimSimb + _
                                                   Punto.VertSimb(counter - 1).Y * Math.Sin(Punto.RotSimb) * Punto.DimSimb - OrigineVista3D.x, _
                                     Punto.Pos.y - Punto.VertSimb(counter - 1).X * Math.Sin(Punto.RotSimb) * Punto.DimSimb + _
                                                   Punto.VertSimb(counter - 1).Y * Math.Cos(Punto.RotSimb) * Punto.DimSimb - OrigineVista3D.y, _
                                     Punto.Pos.z - OrigineVista3D.z))
                        ' Custom vertices are scaled by the full DimSimb, not DimSimb/2. A vertex
                        ' 0.5 from the origin therefore lands on the case 2 ring. Example: vertex
                        ' (1, 0) with DimSimb 2 and RotSimb π/2 gives x offset 1·cos(π/2)·2 = 0
                        ' and y offset −1·sin(π/2)·2 = −2, so it turns clockwise to (0, −2).
                        PuntiSimbolo(0).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                                Punto.Pos.x + Punto.VertSimb(counter - 1).X * Math.Cos(Punto.RotSimb) * Punto.DimSimb + _
                                                              Punto.VertSimb(counter - 1).Y * Math.Sin(Punto.RotSimb) * Punto.DimSimb - OrigineVista3D.x, _
                                                Punto.Pos.y - Punto.VertSimb(counter - 1).X * Math.Sin(Punto.RotSimb) * Punto.DimSimb + _
                                                              Punto.VertSimb(counter - 1).Y * Math.Cos(Punto.RotSimb) * Punto.DimSimb - OrigineVista3D.y, _
                                                Punto.Pos.z - OrigineVista3D.z))
                        '
                        PuntiSimbolo(1).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                               Punto.Pos.x + Punto.VertSimb(counter).X * Math.Cos(Punto.RotSimb) * Punto.DimSimb + _
                                                             Punto.VertSimb(counter).Y * Math.Sin(Punto.RotSimb) * Punto.DimSimb - OrigineVista3D.x, _
                                               Punto.Pos.y - Punto.VertSimb(counter).X * Math.Sin(Punto.RotSimb) * Punto.DimSimb + _
                                                             Punto.VertSimb(counter).Y * Math.Cos(Punto.RotSimb) * Punto.DimSimb - OrigineVista3D.y, _
                                               Punto.Pos.z - OrigineVista3D.z))
                        ' The second endpoint reads VertSimb(counter) through the same
                        ' rotate-and-scale formula as the first endpoint, which reads counter − 1.
                        ' The two formulas have to stay identical, or the two ends of one segment
                        ' would be turned or scaled differently.
                        PuntiSimbolo(1).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOriz, SinVert, CosOriz, CosVert, _
                                                Punto.Pos.x + Punto.VertSimb(counter).X * Math.Cos(Punto.RotSimb) * Punto.DimSimb + _
                                                              Punto.VertSimb(counter).Y * Math.Sin(Punto.RotSimb) * Punto.DimSimb - OrigineVista3D.x, _
                                                Punto.Pos.y - Punto.VertSimb(counter).X * Math.Sin(Punto.RotSimb) * Punto.DimSimb + _
                                                              Punto.VertSimb(counter).Y * Math.Cos(Punto.RotSimb) * Punto.DimSimb - OrigineVista3D.y, _
                                                Punto.Pos.z - OrigineVista3D.z))
                        ' Segments do not join by themselves. A connected outline needs each
                        ' shared vertex stored twice, for example (0,0)-(1,0) then (1,0)-(1,1).
                        BufferGraphic.DrawLine(Penna, PuntiSimbolo(0), PuntiSimbolo(1))
                    Next counter
                    '
                End If
                '
        End Select
    End Sub
#End Region
End Class
