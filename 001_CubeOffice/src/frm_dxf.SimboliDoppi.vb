Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Drawing.Font
Imports System.IO
Imports System.Windows.Forms


Imports CubeDoc.Types
Imports CubeDoc.Utils

Partial Public Class frm_dxf
    Inherits System.Windows.Forms.Form


#Region "simboli - lista simboli"


#Region "cerchio doppio"
    ''' <summary>
    ''' Writes two concentric CIRCLE entities centred on the point, with outer radius DimSimb/2 and
    ''' inner radius DimSimb/4. Both go on the SYMB_ layer derived from the point's layer.
    ''' </summary>
    Private Sub SimboloCerchioDoppio(ByVal MyFile As StreamWriter, ByVal Punto As CubeDoc.CubePuntoTopo)
        'disegna cerchio doppio

        'CERCHIO ---------------------------------------------------
        'scrivo parametri comuni a tutte le entità
        Dim mylayer As Layer = getActiveDocument.GetLayers.LayerByIndex(Punto.Layer)
        ' Groups follow the DXF entity order: 0 and the type first, then the handle, then the
        ' AcDbEntity marker with layer, linetype and colour. After that come the entity's own
        ' marker and its geometry. Moving a group across a 100 marker assigns it to the wrong
        ' subclass.
        MyFile.WriteLine("0") 'inizio entità
        MyFile.WriteLine("CIRCLE") 'tipo entita
        MyFile.WriteLine("5") 'prefisso temine parametri pubblici -segue handle
        ' DXF requires a distinct group 5 handle for every entity; DxfHandleHEX is read again for
        ' each entity rather than stored once and shared between the two circles.
        MyFile.WriteLine(DxfHandleHEX) 'handle numero esadecimale progressivo
        MyFile.WriteLine("100") 'sub classificazione
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8") 'layer
        MyFile.WriteLine("SYMB_" & mylayer.Nome) 'nome layer
        MyFile.WriteLine("6") 'tipo linea
        ' A linetype named in group 6 has to be defined in the drawing's LTYPE table, or DXF
        ' readers may reject the entity.
        MyFile.WriteLine("STXCUBE0") 'descrizione tipo di linea
        'attribuzione colori se specificato nella scheda vertice
        If Punto.ColoreSimb <> -1 Then
            ' When ColoreSimb is -1, group 62 is left out and the entity takes its layer's colour.
            ' Any other value is written as a DXF colour index.
            MyFile.WriteLine("62") 'indice colore
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        'cerchio esterno
        MyFile.WriteLine("100")
        ' Codes 10 to 40 belong to the AcDbCircle subclass, so this marker must come before the
        ' centre and radius.
        MyFile.WriteLine("AcDbCircle")
        MyFile.WriteLine("10") 'posiziona centro cerchio
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x, prec_dec, 0)) 'valore X
        MyFile.WriteLine("20") 'posiziona centro cerchio
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y, prec_dec, 0)) 'valore Y
        MyFile.WriteLine("30") 'posiziona centro cerchio
        ' With Op2D checked, Z is written as 0 instead of the point's elevation, so the symbol
        ' lies flat on the XY plane.
        If Op2D.Checked Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0)) 'valore Z
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0)) 'valore Z
        End If
        MyFile.WriteLine("40") 'definisce raggio cerchio
        ' The radius is half of DimSimb, so DimSimb is the outer diameter and matches the side of
        ' the double square; DimSimb = 2 gives radius 1.
        MyFile.WriteLine(MyOutFormat(Punto.DimSimb / 2, prec_dec, 0)) 'valore raggio

        MyFile.WriteLine("0") 'inizio entità
        MyFile.WriteLine("CIRCLE") 'tipo entita

        ' The inner circle repeats the full entity header, because every DXF entity carries its
        ' own handle, layer, linetype and colour.
        MyFile.WriteLine("5") 'prefisso temine parametri pubblici -segue handle
        MyFile.WriteLine(DxfHandleHEX) 'handle numero esadecimale progressivo
        MyFile.WriteLine("100") 'sub classificazione
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8") 'layer
        MyFile.WriteLine("SYMB_" & mylayer.Nome) 'nome layer
        MyFile.WriteLine("6") 'tipo linea
        MyFile.WriteLine("STXCUBE0") 'descrizione tipo di linea
        'attribuzione colori se specificato nella scheda vertice
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62") 'indice colore
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        'cerchio interno
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbCircle")
        MyFile.WriteLine("10") 'posiziona centro cerchio
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x, prec_dec, 0)) 'valore X
        MyFile.WriteLine("20") 'posiziona centro cerchio
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y, prec_dec, 0)) 'valore Y
        MyFile.WriteLine("30") 'posiziona centro cerchio
        If Op2D.Checked Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0)) 'valore Z
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0)) 'valore Z
        End If
        MyFile.WriteLine("40") 'definisce raggio cerchio
        ' The inner radius is a quarter of DimSimb, half the outer one; DimSimb = 2 gives 0.5.
        MyFile.WriteLine(MyOutFormat(Punto.DimSimb / 4, prec_dec, 0)) 'valore raggio


    End Sub
