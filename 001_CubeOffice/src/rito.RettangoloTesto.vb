' Works out the four corners of the rectangle a piece of text covers, and runs two form commands
' that refresh or import survey data. RettangoloTesto takes the corners from geometry already
' stored on a drawing entity. RettangoloTestoPuntoTopo measures a point's label with GDI+ in plan
' or projected 3D view. Both write only slots 1 to 4 of the caller's co2d array. PerimetraPunti
' and ImportaFileDat run outside calculation or import classes, then redraw through form-level
' state (FattScreen, BufferGraphicPianta, Annulla, CartellaLavoroAttuale, LibrettiMisure) shared
' with the rest of the partial class.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Math
Imports CubeDoc.Types
Imports CubeDoc.Environment
Imports CubeADriver

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

#Region "Codice PI"


#End Region

#Region "Manualie"


#Region "generici"


    ''' <summary>
    ''' Fills VertRett(1) to VertRett(4) and never touches slot 0, so the array needs an upper bound
    ''' of at least 4. Entity types other than EnTeT and EnStT leave the array unchanged.
    ''' </summary>
    Friend Sub RettangoloTesto(ByVal EntCad As Disegno, ByRef VertRett() As co2d)

        ' For EnTeT, Vertex(1) is the anchor, Vertex(0).y the height, Vertex(0).x the width and
        ' Vertex(2).y the angle. (Sin a, Cos a) is the "up" direction and a + PI/2 runs along the
        ' text.
        If EntCad.Tipo = EnTE.EnTeT Then

            ' The box reaches from 0.25 of the height below the anchor to 0.7 above it. With
            ' anchor (10,20), height 4, width 30 and angle 0, the corners are (10,19), (10,22.8),
            ' (40,22.8) and (40,19).
            VertRett(1).x = EntCad.Vertex(1).x - EntCad.Vertex(0).y * 0.25 * Sin(EntCad.Vertex(2).y)
            VertRett(1).y = EntCad.Vertex(1).y - EntCad.Vertex(0).y * 0.25 * Cos(EntCad.Vertex(2).y)

            VertRett(2).x = EntCad.Vertex(1).x + EntCad.Vertex(0).y * 0.7 * Sin(EntCad.Vertex(2).y)
            VertRett(2).y = EntCad.Vertex(1).y + EntCad.Vertex(0).y * 0.7 * Cos(EntCad.Vertex(2).y)

            ' Sin(a + PI/2) and Cos(a + PI/2) equal Cos a and -Sin a, a unit step along the text
            ' line. Corners 3 and 4 are corners 2 and 1 moved by the full width.
            VertRett(3).x = VertRett(2).x + EntCad.Vertex(0).x * Sin(EntCad.Vertex(2).y + PI / 2)
            VertRett(3).y = VertRett(2).y + EntCad.Vertex(0).x * Cos(EntCad.Vertex(2).y + PI / 2)

            VertRett(4).x = VertRett(1).x + EntCad.Vertex(0).x * Sin(EntCad.Vertex(2).y + PI / 2)
            VertRett(4).y = VertRett(1).y + EntCad.Vertex(0).x * Cos(EntCad.Vertex(2).y + PI / 2)
        ElseIf EntCad.Tipo = EnTE.EnStT Then

            ' For EnStT the fields are Vertex(9) for the anchor, Vertex(12).y and .x for height
            ' and width, and Vertex(11).x for the angle. Corner 1 sits one full height below the
            ' anchor, so the anchor is the top corner.
            VertRett(1).x = EntCad.Vertex(9).x - EntCad.Vertex(12).y * Sin(EntCad.Vertex(11).x)
            VertRett(1).y = EntCad.Vertex(9).y - EntCad.Vertex(12).y * Cos(EntCad.Vertex(11).x)

            VertRett(2).x = EntCad.Vertex(9).x
            VertRett(2).y = EntCad.Vertex(9).y

            VertRett(3).x = VertRett(2).x + EntCad.Vertex(12).x * Sin(EntCad.Vertex(11).x + PI / 2)
            VertRett(3).y = VertRett(2).y + EntCad.Vertex(12).x * Cos(EntCad.Vertex(11).x + PI / 2)

            VertRett(4).x = VertRett(1).x + EntCad.Vertex(12).x * Sin(EntCad.Vertex(11).x + PI / 2)
            VertRett(4).y = VertRett(1).y + EntCad.Vertex(12).x * Cos(EntCad.Vertex(11).x + PI / 2)

        End If

    End Sub

