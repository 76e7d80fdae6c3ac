' Writes the active document's contours and survey points to a caller-supplied StreamWriter as DXF
' group-code/value line pairs. ScriviContorni turns each contour into a chain of LINE entities,
' one per pair of consecutive vertices. ScriviPuntiTopo turns each named point into an INSERT of
' the STXPOINT block, its ATTRIB texts, a closing SEQEND and then a call to SimboloPuntoTopo. Both
' methods read shared form state: Op2D forces every Z to 0, prec_dec sets the decimals of
' placement values, and DxfHandleHEX supplies each entity's group 5 value. Neither method writes
' section markers or closes the writer, so the caller opens it and places the output where
' entities belong.
Imports System.IO
Imports CubeDoc
Imports CubeDoc.Types

Partial Public Class frm_dxf
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Emits one LINE per segment of every contour whose Tipo is positive, on the layer the contour
    ''' references. Layer, linetype and colour are decided per segment, so a single contour can mix
    ''' styles.
    ''' </summary>
    Private Sub ScriviContorni(ByVal MyFile As StreamWriter)
        Dim d As CubeDocument = getActiveDocument()
        Dim ca As CubeLayers = d.GetLayers()
        Dim cc As CubeContorni = d.GetContorni()

        ' j is a Short, so CShort(c.NumV - 1) throws an OverflowException if a contour has more
        ' than 32768 vertices.
        Dim i As Integer, j As Short
        Dim c As Contorno, la As Layer
        ' Contours, layers and vertices are all read with 1-based indices.
        For i = 1 To cc.GetCount
            c = cc.ContornoByIndex(i)
            ' Contours with Tipo zero or negative produce no output at all.
            If c.Tipo > 0 Then
                ' c.layer is an index into the layer collection, and the layer's Nome becomes the
                ' group 8 value of every segment.
                la = ca.LayerByIndex(c.layer)
                ' Segment j runs from vertex j to vertex j+1, so the loop stops one short of NumV.
                ' With NumV = 4 it writes three lines (1-2, 2-3, 3-4), and with NumV of 1 or less
                ' it writes none.
                For j = 1 To CShort(c.NumV - 1)
                    ' Group 0 starts a new entity, and each following WriteLine pair is a group
                    ' code followed by its value.
                    MyFile.WriteLine("0")
                    MyFile.WriteLine("LINE")

                    MyFile.WriteLine("5") ' handle
                    MyFile.WriteLine(DxfHandleHEX)

                    ' The AcDbEntity subclass marker must come before the common entity groups
                    ' such as layer, linetype and colour.
                    MyFile.WriteLine("100")
                    MyFile.WriteLine("AcDbEntity")

                    MyFile.WriteLine("8")
                    MyFile.WriteLine(la.Nome)

                    ' ColTl(j) packs linetype and colour into one value 1 to 9. (value-1)\3 picks
                    ' STXCUBE0, STXCUBE1 or STXCUBE3, and (value-1) Mod 3 picks colour 7, 1 or 3.
                    ' For example, 5 gives STXCUBE1 with colour 1. Any other value writes neither
                    ' group 6 nor group 62, so the line falls back to the DXF default of BYLAYER.
                    ' A DXF reader can resolve the named linetypes only if they exist in the
                    ' file's linetype table.
                    Select Case c.ColTl(j)
                        Case 1 'nero
                            MyFile.WriteLine("6")
                            MyFile.WriteLine("STXCUBE0")
                            MyFile.WriteLine("62")
                            MyFile.WriteLine("7")
                        Case 2 'rosso
                            MyFile.WriteLine("6")
                            MyFile.WriteLine("STXCUBE0")
                            MyFile.WriteLine("62")
                            MyFile.WriteLine("1")
                        Case 3 'verde
                            MyFile.WriteLine("6")
                            MyFile.WriteLine("STXCUBE0")
                            MyFile.WriteLine("62")
                            MyFile.WriteLine("3")
                        Case 4 'nero
                            MyFile.WriteLine("6")
                            MyFile.WriteLine("STXCUBE1")
                            MyFile.WriteLine("62")
                            MyFile.WriteLine("7")
                        Case 5 'rosso
                            MyFile.WriteLine("6")
                            MyFile.WriteLine("STXCUBE1")
                            MyFile.WriteLine("62")
                            MyFile.WriteLine("1")
                        Case 6 'verde
                            MyFile.WriteLine("6")
                            MyFile.WriteLine("STXCUBE1")
                            MyFile.WriteLine("62")
                            MyFile.WriteLine("3")
                        Case 7 'nero
                            MyFile.WriteLine("6")
                            MyFile.WriteLine("STXCUBE3")
                            MyFile.WriteLine("62")
                            MyFile.WriteLine("7")
                        Case 8 'rosso
                            MyFile.WriteLine("6")
                            MyFile.WriteLine("STXCUBE3")
                            MyFile.WriteLine("62")
                            MyFile.WriteLine("1")
                        Case 9 'verde
                            MyFile.WriteLine("6")
                            MyFile.WriteLine("STXCUBE3")
                            MyFile.WriteLine("62")
                            MyFile.WriteLine("3")
                    End Select

                    ' The AcDbLine marker separates the common entity groups from the
                    ' line-specific geometry that follows.
                    MyFile.WriteLine("100")
                    MyFile.WriteLine("AcDbLine")

                    ' Groups 10/20/30 are the start point and 11/21/31 the end point. Both are
                    ' formatted by MyOutFormat with prec_dec decimals.
                    MyFile.WriteLine("10")
                    MyFile.WriteLine(MyOutFormat(c.vertex(j).x, prec_dec, 0))
                    MyFile.WriteLine("20")
                    MyFile.WriteLine(MyOutFormat(c.vertex(j).y, prec_dec, 0))
                    MyFile.WriteLine("30")
                    ' In 2D mode Z is written as 0 instead of the vertex elevation, so the drawing
                    ' is flattened but X and Y are unchanged.
                    If Op2D.Checked Then
                        MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
                    Else
                        MyFile.WriteLine(MyOutFormat(c.vertex(j).z, prec_dec, 0))
                    End If

                    MyFile.WriteLine("11")
                    MyFile.WriteLine(MyOutFormat(c.vertex(j + 1).x, prec_dec, 0))
                    MyFile.WriteLine("21")
                    MyFile.WriteLine(MyOutFormat(c.vertex(j + 1).y, prec_dec, 0))
                    MyFile.WriteLine("31")
                    If Op2D.Checked Then
                        MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
                    Else
                        MyFile.WriteLine(MyOutFormat(c.vertex(j + 1).z, prec_dec, 0))
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' For each point with a non-empty Nome, writes an INSERT of the STXPOINT block carrying up to
    ''' seven attribute texts stacked vertically, then the SEQEND that closes the attribute
    ''' sequence, then the point's symbol through SimboloPuntoTopo. Which attributes appear depends
    ''' on the option checkboxes or on placeholders found in the point's Etichetta.
    ''' </summary>
    Private Sub ScriviPuntiTopo(ByVal MyFile As StreamWriter, ByVal FactTxt As Single)
        Dim d As CubeDocument = getActiveDocument()
        Dim ca As CubeLayers = d.GetLayers()
        Dim cpt As CubePuntiTopo = d.GetPuntiTopo()
        Dim i As Integer, j As Short
        Dim lp As CubeDoc.CubePuntoTopo, la As Layer

        ' Number of attributes this point will get, used only to place the stack vertically.
        Dim NumTestoPres As Short
        ' offsTxtTopo_Y is the starting vertical offset of the stack, and offs_testo is the
        ' running offset moved down by one line before each attribute.
        Dim offsTxtTopo_Y As Single
        Dim offs_testo As Single

        ' The FactTxt argument is ignored and replaced by the text box value. Val reads a leading
        ' number with a period as decimal separator and returns 0 for text that doesn't start with
        ' one. "0.5" gives 0.5, "2,5" gives 2, and "abc" gives 0, which the next line turns into
        ' 1.
        FactTxt = Val(txt_fact_testi.Text)
        If FactTxt <= 0 Then FactTxt = 1

        ' Points are read by 1-based index.
        For i = 1 To cpt.GetCount
            lp = cpt.PointByIndex(i)
            ' A point with an empty Nome is skipped completely: no INSERT, no attributes and no
            ' symbol.
            If lp.Nome <> "" Then
                la = ca.LayerByIndex(lp.Layer)

                NumTestoPres = 0
                ' These seven tests must match the seven conditions that later write the
                ' attributes one for one. Otherwise the stack offset is computed for the wrong
                ' number of lines. Because VB's And and Or evaluate both sides, Etichetta is
                ' searched even when OpAttEtichetta is unchecked.
                If op_nome.Checked Or (OpAttEtichetta.Checked And lp.Etichetta.IndexOf("[nome]") >= 0) Then
                    NumTestoPres += 1
                End If
                ' With the checkbox alone, a description is counted only if it is non-empty.
                ' Through the [descrizione] placeholder it is counted, and later written, even
                ' when empty. Code follows the same rule.
                If (op_descriz.Checked And lp.Descrizione <> "") Or (OpAttEtichetta.Checked And lp.Etichetta.IndexOf("[descrizione]") >= 0) Then
                    NumTestoPres += 1
                End If
                If (op_code.Checked And lp.Code <> "") Or (OpAttEtichetta.Checked And lp.Etichetta.IndexOf("[codice]") >= 0) Then
                    NumTestoPres += 1
                End If
                If op_quota.Checked Or (OpAttEtichetta.Checked And lp.Etichetta.IndexOf("[quota]") >= 0) Then
                    NumTestoPres += 1
                End If
                If op_coordx.Checked Or (OpAttEtichetta.Checked And lp.Etichetta.IndexOf("[coordx]") >= 0) Then
                    NumTestoPres += 1
                End If
                If op_coordy.Checked Or (OpAttEtichetta.Checked And lp.Etichetta.IndexOf("[coordy]") >= 0) Then
                    NumTestoPres += 1
                End If
                If op_layer.Checked Or (OpAttEtichetta.Checked And lp.Etichetta.IndexOf("[layer]") >= 0) Then
                    NumTestoPres += 1
                End If

                offsTxtTopo_Y = 0
                If NumTestoPres > 0 Then
                    ' One line step h is HFont*CharFact*FactTxt*1.1/1000, which is the text height
                    ' plus ten percent. The start offset is h*(N-1)/2. With HFont 2000, CharFact
                    ' 1, FactTxt 1 and N = 3, h is 2.2 and the start is 2.2. After each attribute
                    ' subtracts h first, the texts sit at 0, -2.2 and -4.4. The middle of the
                    ' stack is always one step below Pos.y + OffsetY.
                    offsTxtTopo_Y = lp.HFont * CharFact * FactTxt * 1.1F / 1000 * CSng(NumTestoPres - 1) / 2
                End If
                ' offs_testo starts from the computed offset for every point, so one point's stack
                ' never shifts the next.
                offs_testo = offsTxtTopo_Y
                ' The INSERT places the block reference. Its attributes must follow it directly,
                ' before any other entity.
                MyFile.WriteLine("0")
                MyFile.WriteLine("INSERT")

                MyFile.WriteLine("5") ' handle
                MyFile.WriteLine(DxfHandleHEX)

                MyFile.WriteLine("100")
                MyFile.WriteLine("AcDbEntity")

                MyFile.WriteLine("8")
                MyFile.WriteLine(la.Nome)

                ' The symbol uses the point's ColoreSimb as its colour number, while every
                ' attribute below uses ColoreTxt.
                MyFile.WriteLine("62")
                MyFile.WriteLine(lp.ColoreSimb.ToString)

                MyFile.WriteLine("100")
                MyFile.WriteLine("AcDbBlockReference")

                ' Group 66 set to 1 tells readers that ATTRIB entities follow until a SEQEND. For
                ' that reason the SEQEND below is written even when no attribute is emitted.
                MyFile.WriteLine("66")
                MyFile.WriteLine("1")

                ' definizione simbolo secondo STANDARD DXF ##############################################################
                MyFile.WriteLine("2")
                ' STXPOINT must be defined as a block in the file for the reference to resolve.
                MyFile.WriteLine("STXPOINT")

                ' The insertion point is the point's own position, with Z forced to 0 in 2D mode.
                MyFile.WriteLine("10")
                MyFile.WriteLine(MyOutFormat(lp.Pos.x, prec_dec, 0))
                MyFile.WriteLine("20")
                MyFile.WriteLine(MyOutFormat(lp.Pos.y, prec_dec, 0))
                MyFile.WriteLine("30")
                If Op2D.Checked Then
                    MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
                Else
                    MyFile.WriteLine(MyOutFormat(lp.Pos.z, prec_dec, 0))
                End If
                ' ######################################################################################################

                ' definizione attributi secondo STANDARD DXF ##############################################################
                If op_nome.Checked Or (OpAttEtichetta.Checked And lp.Etichetta.IndexOf("[nome]") >= 0) Then
                    ' The offset is lowered before the text is written, so the first attribute
                    ' already sits one step below the start offset.
                    offs_testo = offs_testo - (lp.HFont * CharFact * FactTxt * 1.1F / 1000)
                    MyFile.WriteLine("0")
                    MyFile.WriteLine("ATTRIB")

                    MyFile.WriteLine("5") ' handle
                    MyFile.WriteLine(DxfHandleHEX)

                    MyFile.WriteLine("100")
                    MyFile.WriteLine("AcDbEntity")

                    MyFile.WriteLine("8")
                    ' With op_lay_dist each attribute kind goes on its own layer, named by a kind
                    ' prefix plus the point's layer name, such as ATTNAME_ plus Nome. Otherwise
                    ' the attribute shares the point's layer.
                    If op_lay_dist.Checked Then
                        MyFile.WriteLine("ATTNAME_" & la.Nome)
                    Else
                        MyFile.WriteLine(la.Nome)
                    End If

                    MyFile.WriteLine("62")
                    MyFile.WriteLine(lp.ColoreTxt.ToString)

                    MyFile.WriteLine("100")
                    MyFile.WriteLine("AcDbText")

                    ' The text is shifted from the point by the point's OffsetX and OffsetY, and
                    ' vertically by the running stack offset. Z is not offset.
                    MyFile.WriteLine("10")
                    MyFile.WriteLine(MyOutFormat(lp.Pos.x + lp.OffsetX, prec_dec, 0))
                    MyFile.WriteLine("20")
                    MyFile.WriteLine(MyOutFormat(lp.Pos.y + lp.OffsetY + offs_testo, prec_dec, 0))
                    MyFile.WriteLine("30")
                    If Op2D.Checked Then
                        MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
                    Else
                        MyFile.WriteLine(MyOutFormat(lp.Pos.z, prec_dec, 0))
                    End If
                    ' Group 40 is the text height HFont/1000*CharFact*FactTxt. The extra 1.1
                    ' factor applies only to the spacing between lines.
                    MyFile.WriteLine("40")
                    MyFile.WriteLine(MyOutFormat(lp.HFont / 1000 * CharFact * FactTxt, prec_dec, 0))

                    ' Group 1 carries the attribute's displayed value, here the point name.
                    MyFile.WriteLine("1")
                    MyFile.WriteLine(lp.Nome)

                    MyFile.WriteLine("100")
                    MyFile.WriteLine("AcDbAttribute")

                    ' The attribute tag is a localized message fetched by id from MsgLoader, so
                    ' the tag text can differ between languages.
                    MyFile.WriteLine("2")
                    MyFile.WriteLine(MsgLoader.GetMsg(11911))

                    ' Attribute flags of 0 leave the attribute visible and not constant.
                    MyFile.WriteLine("70")
                    MyFile.WriteLine("0")
                End If

                ' Description attribute: it uses the same placement and height as the name, with
                ' the ATTDESCR_ layer prefix when op_lay_dist is checked.
                If (op_descriz.Checked And lp.Descrizione <> "") Or (OpAttEtichetta.Checked And lp.Etichetta.IndexOf("[descrizione]") >= 0) Then
                    offs_testo = offs_testo - (lp.HFont * CharFact * FactTxt * 1.1F / 1000)
                    MyFile.WriteLine("0")
                    MyFile.WriteLine("ATTRIB")

                    MyFile.WriteLine("5") ' handle
                    MyFile.WriteLine(DxfHandleHEX)

                    MyFile.WriteLine("100")
                    MyFile.WriteLine("AcDbEntity")

                    MyFile.WriteLine("8")
                    If op_lay_dist.Checked Then
                        MyFile.WriteLine("ATTDESCR_" & la.Nome)
                    Else
                        MyFile.WriteLine(la.Nome)
                    End If

                    MyFile.WriteLine("62")
                    MyFile.WriteLine(lp.ColoreTxt.ToString)

                    MyFile.WriteLine("100")
                    MyFile.WriteLine("AcDbText")

                    MyFile.WriteLine("10")
                    MyFile.WriteLine(MyOutFormat(lp.Pos.x + lp.OffsetX, prec_dec, 0))
                    MyFile.WriteLine("20")
                    MyFile.WriteLine(MyOutFormat(lp.Pos.y + lp.OffsetY + offs_testo, prec_dec, 0))
                    MyFile.WriteLine("30")
                    If Op2D.Checked Then
                        MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
                    Else
                        MyFile.WriteLine(MyOutFormat(lp.Pos.z, prec_dec, 0))
                    End If
                    MyFile.WriteLine("40")
                    MyFile.WriteLine(MyOutFormat(lp.HFont / 1000 * CharFact * FactTxt, prec_dec, 0))

                    MyFile.WriteLine("1")
                    ' The raw Descrizione string is written as the value, and it may be empty when
                    ' the placeholder path triggered it.
                    MyFile.WriteLine(lp.Descrizione)

                    MyFile.WriteLine("100")
                    MyFile.WriteLine("AcDbAttribute")

                    MyFile.WriteLine("2")
                    MyFile.WriteLine(MsgLoader.GetMsg(11906))

                    MyFile.WriteLine("70")
                    MyFile.WriteLine("0")
                End If

                ' Code attribute: it is written when the code checkbox is set and Code is
                ' non-empty, or when [codice] appears in Etichetta.
                If (op_code.Checked And lp.Code <> "") Or (OpAttEtichetta.Checked And lp.Etichetta.IndexOf("[codice]") >= 0) Then
                    offs_testo = offs_testo - (lp.HFont * CharFact * FactTxt * 1.1F / 1000)
                    MyFile.WriteLine("0")
                    MyFile.WriteLine("ATTRIB")

                    MyFile.WriteLine("5") ' handle
                    MyFile.WriteLine(DxfHandleHEX)

                    MyFile.WriteLine("100")
                    MyFile.WriteLine("AcDbEntity")

                    MyFile.WriteLine("8")
                    If op_lay_dist.Checked Then
                        MyFile.WriteLine("ATTCODE_" & la.Nome)
                    Else
                        MyFile.WriteLine(la.Nome)
                    End If

                    MyFile.WriteLine("62")
                    MyFile.WriteLine(lp.ColoreTxt.ToString)

                    MyFile.WriteLine("100")
                    MyFile.WriteLine("AcDbText")

                    MyFile.WriteLine("10")
                    MyFile.WriteLine(MyOutFormat(lp.Pos.x + lp.OffsetX, prec_dec, 0))
                    MyFile.WriteLine("20")
                    MyFile.WriteLine(MyOutFormat(lp.Pos.y + lp.OffsetY + offs_testo, prec_dec, 0))
                    MyFile.WriteLine("30")
                    If Op2D.Checked Then
                        MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
                    Else
                        MyFile.WriteLine(MyOutFormat(lp.Pos.z, prec_dec, 0))
                    End If
                    MyFile.WriteLine("40")
                    MyFile.WriteLine(MyOutFormat(lp.HFont / 1000 * CharFact * FactTxt, prec_dec, 0))

                    MyFile.WriteLine("1")
                    MyFile.WriteLine(lp.Code)

                    MyFile.WriteLine("100")
                    MyFile.WriteLine("AcDbAttribute")

                    MyFile.WriteLine("2")
                    MyFile.WriteLine(MsgLoader.GetMsg(11907))

                    MyFile.WriteLine("70")
                    MyFile.WriteLine("0")
                End If

                ' Elevation attribute: it is written whenever op_quota is checked, even in 2D mode
                ' where the placement Z is 0.
                If op_quota.Checked Or (OpAttEtichetta.Checked And lp.Etichetta.IndexOf("[quota]") >= 0) Then
                    offs_testo = offs_testo - (lp.HFont * CharFact * FactTxt * 1.1F / 1000)
                    MyFile.WriteLine("0")
                    MyFile.WriteLine("ATTRIB")

                    MyFile.WriteLine("5") ' handle
                    MyFile.WriteLine(DxfHandleHEX)

                    MyFile.WriteLine("100")
                    MyFile.WriteLine("AcDbEntity")

                    MyFile.WriteLine("8")
                    If op_lay_dist.Checked Then
                        MyFile.WriteLine("ATTHEIGHT_" & la.Nome)
                    Else
                        MyFile.WriteLine(la.Nome)
                    End If

                    MyFile.WriteLine("62")
                    MyFile.WriteLine(lp.ColoreTxt.ToString)

                    MyFile.WriteLine("100")
                    MyFile.WriteLine("AcDbText")

                    MyFile.WriteLine("10")
                    MyFile.WriteLine(MyOutFormat(lp.Pos.x + lp.OffsetX, prec_dec, 0))
                    MyFile.WriteLine("20")
                    MyFile.WriteLine(MyOutFormat(lp.Pos.y + lp.OffsetY + offs_testo, prec_dec, 0))
                    MyFile.WriteLine("30")
                    If Op2D.Checked Then
                        MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
                    Else
                        MyFile.WriteLine(MyOutFormat(lp.Pos.z, prec_dec, 0))
                    End If
                    MyFile.WriteLine("40")
                    MyFile.WriteLine(MyOutFormat(lp.HFont / 1000 * CharFact * FactTxt, prec_dec, 0))

                    MyFile.WriteLine("1")
                    ' The displayed elevation uses dec_quotaScreen decimals, independent of the
                    ' prec_dec used for placement values.
                    MyFile.WriteLine(MyOutFormat(lp.Pos.z, dec_quotaScreen, 0))

                    MyFile.WriteLine("100")
                    MyFile.WriteLine("AcDbAttribute")

                    MyFile.WriteLine("2")
                    MyFile.WriteLine(MsgLoader.GetMsg(11908))

                    MyFile.WriteLine("70")
                    MyFile.WriteLine("0")
                End If

                ' X coordinate attribute, with the fixed tag COORD_X and not a localized one.
                If op_coordx.Checked Or (OpAttEtichetta.Checked And lp.Etichetta.IndexOf("[coordx]") >= 0) Then
                    offs_testo = offs_testo - (lp.HFont * CharFact * FactTxt * 1.1F / 1000)
                    MyFile.WriteLine("0")
                    MyFile.WriteLine("ATTRIB")

                    MyFile.WriteLine("5") ' handle
                    MyFile.WriteLine(DxfHandleHEX)

                    MyFile.WriteLine("100")
                    MyFile.WriteLine("AcDbEntity")

                    MyFile.WriteLine("8")
                    If op_lay_dist.Checked Then
                        MyFile.WriteLine("ATTCO_X_" & la.Nome)
                    Else
                        MyFile.WriteLine(la.Nome)
                    End If

                    MyFile.WriteLine("62")
                    MyFile.WriteLine(lp.ColoreTxt.ToString)

                    MyFile.WriteLine("100")
                    MyFile.WriteLine("AcDbText")

                    MyFile.WriteLine("10")
                    MyFile.WriteLine(MyOutFormat(lp.Pos.x + lp.OffsetX, prec_dec, 0))
                    MyFile.WriteLine("20")
                    MyFile.WriteLine(MyOutFormat(lp.Pos.y + lp.OffsetY + offs_testo, prec_dec, 0))
                    MyFile.WriteLine("30")
                    If Op2D.Checked Then
                        MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
                    Else
                        MyFile.WriteLine(MyOutFormat(lp.Pos.z, prec_dec, 0))
                    End If
                    MyFile.WriteLine("40")
                    MyFile.WriteLine(MyOutFormat(lp.HFont / 1000 * CharFact * FactTxt, prec_dec, 0))

                    MyFile.WriteLine("1")
                    ' The displayed X uses dec_coordScreen decimals, and the Y attribute below
                    ' follows the same rule.
                    MyFile.WriteLine(MyOutFormat(lp.Pos.x, dec_coordScreen, 0))

                    MyFile.WriteLine("100")
                    MyFile.WriteLine("AcDbAttribute")

                    MyFile.WriteLine("2")
                    MyFile.WriteLine("COORD_X")

                    MyFile.WriteLine("70")
                    MyFile.WriteLine("0")
                End If

                ' Y coordinate attribute, with the fixed tag COORD_Y.
                If op_coordy.Checked Or (OpAttEtichetta.Checked And lp.Etichetta.IndexOf("[coordy]") >= 0) Then
                    offs_testo = offs_testo - (lp.HFont * CharFact * FactTxt * 1.1F / 1000)
                    MyFile.WriteLine("0")
                    MyFile.WriteLine("ATTRIB")

                    MyFile.WriteLine("5") ' handle
                    MyFile.WriteLine(DxfHandleHEX)

                    MyFile.WriteLine("100")
                    MyFile.WriteLine("AcDbEntity")

                    MyFile.WriteLine("8")
                    If op_lay_dist.Checked Then
                        MyFile.WriteLine("ATTCO_Y_" & la.Nome)
                    Else
                        MyFile.WriteLine(la.Nome)
                    End If

                    MyFile.WriteLine("62")
                    MyFile.WriteLine(lp.ColoreTxt.ToString)

                    MyFile.WriteLine("100")
                    MyFile.WriteLine("AcDbText")

                    MyFile.WriteLine("10")
                    MyFile.WriteLine(MyOutFormat(lp.Pos.x + lp.OffsetX, prec_dec, 0))
                    MyFile.WriteLine("20")
                    MyFile.WriteLine(MyOutFormat(lp.Pos.y + lp.OffsetY + offs_testo, prec_dec, 0))
                    MyFile.WriteLine("30")
                    If Op2D.Checked Then
                        MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
                    Else
                        MyFile.WriteLine(MyOutFormat(lp.Pos.z, prec_dec, 0))
                    End If
                    MyFile.WriteLine("40")
                    MyFile.WriteLine(MyOutFormat(lp.HFont / 1000 * CharFact * FactTxt, prec_dec, 0))

                    MyFile.WriteLine("1")
                    ' The value is the raw Pos.y, without the OffsetY applied to the text
                    ' placement.
                    MyFile.WriteLine(MyOutFormat(lp.Pos.y, dec_coordScreen, 0))

                    MyFile.WriteLine("100")
                    MyFile.WriteLine("AcDbAttribute")

                    MyFile.WriteLine("2")
                    MyFile.WriteLine("COORD_Y")

                    MyFile.WriteLine("70")
                    MyFile.WriteLine("0")
                End If

                ' Layer attribute: its displayed value is the name of the layer the point belongs
                ' to.
                If op_layer.Checked Or (OpAttEtichetta.Checked And lp.Etichetta.IndexOf("[layer]") >= 0) Then
                    ' This is the same line step as the other attributes, with the factors written
                    ' in a different order.
                    offs_testo = offs_testo - (lp.HFont / 1000 * CharFact * FactTxt * 1.1F)
                    MyFile.WriteLine("0")
                    MyFile.WriteLine("ATTRIB")

                    MyFile.WriteLine("5") ' handle
                    MyFile.WriteLine(DxfHandleHEX)

                    MyFile.WriteLine("100")
                    MyFile.WriteLine("AcDbEntity")

                    MyFile.WriteLine("8")
                    If op_lay_dist.Checked Then
                        MyFile.WriteLine("ATTLAYER_" & la.Nome)
                    Else
                        MyFile.WriteLine(la.Nome)
                    End If

                    MyFile.WriteLine("62")
                    MyFile.WriteLine(lp.ColoreTxt.ToString)

                    MyFile.WriteLine("100")
                    MyFile.WriteLine("AcDbText")

                    MyFile.WriteLine("10")
                    MyFile.WriteLine(MyOutFormat(lp.Pos.x + lp.OffsetX, prec_dec, 0))
                    MyFile.WriteLine("20")
                    MyFile.WriteLine(MyOutFormat(lp.Pos.y + lp.OffsetY + offs_testo, prec_dec, 0))
                    MyFile.WriteLine("30")
                    If Op2D.Checked Then
                        MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
                    Else
                        MyFile.WriteLine(MyOutFormat(lp.Pos.z, prec_dec, 0))
                    End If
                    MyFile.WriteLine("40")
                    MyFile.WriteLine(MyOutFormat(lp.HFont / 1000 * CharFact * FactTxt, prec_dec, 0))

                    MyFile.WriteLine("1")
                    MyFile.WriteLine(la.Nome)

                    MyFile.WriteLine("100")
                    MyFile.WriteLine("AcDbAttribute")

                    MyFile.WriteLine("2")
                    ' The fixed tag LAYER_PT is used here rather than a message id.
                    MyFile.WriteLine("LAYER_PT")

                    MyFile.WriteLine("70")
                    MyFile.WriteLine("0")
                End If

                ' SEQEND ends the attribute list opened by group 66. The symbol written afterwards
                ' by SimboloPuntoTopo therefore comes outside this sequence.
                MyFile.WriteLine("0")
                MyFile.WriteLine("SEQEND")

                MyFile.WriteLine("5") ' handle
                MyFile.WriteLine(DxfHandleHEX)

                MyFile.WriteLine("100")
                MyFile.WriteLine("AcDbEntity")

                MyFile.WriteLine("8")
                ' The SEQEND is always placed on the fixed layer LAYER_DEFAULT, whatever layer the
                ' point itself uses.
                MyFile.WriteLine("LAYER_DEFAULT")
                ' ######################################################################################################

                ' definizione del simbolo ###############################################################################
                SimboloPuntoTopo(MyFile, lp, FactTxt)
                ' ######################################################################################################
            End If
        Next
    End Sub

End Class