#End Region


#Region "quadrato doppio"
    ''' <summary>
    ''' Draws two concentric squares centred on the point as eight separate LINE entities. The outer
    ''' square has side DimSimb, the inner one DimSimb/2, and both are turned by RotSimb.
    ''' </summary>
    Private Sub SimboloQuadratoDoppio(ByVal MyFile As StreamWriter, ByVal Punto As CubeDoc.CubePuntoTopo)
        'disegna quadrato doppio

        'QUADRATO ---------------------------------------------------
        'scrivo parametri comuni a tutte le entità
        Dim mylayer As Layer = getActiveDocument.GetLayers.LayerByIndex(Punto.Layer)

        MyFile.WriteLine("0") 'inizio entità
        MyFile.WriteLine("LINE") 'tipo entita

        MyFile.WriteLine("5") 'prefisso temine parametri pubblici -segue handle
        MyFile.WriteLine(DxfHandleHEX) 'handle numero esadecimale progressivo
        MyFile.WriteLine("100") 'sub classificazione
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8") 'layer
        MyFile.WriteLine("SYMB_" & mylayer.Nome) 'nome layer
        MyFile.WriteLine("6") 'tipo linea
        MyFile.WriteLine("STXCUBE0") 'descrizione tipo di linea
        'attribuzione colori se specificato nella scheda vertice
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62") 'indice colore
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        ' LINE takes its start from groups 10/20/30 and its end from 11/21/31.
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10") 'posiziona inizio lato 1 quadrato
        ' Corners are placed at Pos minus DimSimb·√2/2 times the sine and cosine of 45°, 135°,
        ' 225° and 315° plus RotSimb. The corner then sits DimSimb·√2/2 from the centre and each
        ' side is DimSimb long. With DimSimb = 2 and RotSimb = 0 the corners are (x-1, y-1), (x-1,
        ' y+1), (x+1, y+1), (x+1, y-1).
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(2 * Math.PI / 8 + Punto.RotSimb), prec_dec, 0)) 'valore X

        MyFile.WriteLine("20") 'posiziona inizio lato 1 quadrato
        ' RotSimb is added to an angle passed to Math.Sin and Math.Cos, so it is read in radians.
        ' Since x takes minus the sine and y minus the cosine, a larger RotSimb turns the square
        ' clockwise.
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(2 * Math.PI / 8 + Punto.RotSimb), prec_dec, 0)) 'valore y
        MyFile.WriteLine("30") 'posiziona inizio lato 1 quadrato
        ' Start and end Z must both follow Op2D; if only one were flattened the side would slope
        ' out of the plane.
        If Op2D.Checked Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0)) 'valore Z
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0)) 'valore Z
        End If

        ' Each side ends at the angle where the next side starts, and side 4 ends where side 1
        ' starts, so the four lines close the outline. Changing one angle means changing its
        ' partner in the next line too.
        MyFile.WriteLine("11") 'posiziona fine lato 1 quadrato
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(6 * Math.PI / 8 + Punto.RotSimb), prec_dec, 0)) 'valore X
        MyFile.WriteLine("21") 'posiziona fine lato 1 quadrato
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(6 * Math.PI / 8 + Punto.RotSimb), prec_dec, 0)) 'valore y
        MyFile.WriteLine("31") 'posiziona fine lato 1 quadrato
        If Op2D.Checked Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0)) 'valore Z
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0)) 'valore Z
        End If

        MyFile.WriteLine("0") 'inizio entità
        MyFile.WriteLine("LINE") 'tipo entita

        MyFile.WriteLine("5") 'prefisso temine parametri pubblici -segue handle
        MyFile.WriteLine(DxfHandleHEX) 'handle numero esadecimale progressivo
        MyFile.WriteLine("100") 'sub classificazione
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8") 'layer
        MyFile.WriteLine("SYMB_" & mylayer.Nome) 'nome layer
        MyFile.WriteLine("6") 'tipo linea
        MyFile.WriteLine("STXCUBE0") 'descrizione tipo di linea
        'attribuzione colori se specificato nella scheda vertice
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62") 'indice colore
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10") 'posiziona inizio lato 2 quadrato
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(6 * Math.PI / 8 + Punto.RotSimb), prec_dec, 0)) 'valore X

        MyFile.WriteLine("20") 'posiziona inizio lato 2 quadrato
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(6 * Math.PI / 8 + Punto.RotSimb), prec_dec, 0)) 'valore y
        MyFile.WriteLine("30") 'posiziona inizio lato 2 quadrato
        If Op2D.Checked Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0)) 'valore Z
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0)) 'valore Z
        End If
        MyFile.WriteLine("11") 'posiziona fine lato 2 quadrato
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(10 * Math.PI / 8 + Punto.RotSimb), prec_dec, 0)) 'valore X

        MyFile.WriteLine("21") 'posiziona fine lato 2 quadrato
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(10 * Math.PI / 8 + Punto.RotSimb), prec_dec, 0)) 'valore y
        MyFile.WriteLine("31") 'posiziona fine lato 2 quadrato
        If Op2D.Checked Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0)) 'valore Z
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0)) 'valore Z
        End If

        MyFile.WriteLine("0") 'inizio entità
        MyFile.WriteLine("LINE") 'tipo entita

        MyFile.WriteLine("5") 'prefisso temine parametri pubblici -segue handle
        MyFile.WriteLine(DxfHandleHEX) 'handle numero esadecimale progressivo
        MyFile.WriteLine("100") 'sub classificazione
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8") 'layer
        MyFile.WriteLine("SYMB_" & mylayer.Nome) 'nome layer
        MyFile.WriteLine("6") 'tipo linea
        MyFile.WriteLine("STXCUBE0") 'descrizione tipo di linea
        'attribuzione colori se specificato nella scheda vertice
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62") 'indice colore
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10") 'posiziona inizio lato 3 quadrato
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(10 * Math.PI / 8 + Punto.RotSimb), prec_dec, 0)) 'valore X

        MyFile.WriteLine("20") 'posiziona inizio lato 3 quadrato
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(10 * Math.PI / 8 + Punto.RotSimb), prec_dec, 0)) 'valore y
        MyFile.WriteLine("30") 'posiziona inizio lato 3 quadrato
        If Op2D.Checked Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0)) 'valore Z
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0)) 'valore Z
        End If
        MyFile.WriteLine("11") 'posiziona fine lato 3 quadrato
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(14 * Math.PI / 8 + Punto.RotSimb), prec_dec, 0)) 'valore X

        MyFile.WriteLine("21") 'posiziona fine lato 3 quadrato
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(14 * Math.PI / 8 + Punto.RotSimb), prec_dec, 0)) 'valore y
        MyFile.WriteLine("31") 'posiziona fine lato 3 quadrato
        If Op2D.Checked Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0)) 'valore Z
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0)) 'valore Z
        End If

        MyFile.WriteLine("0") 'inizio entità
        MyFile.WriteLine("LINE") 'tipo entita

        MyFile.WriteLine("5") 'prefisso temine parametri pubblici -segue handle
        MyFile.WriteLine(DxfHandleHEX) 'handle numero esadecimale progressivo
        MyFile.WriteLine("100") 'sub classificazione
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8") 'layer
        MyFile.WriteLine("SYMB_" & mylayer.Nome) 'nome layer
        MyFile.WriteLine("6") 'tipo linea
        MyFile.WriteLine("STXCUBE0") 'descrizione tipo di linea
        'attribuzione colori se specificato nella scheda vertice
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62") 'indice colore
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10") 'posiziona inizio lato 4 quadrato
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(14 * Math.PI / 8 + Punto.RotSimb), prec_dec, 0)) 'valore X

        MyFile.WriteLine("20") 'posiziona inizio lato 4 quadrato
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(14 * Math.PI / 8 + Punto.RotSimb), prec_dec, 0)) 'valore y
        MyFile.WriteLine("30") 'posiziona inizio lato 4 quadrato
        If Op2D.Checked Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0)) 'valore Z
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0)) 'valore Z
        End If
        MyFile.WriteLine("11") 'posiziona fine lato 4 quadrato
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(2 * Math.PI / 8 + Punto.RotSimb), prec_dec, 0)) 'valore X

        MyFile.WriteLine("21") 'posiziona fine lato 4 quadrato
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(2 * Math.PI / 8 + Punto.RotSimb), prec_dec, 0)) 'valore y
        MyFile.WriteLine("31") 'posiziona fine lato 4 quadrato
        If Op2D.Checked Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0)) 'valore Z
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0)) 'valore Z
        End If

        '----------------------------------
        MyFile.WriteLine("0") 'inizio entità
        ' The same four sides follow again for the inner square, with DimSimb halved in every
        ' coordinate.
        MyFile.WriteLine("LINE") 'tipo entita

        MyFile.WriteLine("5") 'prefisso temine parametri pubblici -segue handle
        MyFile.WriteLine(DxfHandleHEX) 'handle numero esadecimale progressivo
        MyFile.WriteLine("100") 'sub classificazione
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8") 'layer
        MyFile.WriteLine("SYMB_" & mylayer.Nome) 'nome layer
        MyFile.WriteLine("6") 'tipo linea
        MyFile.WriteLine("STXCUBE0") 'descrizione tipo di linea
        'attribuzione colori se specificato nella scheda vertice
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62") 'indice colore
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10") 'posiziona inizio lato 1 quadrato interno
        ' Halving DimSimb halves the corner distance, giving an inner square of side DimSimb/2
        ' with the same rotation. With DimSimb = 2 and RotSimb = 0 its corners are at ±0.5 around
        ' the point.
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb / 2 * 0.70710677F * Math.Sin(2 * Math.PI / 8 + Punto.RotSimb), prec_dec, 0)) 'valore X

        MyFile.WriteLine("20") 'posiziona inizio lato 1 quadrato interno
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb / 2 * 0.70710677F * Math.Cos(2 * Math.PI / 8 + Punto.RotSimb), prec_dec, 0)) 'valore y
        MyFile.WriteLine("30") 'posiziona inizio lato 1 quadrato interno
        If Op2D.Checked Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0)) 'valore Z
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0)) 'valore Z
        End If
        MyFile.WriteLine("11") 'posiziona fine lato 1 quadrato interno
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb / 2 * 0.70710677F * Math.Sin(6 * Math.PI / 8 + Punto.RotSimb), prec_dec, 0)) 'valore X

        MyFile.WriteLine("21") 'posiziona fine lato 1 quadrato interno
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb / 2 * 0.70710677F * Math.Cos(6 * Math.PI / 8 + Punto.RotSimb), prec_dec, 0)) 'valore y
        MyFile.WriteLine("31") 'posiziona fine lato 1 quadrato interno
        If Op2D.Checked Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0)) 'valore Z
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0)) 'valore Z
        End If

        MyFile.WriteLine("0") 'inizio entità
        MyFile.WriteLine("LINE") 'tipo entita

        MyFile.WriteLine("5") 'prefisso temine parametri pubblici -segue handle
        MyFile.WriteLine(DxfHandleHEX) 'handle numero esadecimale progressivo
        MyFile.WriteLine("100") 'sub classificazione
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8") 'layer
        MyFile.WriteLine("SYMB_" & mylayer.Nome) 'nome layer
        MyFile.WriteLine("6") 'tipo linea
        MyFile.WriteLine("STXCUBE0") 'descrizione tipo di linea
        'attribuzione colori se specificato nella scheda vertice
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62") 'indice colore
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10") 'posiziona inizio lato 2 quadrato interno
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb / 2 * 0.70710677F * Math.Sin(6 * Math.PI / 8 + Punto.RotSimb), prec_dec, 0)) 'valore X

        MyFile.WriteLine("20") 'posiziona inizio lato 2 quadrato interno
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb / 2 * 0.70710677F * Math.Cos(6 * Math.PI / 8 + Punto.RotSimb), prec_dec, 0)) 'valore y
        MyFile.WriteLine("30") 'posiziona inizio lato 2 quadrato interno
        If Op2D.Checked Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0)) 'valore Z
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0)) 'valore Z
        End If
        MyFile.WriteLine("11") 'posiziona fine lato 2 quadrato interno
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb / 2 * 0.70710677F * Math.Sin(10 * Math.PI / 8 + Punto.RotSimb), prec_dec, 0)) 'valore X

        MyFile.WriteLine("21") 'posiziona fine lato 2 quadrato interno
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb / 2 * 0.70710677F * Math.Cos(10 * Math.PI / 8 + Punto.RotSimb), prec_dec, 0)) 'valore y
        MyFile.WriteLine("31") 'posiziona fine lato 2 quadrato interno
        If Op2D.Checked Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0)) 'valore Z
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0)) 'valore Z
        End If

        MyFile.WriteLine("0") 'inizio entità
        MyFile.WriteLine("LINE") 'tipo entita

        MyFile.WriteLine("5") 'prefisso temine parametri pubblici -segue handle
        MyFile.WriteLine(DxfHandleHEX) 'handle numero esadecimale progressivo
        MyFile.WriteLine("100") 'sub classificazione
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8") 'layer
        MyFile.WriteLine("SYMB_" & mylayer.Nome) 'nome layer
        MyFile.WriteLine("6") 'tipo linea
        MyFile.WriteLine("STXCUBE0") 'descrizione tipo di linea
        'attribuzione colori se specificato nella scheda vertice
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62") 'indice colore
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10") 'posiziona inizio lato 3 quadrato interno
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb / 2 * 0.70710677F * Math.Sin(10 * Math.PI / 8 + Punto.RotSimb), prec_dec, 0)) 'valore X

        MyFile.WriteLine("20") 'posiziona inizio lato 3 quadrato interno
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb / 2 * 0.70710677F * Math.Cos(10 * Math.PI / 8 + Punto.RotSimb), prec_dec, 0)) 'valore y
        MyFile.WriteLine("30") 'posiziona inizio lato 3 quadrato interno
        If Op2D.Checked Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0)) 'valore Z
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0)) 'valore Z
        End If

        MyFile.WriteLine("11") 'posiziona fine lato 3 quadrato interno
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb / 2 * 0.70710677F * Math.Sin(14 * Math.PI / 8 + Punto.RotSimb), prec_dec, 0)) 'valore X

        MyFile.WriteLine("21") 'posiziona fine lato 3 quadrato interno
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb / 2 * 0.70710677F * Math.Cos(14 * Math.PI / 8 + Punto.RotSimb), prec_dec, 0)) 'valore y
        MyFile.WriteLine("31") 'posiziona fine lato 3 quadrato interno
        If Op2D.Checked Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0)) 'valore Z
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0)) 'valore Z
        End If

        MyFile.WriteLine("0") 'inizio entità
        MyFile.WriteLine("LINE") 'tipo entita

        MyFile.WriteLine("5") 'prefisso temine parametri pubblici -segue handle
        MyFile.WriteLine(DxfHandleHEX) 'handle numero esadecimale progressivo
        MyFile.WriteLine("100") 'sub classificazione
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8") 'layer
        MyFile.WriteLine("SYMB_" & mylayer.Nome) 'nome layer
        MyFile.WriteLine("6") 'tipo linea
        MyFile.WriteLine("STXCUBE0") 'descrizione tipo di linea
        'attribuzione colori se specificato nella scheda vertice
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62") 'indice colore
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10") 'posiziona inizio lato 4 quadrato interno
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb / 2 * 0.70710677F * Math.Sin(14 * Math.PI / 8 + Punto.RotSimb), prec_dec, 0)) 'valore X

        MyFile.WriteLine("20") 'posiziona inizio lato 4 quadrato interno
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb / 2 * 0.70710677F * Math.Cos(14 * Math.PI / 8 + Punto.RotSimb), prec_dec, 0)) 'valore y
        MyFile.WriteLine("30") 'posiziona inizio lato 4 quadrato interno
        If Op2D.Checked Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0)) 'valore Z
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0)) 'valore Z
        End If

        MyFile.WriteLine("11") 'posiziona fine lato 4 quadrato interno
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb / 2 * 0.70710677F * Math.Sin(2 * Math.PI / 8 + Punto.RotSimb), prec_dec, 0)) 'valore X

        MyFile.WriteLine("21") 'posiziona fine lato 4 quadrato interno
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb / 2 * 0.70710677F * Math.Cos(2 * Math.PI / 8 + Punto.RotSimb), prec_dec, 0)) 'valore y
        MyFile.WriteLine("31") 'posiziona fine lato 4 combaciando col punto iniziale
        If Op2D.Checked Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0)) 'valore Z
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0)) 'valore Z
        End If

    End Sub
#End Region

#End Region

End Class
