' Draws a preview of a topographic point into an off-screen graphics buffer at the mouse position,
' or only its label text when SoloTesto is True. The label template is filled by replacing
' bracketed tags with the point's name, description, code, formatted coordinates, layer name and
' sqm values. It is then split on line breaks by estrai, which leaves the pieces in
' var_global.StrEstr. The first non-blank line is drawn at full height and any later lines with a
' slightly smaller font, each line moved down by 1.35 times the height.
Imports System.Net.Mail
Imports Microsoft.VisualBasic.FileIO
Imports CubeDoc
Imports System.Math
Imports CaratteristichePuntiGPS

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

#Region "Disegno Punti"


    Private Sub DisegnoDinamicoPuntoTopo(Punto As CubeDoc.CubePuntoTopo, mouseX As Double, mouseY As Double, BufferGr As System.Drawing.Graphics, SoloTesto As Boolean)

        Dim Layers As CubeDoc.CubeLayers
        Layers = var_global.getActiveDocument.GetLayers()


        'disegno punto
        Dim Penna As System.Drawing.Pen = New System.Drawing.Pen(System.Drawing.Brushes.Gray)

        Penna.DashStyle = Drawing2D.DashStyle.Solid
        Penna.Width = 1

        Dim hght As Single

        Dim fnt As System.Drawing.Font

        Dim BrushNome As SolidBrush
        BrushNome = New SolidBrush(Color.FromArgb(125, 96, 96, 96))

        Dim PtCorr As Point

        ' With the symbol drawn, the text is shifted by the point's offsets; in text-only mode it
        ' sits exactly at the mouse position.
        If SoloTesto = False Then
            DisegnaSimboloPunto(Punto, Penna, mouseX, mouseY, BufferGr)

            PtCorr.X = (RealToScreenX(mouseX + Punto.OffsetX))
            PtCorr.Y = (RealToScreenY(mouseY + Punto.OffsetY))
        Else
            PtCorr.X = (RealToScreenX(mouseX))
            PtCorr.Y = (RealToScreenY(mouseY))
        End If


        ' For example, HFont 2000 with CharFact and FattScreen both 1 gives a height of 2.
        hght = Punto.HFont / 1000 * var_global.CharFact * var_global.FattScreen

        ' Outside this range no text is drawn, so Font is never built with a non-positive or
        ' oversized size.
        If (hght > 0.1 And hght < 3000) Then
            fnt = New Font(Punto.NomeFont, hght, FontStyle.Regular)

            Dim ctmp1 As String
            Dim lCount As Short
            Dim lCount1 As Short


            'disegno Nome sopra segnapunto
            Dim pLayer As CubeDoc.Types.Layer

            pLayer = Layers.LayerByIndex(Punto.Layer)
            ctmp1 = Punto.Etichetta
            ctmp1 = ctmp1.Replace("[nome]", Punto.Nome)
            ctmp1 = ctmp1.Replace("[descrizione]", Punto.Descrizione)
            ctmp1 = ctmp1.Replace("[codice]", Punto.Code)

            ctmp1 = ctmp1.Replace("[coordx]", var_Global.MyOutFormat(Punto.Pos.x, var_global.dec_coord, 0))
            ctmp1 = ctmp1.Replace("[coordy]", var_Global.MyOutFormat(Punto.Pos.y, var_global.dec_coord, 0))
            ctmp1 = ctmp1.Replace("[quota]", var_Global.MyOutFormat(Punto.Pos.z, var_global.dec_coord, 0))
            ctmp1 = ctmp1.Replace("[layer]", pLayer.Nome)

            ctmp1 = ctmp1.Replace("[sqmx]", var_Global.MyOutFormat(Punto.sqmX, var_global.dec_scarti, 0))
            ctmp1 = ctmp1.Replace("[sqmy]", var_Global.MyOutFormat(Punto.sqmY, var_global.dec_scarti, 0))
            ctmp1 = ctmp1.Replace("[sqmz]", var_Global.MyOutFormat(Punto.sqmZ, var_global.dec_scarti, 0))


            ' estrai returns the piece count, and the loop below reads StrEstr indices 0 to
            ' lCount-1.
            lCount = estrai(vbCrLf, ctmp1)
            If lCount >= 1 Then
                If var_global.StrEstr(0).Trim <> "" Then
                    BufferGr.DrawString(var_global.StrEstr(0), fnt, BrushNome, PtCorr)
                    ' PtCorr holds integers, so this advance is rounded on assignment.
                    PtCorr.Y += hght * 1.35
                End If

            End If
            If lCount > 1 Then
                ' Later lines use HFont minus 0.5, falling back to full height if that yields zero
                ' or less.
                hght = (Punto.HFont - 0.5) / 1000 * var_global.CharFact * var_global.FattScreen
                If hght <= 0 Then
                    hght = Punto.HFont / 1000 * var_global.CharFact * var_global.FattScreen
                End If

                ' The first font is released before being replaced.
                fnt.Dispose()
                fnt = New Font(Punto.NomeFont, hght, FontStyle.Regular)
                For lCount1 = 2 To lCount
                    If var_global.StrEstr(lCount1 - 1).Trim <> "" Then
                        BufferGr.DrawString(var_global.StrEstr(lCount1 - 1), fnt, BrushNome, PtCorr)
                        PtCorr.Y += hght * 1.35
                    End If
                Next
            End If

            fnt.Dispose()
        End If
        BrushNome.Dispose()
        Penna.Dispose()

    End Sub

#End Region

End Class
