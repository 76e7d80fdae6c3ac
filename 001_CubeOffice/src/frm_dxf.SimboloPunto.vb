' Writes the DXF entities for one topographic point into an open StreamWriter, as alternating
' group-code and value lines. SimboloPuntoTopo picks a drawing routine from the point's symbol
' code. That routine writes LINE or CIRCLE entities on a layer named "SYMB_" plus the point's
' layer name. The caller then optionally adds a POINT entity and up to three MTEXT labels (name,
' elevation, description), stacked one text height apart. Every entity reads DxfHandleHEX for its
' group 5 handle, and the Op2D checkbox writes every Z value as 0. AggiungiGruppiCampiture writes
' GROUP objects whose members are runs of consecutive handles, so StartGroupCampit and
' NumElemGroupCampit must already be filled when it runs.
Imports CubeDoc

Partial Public Class frm_dxf
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Emits one point: symbol geometry first, then the optional POINT and label entities. FactTxt
    ''' multiplies every label height, so the same point data can be exported at different text
    ''' scales.
    ''' </summary>
    Private Sub SimboloPuntoTopo(ByVal MyFile As System.IO.StreamWriter, ByVal Punto As CubeDoc.CubePuntoTopo, ByVal FactTxt As Single)
        ' The layer collection is needed here only for the POINT entity's layer name; the symbol
        ' routines look it up again themselves.
        Dim L As CubeLayers = getActiveDocument.GetLayers
        ' Codes 1 to 15 map to fixed shapes, 0 draws nothing, and codes above 100 are custom
        ' symbols. Any other value falls through to the cross, including negative codes and 16 to
        ' 100.
        Select Case Punto.Simbolo
            Case 1
                SimboloCrocetta(MyFile, Punto)
            Case 2
                SimboloCerchietto(MyFile, Punto)
            Case 3
                SimboloTriangolo(MyFile, Punto)
            Case 4
                SimboloQuadrato(MyFile, Punto)
            Case 5
                SimboloCerchioCroce(MyFile, Punto)
            Case 6
                SimboloQuadratoCroce(MyFile, Punto)
            Case 7
                SimboloTriangoloCroce(MyFile, Punto)
            Case 8
                SimboloStella(MyFile, Punto)
            Case 9
                SimboloCerchioStella(MyFile, Punto)
            Case 10
                SimboloFiocco(MyFile, Punto)
            Case 11
                SimboloCerchioPicCrocetta(MyFile, Punto)
            Case 12
                SimboloQuadratoPicCrocetta(MyFile, Punto)
            Case 13
                SimboloCerchioDoppio(MyFile, Punto)
            Case 14
                SimboloQuadratoDoppio(MyFile, Punto)
            Case 15
                SimboloTriangoloDoppio(MyFile, Punto)
            ' Code 0 writes no symbol geometry, but the POINT and label sections below still run.
            Case 0

            Case Else
                ' The test is strict: 101 goes to SimboloPersonalizzato, while 100, 50 or -3 all
                ' get the cross.
                If Punto.Simbolo > 100 Then
                    SimboloPersonalizzato(MyFile, Punto)
                Else
                    SimboloCrocetta(MyFile, Punto)
                End If
        End Select
        ' Holds the formatted MTEXT content string, which is rebuilt for each label written below.
        Dim MyLine As String
        ' Everything below runs for every symbol code, 0 included. The POINT entity depends on
        ' op_point being checked.
        If op_point.Checked Then
            ' The POINT goes on a "PUNTO_" layer and the symbol lines on a "SYMB_" layer, so each
            ' ends up on its own DXF layer.
            Dim LayerPunto As Types.Layer = L.LayerByIndex(Punto.Layer)

            ' Entity layout: group 0 is the entity type, 5 the handle, 100 the subclass markers, 8
            ' the layer and 6 the linetype. The symbol routines follow the same sequence.
            MyFile.WriteLine("0")
            MyFile.WriteLine("POINT")
            MyFile.WriteLine("5")
            MyFile.WriteLine(DxfHandleHEX)
            MyFile.WriteLine("100")
            MyFile.WriteLine("AcDbEntity")
            MyFile.WriteLine("8")
            MyFile.WriteLine("PUNTO_" & LayerPunto.Nome)
            MyFile.WriteLine("6")
            MyFile.WriteLine("STXCUBE0")
            ' A colour of -1 omits group 62 altogether, so the entity takes its layer's colour.
            If Punto.ColoreSimb <> -1 Then
                MyFile.WriteLine("62")
                MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
            End If
            MyFile.WriteLine("100")
            MyFile.WriteLine("AcDbPoint")
            MyFile.WriteLine("10")
            MyFile.WriteLine(MyOutFormat(Punto.Pos.x, prec_dec, 0))
            MyFile.WriteLine("20")
            MyFile.WriteLine(MyOutFormat(Punto.Pos.y, prec_dec, 0))
            MyFile.WriteLine("30")
            ' With Op2D checked the Z coordinate is written as 0 instead of the point's elevation;
            ' every coordinate in this file follows the same rule.
            If Op2D.Checked Then
                MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
            Else
                MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
            End If
        End If
        ' Name label: anchored at the point position plus the point's own X/Y offsets. Its layer
        ' name comes from message-table entry 11916, which all three labels share.
        If op_NomeSep.Checked Then
            MyFile.WriteLine("0")
            MyFile.WriteLine("MTEXT")
            MyFile.WriteLine("5")
            MyFile.WriteLine(DxfHandleHEX)
            MyFile.WriteLine("100")
            MyFile.WriteLine("AcDbEntity")
            MyFile.WriteLine("8")
            MyFile.WriteLine(MsgLoader.GetMsg(11916))
            MyFile.WriteLine("100")
            MyFile.WriteLine("AcDbMText")
            MyFile.WriteLine("10")
            MyFile.WriteLine(MyOutFormat(Punto.Pos.x + Punto.OffsetX, prec_dec, 0))
            MyFile.WriteLine("20")
            MyFile.WriteLine(MyOutFormat(Punto.Pos.y + Punto.OffsetY, prec_dec, 0))
            MyFile.WriteLine("30")
            If Op2D.Checked Then
                MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
            Else
                MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
            End If
            MyFile.WriteLine("40")
            ' Text height is HFont * CharFact / 1000 * FactTxt; for example HFont 200, CharFact 5
            ' and FactTxt 1 give 1.0.
            MyFile.WriteLine(MyOutFormat(Punto.HFont * CharFact / 1000 * FactTxt, prec_dec, 0))
            MyFile.WriteLine("41")
            ' Reference width is the height times the character count: name "P12" at height 1.0
            ' gives 3.0, and an empty name gives 0.
            MyFile.WriteLine(MyOutFormat(Punto.HFont * CharFact / 1000 * FactTxt * Punto.Nome.Length, prec_dec, 0))
            ' Group 71 = 7 anchors the text at its bottom-left corner, and group 72 = 1 sets
            ' left-to-right flow. The "1" written after them is the group code for the text
            ' content.
            MyFile.WriteLine("71")
            MyFile.WriteLine("7")
            MyFile.WriteLine("72")
            MyFile.WriteLine("1")
            MyFile.WriteLine("1")
            ' The content carries inline MTEXT formatting codes that select the Arial font; the
            ' name itself is inserted unescaped.
            MyLine = "{\fArial|b0|i0|c0|p34;" & Punto.Nome & "}"
            MyFile.WriteLine(MyLine)
            ' Rotation is fixed at 0, so labels stay horizontal whatever the symbol's rotation.
            MyFile.WriteLine("50")
            MyFile.WriteLine("0")
        End If
        ' Elevation label: placed one text height above the name label. With Pos.y 100, OffsetY 2
        ' and height 1.0, the name sits at 102 and the elevation at 103.
        If Op_QuotaSep.Checked Then
            MyFile.WriteLine("0")
            MyFile.WriteLine("MTEXT")
            MyFile.WriteLine("5")
            MyFile.WriteLine(DxfHandleHEX)
            MyFile.WriteLine("100")
            MyFile.WriteLine("AcDbEntity")
            MyFile.WriteLine("8")
            MyFile.WriteLine(MsgLoader.GetMsg(11916))
            MyFile.WriteLine("100")
            MyFile.WriteLine("AcDbMText")
            MyFile.WriteLine("10")
            MyFile.WriteLine(MyOutFormat(Punto.Pos.x + Punto.OffsetX, prec_dec, 0))
            MyFile.WriteLine("20")
            MyFile.WriteLine(MyOutFormat(Punto.Pos.y + Punto.OffsetY + Punto.HFont * CharFact / 1000 * FactTxt, prec_dec, 0))
            MyFile.WriteLine("30")
            If Op2D.Checked Then
                MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
            Else
                MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
            End If
            MyFile.WriteLine("40")
            MyFile.WriteLine(MyOutFormat(Punto.HFont * CharFact / 1000 * FactTxt, prec_dec, 0))
            MyFile.WriteLine("41")
            ' The width uses Z formatted with dec_coord decimals, the same string written as
            ' content below. For example "12.345" is 6 characters, giving width 6.0 at height 1.0.
            MyFile.WriteLine(MyOutFormat(Punto.HFont * CharFact / 1000 * FactTxt * MyOutFormat(Punto.Pos.z, dec_coord, 0).Length, prec_dec, 0))
            MyFile.WriteLine("71")
            MyFile.WriteLine("7")
            MyFile.WriteLine("72")
            MyFile.WriteLine("1")
            MyFile.WriteLine("1")

            ' The label prints the real elevation even when Op2D flattens the insertion Z to 0.
            MyLine = "{\fArial|b0|i0|c0|p34;" & MyOutFormat(Punto.Pos.z, dec_coord, 0) & "}"
            MyFile.WriteLine(MyLine)
            MyFile.WriteLine("50")
            MyFile.WriteLine("0")
        End If
        ' Description label: two text heights above the name, so the three labels form a column
        ' when all are enabled.
        If Op_DescrizSep.Checked Then
            MyFile.WriteLine("0")
            MyFile.WriteLine("MTEXT")
            MyFile.WriteLine("5")
            MyFile.WriteLine(DxfHandleHEX)
            MyFile.WriteLine("100")
            MyFile.WriteLine("AcDbEntity")
            MyFile.WriteLine("8")
            MyFile.WriteLine(MsgLoader.GetMsg(11916))
            MyFile.WriteLine("100")
            MyFile.WriteLine("AcDbMText")
            MyFile.WriteLine("10")
            MyFile.WriteLine(MyOutFormat(Punto.Pos.x + Punto.OffsetX, prec_dec, 0))
            MyFile.WriteLine("20")
            MyFile.WriteLine(MyOutFormat(Punto.Pos.y + Punto.OffsetY + 2 * Punto.HFont * CharFact / 1000 * FactTxt, prec_dec, 0))
            MyFile.WriteLine("30")
            If Op2D.Checked Then
                MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
            Else
                MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
            End If
            MyFile.WriteLine("40")
            MyFile.WriteLine(MyOutFormat(Punto.HFont * CharFact / 1000 * FactTxt, prec_dec, 0))
            MyFile.WriteLine("41")
            MyFile.WriteLine(MyOutFormat(Punto.HFont * CharFact / 1000 * FactTxt * Punto.Descrizione.Length, prec_dec, 0))
            MyFile.WriteLine("71")
            MyFile.WriteLine("7")
            MyFile.WriteLine("72")
            MyFile.WriteLine("1")
            MyFile.WriteLine("1")
            MyLine = "{\fArial|b0|i0|c0|p34;" & Punto.Descrizione & "}"
            MyFile.WriteLine(MyLine)
            MyFile.WriteLine("50")
            MyFile.WriteLine("0")
        End If

    End Sub
    ''' <summary>
    ''' Writes one GROUP object per group, numbered 1 to NumGroupCampit; if NumGroupCampit is 0
    ''' nothing is written. Each group is named with message-table entry 11917 followed by the group
    ''' number. Group 70 = 0 marks it as named and group 71 = 1 makes it selectable.
    ''' </summary>
    Private Sub AggiungiGruppiCampiture(ByVal MyFile As System.IO.StreamWriter)
        Dim NumRip As Integer
        Dim NumGroup As Short
        For NumGroup = 1 To NumGroupCampit
            MyFile.WriteLine("0")
            MyFile.WriteLine("GROUP")
            MyFile.WriteLine("5")
            MyFile.WriteLine(DxfHandleHEX)
            MyFile.WriteLine("100")
            MyFile.WriteLine("AcDbGroup")
            MyFile.WriteLine("300")
            MyFile.WriteLine(MsgLoader.GetMsg(11917) & NumGroup.ToString)
            MyFile.WriteLine("70")
            MyFile.WriteLine("0")
            MyFile.WriteLine("71")
            MyFile.WriteLine("1")
            ' Members are the handles right after the stored start handle: the counter is
            ' incremented before each write. A start of 496 with 3 elements lists handles 1F1, 1F2
            ' and 1F3, since Hex gives uppercase digits with no prefix. A count of 0 leaves the
            ' group with no 340 entries.
            Dim CurrHandle As Long = StartGroupCampit(NumGroup)
            For NumRip = 1 To NumElemGroupCampit(NumGroup)
                CurrHandle += 1
                MyFile.WriteLine("340")
                MyFile.WriteLine(Hex(CurrHandle))
            Next
        Next
    End Sub


    ''' <summary>
    ''' Draws a cross as two LINE entities, each DimSimb long and centred on Pos. The direction uses
    ''' (sin RotSimb, cos RotSimb), so RotSimb is in radians, measured from the +Y axis toward +X.
    ''' With Pos (10,20), DimSimb 2 and RotSimb 0, the first line runs from (10,19) to (10,21).
    ''' </summary>
    Private Sub SimboloCrocetta(ByVal MyFile As System.IO.StreamWriter, ByVal Punto As CubeDoc.CubePuntoTopo)
        Dim L As CubeLayers = getActiveDocument.GetLayers
        With Punto
            Dim LayerSimb As Types.Layer = L.LayerByIndex(Punto.Layer)

            MyFile.WriteLine("0")
            MyFile.WriteLine("LINE")
            MyFile.WriteLine("5")
            MyFile.WriteLine(DxfHandleHEX)
            MyFile.WriteLine("100")
            MyFile.WriteLine("AcDbEntity")
            MyFile.WriteLine("8")
            MyFile.WriteLine("SYMB_" & LayerSimb.Nome)
            MyFile.WriteLine("6")
            MyFile.WriteLine("STXCUBE0")
            If Punto.ColoreSimb <> -1 Then
                MyFile.WriteLine("62")
                MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
            End If
            MyFile.WriteLine("100")
            MyFile.WriteLine("AcDbLine")
            MyFile.WriteLine("10")
            MyFile.WriteLine(MyOutFormat(.Pos.x - .DimSimb / 2 * Math.Sin(.RotSimb), prec_dec, 0))
            MyFile.WriteLine("20")
            MyFile.WriteLine(MyOutFormat(.Pos.y - .DimSimb / 2 * Math.Cos(.RotSimb), prec_dec, 0))
            MyFile.WriteLine("30")
            If Op2D.Checked Then
                MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
            Else
                MyFile.WriteLine(MyOutFormat(.Pos.z, prec_dec, 0))
            End If
            MyFile.WriteLine("11")
            MyFile.WriteLine(MyOutFormat(.Pos.x + .DimSimb / 2 * Math.Sin(.RotSimb), prec_dec, 0))
            MyFile.WriteLine("21")
            MyFile.WriteLine(MyOutFormat(.Pos.y + .DimSimb / 2 * Math.Cos(.RotSimb), prec_dec, 0))
            MyFile.WriteLine("31")
            If Op2D.Checked Then
                MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
            Else
                MyFile.WriteLine(MyOutFormat(.Pos.z, prec_dec, 0))
            End If

            ' Second arm, turned a further 90 degrees: in the example above it runs from (9,20) to
            ' (11,20).
            MyFile.WriteLine("0")
            MyFile.WriteLine("LINE")
            MyFile.WriteLine("5")
            MyFile.WriteLine(DxfHandleHEX)
            MyFile.WriteLine("100")
            MyFile.WriteLine("AcDbEntity")
            MyFile.WriteLine("8")
            MyFile.WriteLine("SYMB_" & LayerSimb.Nome)
            MyFile.WriteLine("6")
            MyFile.WriteLine("STXCUBE0")
            If Punto.ColoreSimb <> -1 Then
                MyFile.WriteLine("62")
                MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
            End If
            MyFile.WriteLine("100")
            MyFile.WriteLine("AcDbLine")
            MyFile.WriteLine("10")
            ' VB's / is floating-point division, so 90 / 180 evaluates to 0.5 rather than 0, and
            ' the offset is a quarter turn in radians.
            MyFile.WriteLine(MyOutFormat(.Pos.x - .DimSimb / 2 * Math.Sin(.RotSimb + (90 / 180 * Math.PI)), prec_dec, 0))
            MyFile.WriteLine("20")
            MyFile.WriteLine(MyOutFormat(.Pos.y - .DimSimb / 2 * Math.Cos(.RotSimb + (90 / 180 * Math.PI)), prec_dec, 0))
            MyFile.WriteLine("30")
            If Op2D.Checked Then
                MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
            Else
                MyFile.WriteLine(MyOutFormat(.Pos.z, prec_dec, 0))
            End If
            MyFile.WriteLine("11")
            MyFile.WriteLine(MyOutFormat(.Pos.x + .DimSimb / 2 * Math.Sin(.RotSimb + (90 / 180 * Math.PI)), prec_dec, 0))
            MyFile.WriteLine("21")
            MyFile.WriteLine(MyOutFormat(.Pos.y + .DimSimb / 2 * Math.Cos(.RotSimb + (90 / 180 * Math.PI)), prec_dec, 0))
            MyFile.WriteLine("31")
            If Op2D.Checked Then
                MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
            Else
                MyFile.WriteLine(MyOutFormat(.Pos.z, prec_dec, 0))
            End If
        End With
    End Sub
    ''' <summary>
    ''' Draws a single CIRCLE centred on Pos with radius DimSimb / 2. RotSimb has no effect on this
    ''' symbol.
    ''' </summary>
    Private Sub SimboloCerchietto(ByVal MyFile As System.IO.StreamWriter, ByVal Punto As CubeDoc.CubePuntoTopo)
        Dim L As CubeLayers = getActiveDocument.GetLayers
        With Punto
            Dim LayerSimb As Types.Layer = L.LayerByIndex(Punto.Layer)
            MyFile.WriteLine("0")
            MyFile.WriteLine("CIRCLE")
            MyFile.WriteLine("5")
            MyFile.WriteLine(DxfHandleHEX)
            MyFile.WriteLine("100")
            MyFile.WriteLine("AcDbEntity")
            MyFile.WriteLine("8")
            MyFile.WriteLine("SYMB_" & LayerSimb.Nome)
            MyFile.WriteLine("6")
            MyFile.WriteLine("STXCUBE0")
            If Punto.ColoreSimb <> -1 Then
                MyFile.WriteLine("62")
                MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
            End If
            MyFile.WriteLine("100")
            MyFile.WriteLine("AcDbCircle")
            MyFile.WriteLine("10")
            MyFile.WriteLine(MyOutFormat(.Pos.x, prec_dec, 0))
            MyFile.WriteLine("20")
            MyFile.WriteLine(MyOutFormat(.Pos.y, prec_dec, 0))
            MyFile.WriteLine("30")
            If Op2D.Checked Then
                MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
            Else
                MyFile.WriteLine(MyOutFormat(.Pos.z, prec_dec, 0))
            End If
            MyFile.WriteLine("40")
            ' Group 40 takes the radius, so DimSimb is the circle's diameter, consistent with the
            ' cross's arm length.
            MyFile.WriteLine(MyOutFormat(.DimSimb / 2, prec_dec, 0))
        End With

    End Sub
    ''' <summary>
    ''' Draws a triangle as three separate LINE edges. The vertices lie on a circle of radius
    ''' DimSimb / 2, at RotSimb, RotSimb + 120° and RotSimb + 240°. With Pos (0,0), DimSimb 2 and
    ''' RotSimb 0, they are (0,1), (0.866,-0.5) and (-0.866,-0.5).
    ''' </summary>
    Private Sub SimboloTriangolo(ByVal MyFile As System.IO.StreamWriter, ByVal Punto As CubeDoc.CubePuntoTopo)
        Dim L As CubeLayers = getActiveDocument.GetLayers
        With Punto
            Dim LayerSimb As Types.Layer = L.LayerByIndex(Punto.Layer)
            MyFile.WriteLine("0")
            MyFile.WriteLine("LINE")
            MyFile.WriteLine("5")
            MyFile.WriteLine(DxfHandleHEX)
            MyFile.WriteLine("100")
            MyFile.WriteLine("AcDbEntity")
            MyFile.WriteLine("8")
            MyFile.WriteLine("SYMB_" & LayerSimb.Nome)
            MyFile.WriteLine("6")
            MyFile.WriteLine("STXCUBE0")
            If Punto.ColoreSimb <> -1 Then
                MyFile.WriteLine("62")
                MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
            End If
            MyFile.WriteLine("100")
            MyFile.WriteLine("AcDbLine")
            MyFile.WriteLine("10")
            MyFile.WriteLine(MyOutFormat(.Pos.x + .DimSimb / 2 * Math.Sin(.RotSimb), prec_dec, 0))
            MyFile.WriteLine("20")
            MyFile.WriteLine(MyOutFormat(.Pos.y + .DimSimb / 2 * Math.Cos(.RotSimb), prec_dec, 0))
            MyFile.WriteLine("30")
            If Op2D.Checked Then
                MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
            Else
                MyFile.WriteLine(MyOutFormat(.Pos.z, prec_dec, 0))
            End If
            MyFile.WriteLine("11")
            MyFile.WriteLine(MyOutFormat(.Pos.x + .DimSimb / 2 * Math.Sin(.RotSimb + (120 / 180 * Math.PI)), prec_dec, 0))
            MyFile.WriteLine("21")
            MyFile.WriteLine(MyOutFormat(.Pos.y + .DimSimb / 2 * Math.Cos(.RotSimb + (120 / 180 * Math.PI)), prec_dec, 0))
            MyFile.WriteLine("31")
            If Op2D.Checked Then
                MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
            Else
                MyFile.WriteLine(MyOutFormat(.Pos.z, prec_dec, 0))
            End If


            ' Second edge, from the 120° vertex to the 240° vertex. Each vertex is recomputed for
            ' every edge that uses it, so any change to the vertex formula must be repeated in
            ' each place.
            MyFile.WriteLine("0")
            MyFile.WriteLine("LINE")
            MyFile.WriteLine("5")
            MyFile.WriteLine(DxfHandleHEX)
            MyFile.WriteLine("100")
            MyFile.WriteLine("AcDbEntity")
            MyFile.WriteLine("8")
            MyFile.WriteLine("SYMB_" & LayerSimb.Nome)
            MyFile.WriteLine("6")
            MyFile.WriteLine("STXCUBE0")
            If Punto.ColoreSimb <> -1 Then
                MyFile.WriteLine("62")
                MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
            End If
            MyFile.WriteLine("100")
            MyFile.WriteLine("AcDbLine")
            MyFile.WriteLine("10")
            MyFile.WriteLine(MyOutFormat(.Pos.x + .DimSimb / 2 * Math.Sin(.RotSimb + (120 / 180 * Math.PI)), prec_dec, 0))
            MyFile.WriteLine("20")
            MyFile.WriteLine(MyOutFormat(.Pos.y + .DimSimb / 2 * Math.Cos(.RotSimb + (120 / 180 * Math.PI)), prec_dec, 0))
            MyFile.WriteLine("30")
            If Op2D.Checked Then
                MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
            Else
                MyFile.WriteLine(MyOutFormat(.Pos.z, prec_dec, 0))
            End If
            MyFile.WriteLine("11")
            MyFile.WriteLine(MyOutFormat(.Pos.x + .DimSimb / 2 * Math.Sin(.RotSimb + (240 / 180 * Math.PI)), prec_dec, 0))
            MyFile.WriteLine("21")
            MyFile.WriteLine(MyOutFormat(.Pos.y + .DimSimb / 2 * Math.Cos(.RotSimb + (240 / 180 * Math.PI)), prec_dec, 0))
            MyFile.WriteLine("31")
            If Op2D.Checked Then
                MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
            Else
                MyFile.WriteLine(MyOutFormat(.Pos.z, prec_dec, 0))
            End If

            ' Third edge closes the outline from the 240° vertex back to the first vertex at
            ' RotSimb.
            MyFile.WriteLine("0")
            MyFile.WriteLine("LINE")
            MyFile.WriteLine("5")
            MyFile.WriteLine(DxfHandleHEX)
            MyFile.WriteLine("100")
            MyFile.WriteLine("AcDbEntity")
            MyFile.WriteLine("8")
            MyFile.WriteLine("SYMB_" & LayerSimb.Nome)
            MyFile.WriteLine("6")
            MyFile.WriteLine("STXCUBE0")
            If Punto.ColoreSimb <> -1 Then
                MyFile.WriteLine("62")
                MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
            End If
            MyFile.WriteLine("100")
            MyFile.WriteLine("AcDbLine")
            MyFile.WriteLine("10")
            MyFile.WriteLine(MyOutFormat(.Pos.x + .DimSimb / 2 * Math.Sin(.RotSimb + (240 / 180 * Math.PI)), prec_dec, 0))
            MyFile.WriteLine("20")
            MyFile.WriteLine(MyOutFormat(.Pos.y + .DimSimb / 2 * Math.Cos(.RotSimb + (240 / 180 * Math.PI)), prec_dec, 0))
            MyFile.WriteLine("30")
            If Op2D.Checked Then
                MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
            Else
                MyFile.WriteLine(MyOutFormat(.Pos.z, prec_dec, 0))
            End If
            MyFile.WriteLine("11")
            MyFile.WriteLine(MyOutFormat(.Pos.x + .DimSimb / 2 * Math.Sin(.RotSimb), prec_dec, 0))
            MyFile.WriteLine("21")
            MyFile.WriteLine(MyOutFormat(.Pos.y + .DimSimb / 2 * Math.Cos(.RotSimb), prec_dec, 0))
            MyFile.WriteLine("31")
            If Op2D.Checked Then
                MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
            Else
                MyFile.WriteLine(MyOutFormat(.Pos.z, prec_dec, 0))
            End If

        End With
    End Sub
End Class