#Region "3D"


    ''' <summary>
    ''' Returns False, leaving VertRett untouched, when there is no font height, no label, or a
    ''' computed font size out of range. On True, slots 1 to 4 hold a box in plan units, or in
    ''' projected view units when On3D is set.
    ''' </summary>
    Private Function RettangoloTestoPuntoTopo(ByVal Punto As CubeDoc.CubePuntoTopo, ByRef VertRett() As co2d, ByVal On3D As Boolean) As Boolean

        Dim cSngd As Single
        Dim FontEtic As Font
        Dim strMisure As SizeF = New SizeF

        If Punto.HFont = 0.0F Then
            RettangoloTestoPuntoTopo = False
            Exit Function
        End If

        If Punto.Etichetta = "" Then
            RettangoloTestoPuntoTopo = False
            Exit Function
        End If

        Dim AngOriz_Rad As Double
        Dim AngVert_Rad As Double
        ' Dividing by 200 before multiplying by PI treats the view angles as 400 units per turn,
        ' so 100 gives PI/2. Sines and cosines are computed once here and reused by every
        ' projection call below.
        AngOriz_Rad = AngOriz * PI / 200
        AngVert_Rad = AngVert * PI / 200

        Dim sAoriz, sAvert As Double
        Dim cAoriz, cAvert As Double

        sAoriz = Math.Sin(AngOriz_Rad)
        cAoriz = Math.Cos(AngOriz_Rad)
        sAvert = Math.Sin(AngVert_Rad)
        cAvert = Math.Cos(AngVert_Rad)

        ' A box is built only when estrai returns 1 or more for the label. Otherwise the result is
        ' False.
        If estrai(vbNewLine, Punto.Etichetta) >= 1 Then
            If On3D = False Then
                If Not PtModoRil Then
                    ' HFont is scaled by 1/1000, CharFact and the screen factor to get a point
                    ' size. HFont 2000 with CharFact 1 and FattScreen 0.5 gives 1.
                    cSngd = Punto.HFont / 1000 * CharFact * FattScreen
                    ' Sizes not strictly between 0.1 and 3000 return False rather than building a
                    ' Font of that size.
                    If cSngd > 0.1 And cSngd < 3000 Then
                        FontEtic = New Font(StrEstr(0), cSngd, FontStyle.Regular)
                        ' Measures Punto.Nome, not the label tested above. The font serves only
                        ' for this measurement and is disposed straight after.
                        strMisure = BufferGraphicPianta.MeasureString(Punto.Nome, FontEtic)
                        FontEtic.Dispose()

                        VertRett(1).x = Punto.Pos.x + Punto.OffsetX
                        VertRett(1).y = Punto.Pos.y + Punto.OffsetY

                        ' Measurements are in pixels and dividing by FattScreen turns them into
                        ' drawing units. A 60-pixel-wide string at FattScreen 2 spans 30 units to
                        ' the right, and the height is subtracted from y, so the box grows
                        ' downward.
                        VertRett(2).x = Punto.Pos.x + Punto.OffsetX + strMisure.Width / FattScreen
                        VertRett(2).y = Punto.Pos.y + Punto.OffsetY

                        VertRett(3).x = Punto.Pos.x + Punto.OffsetX + strMisure.Width / FattScreen
                        VertRett(3).y = Punto.Pos.y + Punto.OffsetY - strMisure.Height / FattScreen

                        VertRett(4).x = Punto.Pos.x + Punto.OffsetX
                        VertRett(4).y = Punto.Pos.y + Punto.OffsetY - strMisure.Height / FattScreen

                        RettangoloTestoPuntoTopo = True
                    Else
                        RettangoloTestoPuntoTopo = False
                    End If
                Else
                    ' In this mode the size comes from PtDimEtic in Arial, and the offsets are
                    ' ignored.
                    FontEtic = New Font("Arial", PtDimEtic, FontStyle.Regular)
                    strMisure = BufferGraphicPianta.MeasureString(Punto.Nome, FontEtic)
                    FontEtic.Dispose()

                    ' The box starts 3 pixels right of and 3 pixels below the point, whatever the
                    ' zoom, because the pixel shift is divided by FattScreen.
                    VertRett(1).x = Punto.Pos.x + 3 / FattScreen
                    VertRett(1).y = Punto.Pos.y - 3 / FattScreen

                    VertRett(2).x = Punto.Pos.x + 3 / FattScreen + strMisure.Width / FattScreen
                    VertRett(2).y = Punto.Pos.y - 3 / FattScreen

                    VertRett(3).x = Punto.Pos.x + 3 / FattScreen + strMisure.Width / FattScreen
                    VertRett(3).y = Punto.Pos.y - 3 / FattScreen - strMisure.Height / FattScreen

                    VertRett(4).x = Punto.Pos.x + 3 / FattScreen
                    VertRett(4).y = Punto.Pos.y - 3 / FattScreen - strMisure.Height / FattScreen

                    RettangoloTestoPuntoTopo = True
                End If
            Else
                If Not PtModoRil Then
                    ' Same size rule as plan view, but with FattScreen3D and halved.
                    cSngd = Punto.HFont / 1000 * CharFact * FattScreen3D / 2
                    If cSngd > 0.1 And cSngd < 3000 Then
                        FontEtic = New Font(StrEstr(0), cSngd, FontStyle.Regular)
                        strMisure = BufferGraphicPianta.MeasureString(Punto.Nome, FontEtic)
                        FontEtic.Dispose()

                        ' The offset point relative to OrigineVista3D is projected, with
                        ' OffsetX/OffsetY added only in x and y and z unshifted. Every corner
                        ' repeats the same projection, so the box stays aligned with the screen
                        ' axes.
                        VertRett(1).x = From3Dto2DX(DistPtoVis, sAoriz, sAvert, cAoriz, cAvert, Punto.Pos.x + Punto.OffsetX - OrigineVista3D.x, Punto.Pos.y + Punto.OffsetY - OrigineVista3D.y, Punto.Pos.z - OrigineVista3D.z)
                        VertRett(1).y = From3Dto2DY(DistPtoVis, sAoriz, sAvert, cAoriz, cAvert, Punto.Pos.x + Punto.OffsetX - OrigineVista3D.x, Punto.Pos.y + Punto.OffsetY - OrigineVista3D.y, Punto.Pos.z - OrigineVista3D.z)

                        ' Width and height are added in projected units (pixels / FattScreen3D)
                        ' after projection, not in 3D.
                        VertRett(2).x = From3Dto2DX(DistPtoVis, sAoriz, sAvert, cAoriz, cAvert, Punto.Pos.x + Punto.OffsetX - OrigineVista3D.x, Punto.Pos.y + Punto.OffsetY - OrigineVista3D.y, Punto.Pos.z - OrigineVista3D.z) + strMisure.Width / FattScreen3D
                        VertRett(2).y = From3Dto2DY(DistPtoVis, sAoriz, sAvert, cAoriz, cAvert, Punto.Pos.x + Punto.OffsetX - OrigineVista3D.x, Punto.Pos.y + Punto.OffsetY - OrigineVista3D.y, Punto.Pos.z - OrigineVista3D.z)

                        VertRett(3).x = From3Dto2DX(DistPtoVis, sAoriz, sAvert, cAoriz, cAvert, Punto.Pos.x + Punto.OffsetX - OrigineVista3D.x, Punto.Pos.y + Punto.OffsetY - OrigineVista3D.y, Punto.Pos.z - OrigineVista3D.z) + strMisure.Width / FattScreen3D
                        VertRett(3).y = From3Dto2DY(DistPtoVis, sAoriz, sAvert, cAoriz, cAvert, Punto.Pos.x + Punto.OffsetX - OrigineVista3D.x, Punto.Pos.y + Punto.OffsetY - OrigineVista3D.y, Punto.Pos.z - OrigineVista3D.z) - strMisure.Height / FattScreen3D

                        VertRett(4).x = From3Dto2DX(DistPtoVis, sAoriz, sAvert, cAoriz, cAvert, Punto.Pos.x + Punto.OffsetX - OrigineVista3D.x, Punto.Pos.y + Punto.OffsetY - OrigineVista3D.y, Punto.Pos.z - OrigineVista3D.z)
                        VertRett(4).y = From3Dto2DY(DistPtoVis, sAoriz, sAvert, cAoriz, cAvert, Punto.Pos.x + Punto.OffsetX - OrigineVista3D.x, Punto.Pos.y + Punto.OffsetY - OrigineVista3D.y, Punto.Pos.z - OrigineVista3D.z) - strMisure.Height / FattScreen3D

                        RettangoloTestoPuntoTopo = True
                    Else
                        RettangoloTestoPuntoTopo = False
                    End If
                Else
                    FontEtic = New Font("Arial", PtDimEtic, FontStyle.Regular)
                    strMisure = BufferGraphicPianta.MeasureString(Punto.Nome, FontEtic)
                    FontEtic.Dispose()

                    ' The bare point is projected without offsets, then shifted 3 pixels right and
                    ' down, as in the plan-view case.
                    VertRett(1).x = From3Dto2DX(DistPtoVis, sAoriz, sAvert, cAoriz, cAvert, Punto.Pos.x - OrigineVista3D.x, Punto.Pos.y - OrigineVista3D.y, Punto.Pos.z - OrigineVista3D.z) + 3 / FattScreen3D
                    VertRett(1).y = From3Dto2DY(DistPtoVis, sAoriz, sAvert, cAoriz, cAvert, Punto.Pos.x - OrigineVista3D.x, Punto.Pos.y - OrigineVista3D.y, Punto.Pos.z - OrigineVista3D.z) - 3 / FattScreen3D

                    VertRett(2).x = From3Dto2DX(DistPtoVis, sAoriz, sAvert, cAoriz, cAvert, Punto.Pos.x - OrigineVista3D.x, Punto.Pos.y - OrigineVista3D.y, Punto.Pos.z - OrigineVista3D.z) + 3 / FattScreen3D + strMisure.Width / FattScreen3D
                    VertRett(2).y = From3Dto2DY(DistPtoVis, sAoriz, sAvert, cAoriz, cAvert, Punto.Pos.x - OrigineVista3D.x, Punto.Pos.y - OrigineVista3D.y, Punto.Pos.z - OrigineVista3D.z) - 3 / FattScreen3D

                    VertRett(3).x = From3Dto2DX(DistPtoVis, sAoriz, sAvert, cAoriz, cAvert, Punto.Pos.x - OrigineVista3D.x, Punto.Pos.y - OrigineVista3D.y, Punto.Pos.z - OrigineVista3D.z) + 3 / FattScreen3D + strMisure.Width / FattScreen3D
                    VertRett(3).y = From3Dto2DY(DistPtoVis, sAoriz, sAvert, cAoriz, cAvert, Punto.Pos.x - OrigineVista3D.x, Punto.Pos.y - OrigineVista3D.y, Punto.Pos.z - OrigineVista3D.z) - 3 / FattScreen3D - strMisure.Height / FattScreen3D

                    VertRett(4).x = From3Dto2DX(DistPtoVis, sAoriz, sAvert, cAoriz, cAvert, Punto.Pos.x - OrigineVista3D.x, Punto.Pos.y - OrigineVista3D.y, Punto.Pos.z - OrigineVista3D.z) + 3 / FattScreen3D
                    VertRett(4).y = From3Dto2DY(DistPtoVis, sAoriz, sAvert, cAoriz, cAvert, Punto.Pos.x - OrigineVista3D.x, Punto.Pos.y - OrigineVista3D.y, Punto.Pos.z - OrigineVista3D.z) - 3 / FattScreen3D - strMisure.Height / FattScreen3D

                    RettangoloTestoPuntoTopo = True
                End If
            End If
        Else
            RettangoloTestoPuntoTopo = False
        End If

    End Function

#End Region
#End Region

#End Region

    ''' <summary>
    ''' NumPunti starts at 0, so the buffer update and redraw run only if CalcGeom.PerimetraPunti
    ''' leaves it above zero.
    ''' </summary>
    Private Sub PerimetraPunti()

        Dim CalcoloGeom As CalcGeom = New CalcGeom
        Dim NumPunti As Integer

        CalcoloGeom.PerimetraPunti(NumPunti)

        If NumPunti > 0 Then
            UpgradeBuffer(NumPunti)
            RigeneraGrafica(False)
        End If

    End Sub

    Private Sub ImportaFileDat()

        Dim FrmImport As ArchPunti.frmImpFileTesto
        Dim NomeFile, TitoloFile As String
        Dim RicaricaLibretti, RicaricaGrafica As Boolean

        Try
            LibrettiMisure.GetUpperBound(0)
        Catch ex As Exception
        End Try

        ' Passing the working folder before ShowDialog lets the dialog start there. The folder is
        ' then updated below from the chosen path.
        FrmImport = New ArchPunti.frmImpFileTesto
        FrmImport.InputCosa = "pregeo"
        FrmImport.CartellaLavoroAttuale = CartellaLavoroAttuale
        FrmImport.ShowDialog()

        ' On cancel, Annulla is set on the form, the dialog is freed, and nothing is imported.
        If FrmImport.Annulla Then
            Annulla = True
            FrmImport.Close()
            FrmImport.Dispose()
            Exit Sub
        End If

        NomeFile = FrmImport.FileTesto
        TitoloFile = ""

        ' Scans backward for the last "\", "/" or ":". "C:\lav\a.dat" gives folder "C:\lav\" and title
        ' "a.dat". With none of them, TitoloFile stays "" and the working folder is
        ' unchanged.
        For j As Integer = Len(NomeFile) To 1 Step -1
            If Mid(NomeFile, j, 1) = "\" Or Mid(NomeFile, j, 1) = "/" Or Mid(NomeFile, j, 1) = ":" Then
                CartellaLavoroAttuale = Mid(NomeFile, 1, j)
                TitoloFile = Mid(NomeFile, j + 1)
                Exit For
            End If
        Next

        ' Index 0 is skipped. The title match ignores case, and only the first match is handled.
        For i As Integer = 1 To LibrettiMisure.GetUpperBound(0)
            If String.Compare(LibrettiMisure(i).Titolo, TitoloFile, True) = 0 Then
                ' Answering No cancels the whole import. Yes deletes the existing job at index i,
                ' so the imported file replaces it rather than sitting beside it.
                If MessageBox.Show(MsgLoader.GetMsg(1579) & " - " & MsgLoader.GetMsg(40273) & " " & LibrettiMisure(i).Titolo & "?", MsgLoader.GetMsg(458), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                    Annulla = True
                    FrmImport.Close()
                    FrmImport.Dispose()
                    Exit Sub
                Else
                    Dim DatiLavoro As InOutData = New InOutData
                    DatiLavoro.CancellaLavoro(CShort(i), True)
                    Exit For
                End If
            End If
        Next

        ' The dialog is only needed for the file name, so it is freed before the import runs.
        FrmImport.Close()
        FrmImport.Dispose()

        Dim DatiImport As InOutData = New InOutData
        ' The import reports through the two ByRef flags which views need refreshing. If it
        ' returns False, nothing is refreshed.
        If DatiImport.ImportaFileDat(NomeFile, RicaricaLibretti, RicaricaGrafica) Then
            If RicaricaLibretti Then
                RicercaLibrettoMisure()
            End If
            ' A graphics reload also rebuilds the layer list and the project state, since imported
            ' points may add layers.
            If RicaricaGrafica Then
                RigeneraGrafica(False)
                PopolaListaLayer()
                AggiornaAutoGestioneProgetto()
            End If
        End If

    End Sub

End Class
