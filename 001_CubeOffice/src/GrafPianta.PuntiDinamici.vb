' Draws a topographic point as a preview at a given mouse position. Unless SoloTesto is set, it
' draws the point's symbol and places the label at the position shifted by the point's offset. It
' builds the label by replacing placeholders such as [nome] or [quota] with the point's values,
' which are formatted to dec_coord or dec_scarti decimals. It then draws the label's first piece
' at full height and any further pieces in a slightly smaller font, stepping down the screen each
' time.
Imports CubeDoc
Imports CubeDoc.Types
Imports System.Drawing

Partial Public Class GrafPianta

#Region "Disegno topo"

    Public Sub DisegnoDinamicoPuntiTopo(ByVal idxP As Integer, ByVal mouseX As Double, ByVal mouseY As Double, ByVal BufferGr As Drawing.Graphics, ByVal SoloTesto As Boolean)
        Dim doc = getActiveDocument()
        Dim layers = doc.GetLayers()
        Dim pts = doc.GetPuntiTopo()
        Dim pt As CubeDoc.CubePuntoTopo = pts.PointByIndex(idxP)
        Dim lay As Layer = layers.LayerByIndex(pt.Layer)

        Dim ShowPointSize As Single
        Dim ptChar As New Point
        Dim FontPointChar As Font
        Dim BGfont As SolidBrush
        Dim pen As New Pen(Brushes.Gray)
        Dim eti As String
        Dim i, j As Short
        pen.DashStyle = Drawing2D.DashStyle.Solid
        pen.Width = 1
        BGfont = New SolidBrush(Color.FromArgb(125, 96, 96, 96))

        ' With SoloTesto the label sits exactly at the mouse position, without the symbol or the
        ' point's offset.
        If SoloTesto = False Then
            DisegnaSimboloPuntoTopo(idxP, pen, mouseX, mouseY, BufferGr)
            ptChar.X = RealToScreenX(mouseX + pt.OffsetX)
            ptChar.Y = RealToScreenY(mouseY + pt.OffsetY)
        Else
            ptChar.X = RealToScreenX(mouseX)
            ptChar.Y = RealToScreenY(mouseY)
        End If

        'disegno la etichetta del punto
        ShowPointSize = pt.HFont / 1000.0F * CharFact * FattScreen
        ' Sizes outside 0.1 to 3000 draw no label, but the brush and pen are still disposed at the
        ' end.
        If ShowPointSize > 0.1 And ShowPointSize < 3000 Then
            FontPointChar = New Font(pt.NomeFont, ShowPointSize, FontStyle.Regular)
            eti = pt.Etichetta.Replace("[nome]", pt.Nome).Replace("[descrizione]", pt.Descrizione).Replace("[codice]", pt.Code) _
              .Replace("[coordx]", MyOutFormat(pt.Pos.x, dec_coord, 0)).Replace("[coordy]", MyOutFormat(pt.Pos.y, dec_coord, 0)).Replace("[quota]", MyOutFormat(pt.Pos.z, dec_coord, 0)) _
              .Replace("[layer]", lay.Nome).Replace("[sqmx]", MyOutFormat(pt.sqmX, dec_scarti, 0)).Replace("[sqmy]", MyOutFormat(pt.sqmY, dec_scarti, 0)).Replace("[sqmz]", MyOutFormat(pt.sqmZ, dec_scarti, 0))
            ' The count returned by estrai decides how many pieces are drawn: StrEstr(0) first,
            ' then StrEstr(1) up to StrEstr(i-1). Blank pieces take no vertical space.
            i = estrai(vbCrLf, eti)
            If i >= 1 Then
                If StrEstr(0).Trim <> "" Then
                    BufferGr.DrawString(StrEstr(0), FontPointChar, BGfont, ptChar)
                    ptChar.Y += ShowPointSize * 1.35
                End If
            End If

            If i > 1 Then
                ' Follow-on lines use a height 0.5 lower. For example, an HFont of 2.5 gives 2.0,
                ' while an HFont of 0.4 gives a non-positive size, so the full height is used
                ' again.
                ShowPointSize = (pt.HFont - 0.5) / 1000 * CharFact * FattScreen
                If ShowPointSize <= 0 Then
                    ShowPointSize = pt.HFont / 1000.0F * CharFact * FattScreen
                End If
                FontPointChar.Dispose()
                FontPointChar = New Font(pt.NomeFont, ShowPointSize, FontStyle.Regular)
                For j = 2 To i
                    If StrEstr(j - 1).Trim <> "" Then
                        BufferGr.DrawString(StrEstr(j - 1), FontPointChar, BGfont, ptChar)
                        ptChar.Y += ShowPointSize * 1.35
                    End If
                Next
            End If
            FontPointChar.Dispose()
        End If
        BGfont.Dispose()
        pen.Dispose()
    End Sub


#End Region


End Class
