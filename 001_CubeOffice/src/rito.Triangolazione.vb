' Triangulates the topographic points lying inside a chosen boundary, which is either a closed
' contour or a closed polyline, and draws the result as three-vertex entities. TriangolaPunti
' gathers coordinates into parallel arrays (VXC/VYC/VZC, with names in NomePto and idLibretto in
' IdxLIB). It builds PTC, a list of point indices holding the boundary followed by constraint
' rings, and records each ring's length in PuntiRemove or CorrectVxC before passing everything to
' TriVinc.ClassTri. ContornoValidoTri and the loops that fill PTC read the pieces left in StrEstr
' by the estrai call just before them, so that call must come first. TrovaPuntoSuPolilinea names
' boundary polyline vertices after nearby topographic points, and ProgBarTri copies the
' triangulator's progress events to the form's progress bar.
Option Strict Off
Option Explicit On

Imports System.IO

Partial Public Class rito
  Inherits RibbonForm

#Region "Variabili locali alla classe"

#End Region

#Region "FUNCTIONS PRIVATE"

  ''' <summary>
  ''' Runs only while VarCmdS is 1 and the first click picks something. All later steps append to
  ''' the same arrays, so their order fixes the indices that PTC refers to.
  ''' </summary>
  Private Sub TriangolaPunti(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)

    Dim NumTriang As Integer, ChiaveDiEsistenza As Short, IdxContorno As Integer
    Dim PuntoSel As CubeDoc.Types.co3d
    Dim ObjDoc As CubeDoc.CubeDocument
    Dim ObjLayers As CubeDoc.CubeLayers
    ObjDoc = getActiveDocument()
    ObjLayers = ObjDoc.GetLayers
    Dim ObjPtiTopo As CubeDoc.CubePuntiTopo = ObjDoc.GetPuntiTopo
    Dim ObjContorni As CubeDoc.CubeContorni = ObjDoc.GetContorni
    ' Any other command state makes the whole method a no-op.
    If VarCmdS = 1 Then
      ' On success this returns the picked position in PuntoSel, and IdxContorno is positive when
      ' a contour was hit; otherwise the pick is retried below as a CAD entity.
      If SelezionaSingoloContorno(StriCmd, ChiaveDiEsistenza, IdxContorno, NumTriang, PuntoSel) Then '********     Primo Click

        P1Click = PuntoSel

        Dim PuntiTriang() As CubeDoc.Types.co2d, VXC() As Double, VYC() As Double, VZC() As Double
        Dim PTC() As Integer, NV As Integer, TotVertici As Integer, TotPuntiTriang As Integer
        Dim N_pt_topo As Integer
        Dim NomePto() As String, IdxLIB() As Short, Contorno As CubeDoc.Contorno
        Dim k As Integer, kk As Integer, o As Integer, l As Integer, NumEnt As Integer
        Dim PoliRemove As Integer, PuntiRemove() As Integer, CorrectVxC() As Integer, PoliCorrect As Integer, NV_OK As Integer
        Dim NumAnelli As Integer
        Dim j As Integer

        ' Contour branch: the boundary is a Tipo 10 contour that ContornoChiuso accepts; other
        ' contours get a warning and the method exits.
        If IdxContorno > 0 Then '    Contorno

          Contorno = ObjContorni.ContornoByIndex(IdxContorno)
          If Contorno.Tipo = 10 Then
            If ContornoChiuso(IdxContorno) Then
              Cursor.Current = Cursors.WaitCursor
              Try
                ' estrai splits StriPunti on "|" and its pieces are read back through StrEstr from
                ' index 0. Its count less 2 must equal NumV - 1; otherwise the user is warned,
                ' ElaboraContorno is run and both counts are read again.
                NV = estrai("|", Contorno.StriPunti) - 2 : TotVertici = Contorno.NumV - 1
                TotPuntiTriang = Contorno.NumV - 1
                If NV <> TotPuntiTriang Then
                  MessageBox.Show(MsgLoader.GetMsg(1958), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                  Call ElaboraContorno(IdxContorno)
                  NV = estrai("|", Contorno.StriPunti) - 2 : TotVertici = Contorno.NumV - 1
                  TotPuntiTriang = Contorno.NumV - 1
                End If
                ' PuntiTriang holds only the boundary vertices, 1-based, and stays the polygon
                ' passed to every later PtoInside test.
                ReDim PuntiTriang(TotPuntiTriang)
                ReDim VXC(ObjPtiTopo.GetCount), VYC(ObjPtiTopo.GetCount), VZC(ObjPtiTopo.GetCount)
                ReDim NomePto(ObjPtiTopo.GetCount), IdxLIB(ObjPtiTopo.GetCount)
                ReDim PTC(TotVertici)
                ' Boundary vertices fill indices 1..TotPuntiTriang. Their names are the StrEstr
                ' pieces, shifted one down (vertex k gets piece k-1), and all of them share the
                ' contour's idLibretto.
                For k = 1 To TotPuntiTriang
                  PuntiTriang(k).x = Contorno.vertex(k).x : PuntiTriang(k).y = Contorno.vertex(k).y
                  VXC(k) = Contorno.vertex(k).x : VYC(k) = Contorno.vertex(k).y : VZC(k) = Contorno.vertex(k).z
                  PTC(k) = k : NomePto(k) = StrEstr(k - 1) : IdxLIB(k) = Contorno.idLibretto
                Next
                ' N_pt_topo freezes the boundary vertex count; TotPuntiTriang keeps growing as
                ' points are appended.
                N_pt_topo = TotPuntiTriang
                For k = 1 To ObjPtiTopo.GetCount
                  Dim PtoTopo As CubeDoc.CubePuntoTopo = ObjPtiTopo.PointByIndex(k)
                  ' A topographic point is added only if its layer is visible, its name is not
                  ' empty and PtoInside returns 4 for it against the boundary, using the Teta
                  ' tolerance.
                  If ObjLayers.LayerByIndex(PtoTopo.Layer).visibile And PtoTopo.Nome <> "" Then
                    If CubeDoc.CubeGeomUtils.PtoInside(PuntiTriang, N_pt_topo, PtoTopo.Pos.x, PtoTopo.Pos.y, Teta) = 4 Then
                      TotPuntiTriang = TotPuntiTriang + 1
                      NomePto(TotPuntiTriang) = PtoTopo.Nome
                      IdxLIB(TotPuntiTriang) = PtoTopo.idLibretto
                      VXC(TotPuntiTriang) = PtoTopo.Pos.x : VYC(TotPuntiTriang) = PtoTopo.Pos.y : VZC(TotPuntiTriang) = PtoTopo.Pos.z
                    End If
                  End If
                Next
                ' Trims the arrays to the points actually collected.
                ReDim Preserve VXC(TotPuntiTriang), VYC(TotPuntiTriang), VZC(TotPuntiTriang), NomePto(TotPuntiTriang), IdxLIB(TotPuntiTriang)
                ' Zero excludes no entity in the later entity loops, because entity indices start
                ' at 1.
                LocalVarInteger(0) = 0  'Puntatore inutilizzato in questo caso
              Catch ex As Exception
                Cursor.Current = Cursors.Default
                MessageBox.Show(MsgLoader.GetMsg(1959) + vbCrLf + ex.Message, MsgLoader.GetMsg(460), MessageBoxButtons.OK, MessageBoxIcon.Error) : Exit Sub
              End Try
            Else
              MessageBox.Show(MsgLoader.GetMsg(1688), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning) : Exit Sub
            End If
          Else
            MessageBox.Show(MsgLoader.GetMsg(1957), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning) : Exit Sub
          End If

        Else '*** Polilinea

          ' Polyline branch: the pick is tried again as a CAD entity, and IdxContorno receives the
          ' entity index; if nothing is found the method exits.
          Call SelezionaSingolaEntCAD(entGrafiche, StriCmd, ChiaveDiEsistenza, IdxContorno, NumTriang, PuntoSel)

          If IdxContorno > 0 Then

            Dim Pol As CubeDoc.Types.Disegno
            '**** Polilinea ********************
            Pol = entGrafiche.EntDisPiantaByIndex(IdxContorno)
            ' Only a Tipo 8 entity with Flag 1 and at least 3 vertices is accepted. Each refusal
            ' shows its own warning and exits.
            If Pol.Tipo = 8 Then
              'It Is A PolyLine ****************
              If Pol.Flag = 1 Then '*** Poli Chiusa
                If Pol.Num >= 3 Then
                  Try
                    ' The last polyline vertex is left out of the boundary; a 5-vertex polyline
                    ' gives 4 boundary points.
                    TotVertici = Pol.Num - 1
                    TotPuntiTriang = Pol.Num - 1
                    ReDim PuntiTriang(TotPuntiTriang)
                    ' Here the arrays are sized for the boundary plus every topographic point, so
                    ' appending cannot run past them.
                    ReDim VXC(ObjPtiTopo.GetCount + TotPuntiTriang), VYC(ObjPtiTopo.GetCount + TotPuntiTriang), VZC(ObjPtiTopo.GetCount + TotPuntiTriang)
                    ReDim NomePto(ObjPtiTopo.GetCount + TotPuntiTriang), IdxLIB(ObjPtiTopo.GetCount + TotPuntiTriang)
                    ReDim PTC(TotVertici)
                    'VERTICI POLILINEA SU PUNTI TRIANGOLAZIONE
                    For k = 1 To TotPuntiTriang
                      PuntiTriang(k).x = Pol.Vertex(k).x : PuntiTriang(k).y = Pol.Vertex(k).y
                      VXC(k) = Pol.Vertex(k).x : VYC(k) = Pol.Vertex(k).y : VZC(k) = Pol.Vertex(k).z
                      PTC(k) = k
                      ' Each boundary vertex takes the name and idLibretto of a matching
                      ' topographic point, or a "~" name with idLibretto 0.
                      TrovaPuntoSuPolilinea(k, Pol.Vertex(k), NomePto(k), IdxLIB(k))
                    Next
                    '*** punti Topografici
                    N_pt_topo = TotPuntiTriang
                    For k = 1 To ObjPtiTopo.GetCount
                      Dim PtoTopo As CubeDoc.CubePuntoTopo = ObjPtiTopo.PointByIndex(k)
                      If ObjLayers.LayerByIndex(PtoTopo.Layer).visibile And PtoTopo.Nome <> "" Then
                        If CubeDoc.CubeGeomUtils.PtoInside(PuntiTriang, N_pt_topo, PtoTopo.Pos.x, PtoTopo.Pos.y, Teta) = 4 Then
                          TotPuntiTriang = TotPuntiTriang + 1
                          NomePto(TotPuntiTriang) = PtoTopo.Nome
                          IdxLIB(TotPuntiTriang) = PtoTopo.idLibretto
                          VXC(TotPuntiTriang) = PtoTopo.Pos.x : VYC(TotPuntiTriang) = PtoTopo.Pos.y : VZC(TotPuntiTriang) = PtoTopo.Pos.z
                        End If
                      End If
                    Next

                    ReDim Preserve VXC(TotPuntiTriang), VYC(TotPuntiTriang), VZC(TotPuntiTriang), NomePto(TotPuntiTriang), IdxLIB(TotPuntiTriang)

                    ' The polyline's entity index moves to LocalVarInteger(0) so that the entity
                    ' loops skip it. IdxContorno becomes 0 so that no contour is skipped in the
                    ' contour loops.
                    LocalVarInteger(0) = IdxContorno : IdxContorno = 0

                  Catch ex As Exception
                    Cursor.Current = Cursors.Default
                    MessageBox.Show(MsgLoader.GetMsg(1959) + vbCrLf + ex.Message, MsgLoader.GetMsg(460), MessageBoxButtons.OK, MessageBoxIcon.Error) : Exit Sub
                  End Try
                Else
                  MessageBox.Show(MsgLoader.GetMsg(1687), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning) : Exit Sub
                End If
              Else
                MessageBox.Show(MsgLoader.GetMsg(1868), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning) : Exit Sub
              End If
            Else
              MessageBox.Show(MsgLoader.GetMsg(1677), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning) : Exit Sub
            End If
          Else
            Exit Sub '  Nessuna Polilinea E-S Funzione
          End If

        End If

        'Aggiunta Di Poli Trasparenti E Di P.L. Contorno Aperta

        Try
          ' First ring set: open (Tipo 11) visible contours whose vertex names all appear among
          ' the collected points; their lengths go into PuntiRemove from index 1.
          PoliRemove = 0
          ' Sized for the worst case and trimmed after the loop; index 0 stays unused.
          ReDim PuntiRemove(ObjContorni.GetCount + 1)
          For k = 1 To ObjContorni.GetCount
            If k <> IdxContorno Then  '   EscludoIl Contorno Selezionato
              Contorno = ObjContorni.ContornoByIndex(k)
              If ObjLayers.LayerByIndex(Contorno.layer).visibile Then
                If Contorno.Tipo = 11 Then
                  ' This estrai call also refills StrEstr, which ContornoValidoTri and the name
                  ' lookup below both read.
                  NV_OK = estrai("|", Contorno.StriPunti) - 1
                  If NV_OK >= 2 Then  '*** Poli Aperta
                    ' Validity is checked on names alone, while the PTC lookup below also requires
                    ' the same idLibretto.
                    If ContornoValidoTri(NomePto, TotPuntiTriang, NV_OK - 1) Then
                      PoliRemove = PoliRemove + 1
                      PuntiRemove(PoliRemove) = NV_OK   'Raccolgo i vertici da rimuovere
                      ReDim Preserve PTC(TotVertici + NV_OK)

                      ' Appends each ring vertex as the index of its point. With a 4-vertex
                      ' boundary and a 3-name contour, PTC(5..7) receive the matching point
                      ' indices.
                      For kk = 0 To NV_OK - 1
                        For j = 1 To TotPuntiTriang
                          If NomePto(j) = StrEstr(kk) And IdxLIB(j) = Contorno.idLibretto Then
                            PTC(TotVertici + kk + 1) = j : Exit For : End If
                        Next
                      Next
                      TotVertici = TotVertici + NV_OK
                    End If
                  End If
                End If
              End If
            End If
          Next
          ReDim Preserve PuntiRemove(PoliRemove)
          ' NumAnelli counts only these contour rings; the closed polylines added next increase
          ' PoliRemove but not NumAnelli.
          NumAnelli = PoliRemove
          ' Brings TotVertici back in line with the actual size of PTC.
          TotVertici = PTC.GetUpperBound(0)
          '****************************************************
          '*** Aggiunta di polilinee trasparenti ***************
          '****************************************************
          For k = 1 To entGrafiche.GetCount
            Dim CurrEnt As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(k)
            Dim CurrLayer As CubeDoc.Types.Layer = ObjLayers.LayerByIndex(CurrEnt.Layer)
            ' Considers visible Tipo 8 entities other than the chosen boundary. Every vertex must
            ' give PtoInside 4, or the GoTo skips the entity.
            If k <> LocalVarInteger(0) And CurrEnt.Tipo = 8 And CurrLayer.visibile Then
              For o = 1 To CurrEnt.Num
                If CubeDoc.CubeGeomUtils.PtoInside(PuntiTriang, N_pt_topo, CurrEnt.Vertex(o).x, CurrEnt.Vertex(o).y, Teta) <> 4 Then GoTo Nest_For
              Next
              'Qeste polilinee trasparenti non devono costituire ciglio, e non devono creare piccole superfici intercise
              If CurrEnt.Flag = 1 Then
                ' A closed polyline adds Num-1 new points but Num PTC entries, because the last
                ' entry points back to its first new point to close the ring.
                ReDim Preserve VXC(TotPuntiTriang + CurrEnt.Num - 1), VYC(TotPuntiTriang + CurrEnt.Num - 1), VZC(TotPuntiTriang + CurrEnt.Num - 1)
                ReDim Preserve NomePto(TotPuntiTriang + CurrEnt.Num - 1), IdxLIB(TotPuntiTriang + CurrEnt.Num - 1), PTC(TotVertici + CurrEnt.Num)
                For o = 1 To CurrEnt.Num - 1 'Memorizzo vertici su strutture di punti triangolazione
                  ' Synthetic name from entity and vertex index, e.g. entity 12, vertex 3 gives
                  ' "~123"; idLibretto 0 marks it as not a topographic point.
                  NomePto(TotPuntiTriang + o) = "~" + k.ToString().Trim() + o.ToString().Trim()
                  IdxLIB(TotPuntiTriang + o) = 0
                  VXC(TotPuntiTriang + o) = CurrEnt.Vertex(o).x : VYC(TotPuntiTriang + o) = CurrEnt.Vertex(o).y : VZC(TotPuntiTriang + o) = CurrEnt.Vertex(o).z
                  PTC(TotVertici + o) = TotPuntiTriang + o
                Next
                PTC(TotVertici + CurrEnt.Num) = TotPuntiTriang + 1
                TotPuntiTriang = TotPuntiTriang + CurrEnt.Num - 1 : TotVertici = TotVertici + CurrEnt.Num
                PoliRemove = PoliRemove + 1
                ReDim Preserve PuntiRemove(PoliRemove) : PuntiRemove(PoliRemove) = CurrEnt.Num
              End If
            End If
Nest_For:
          Next
        Catch ex As Exception
          Cursor.Current = Cursors.Default
          MessageBox.Show(MsgLoader.GetMsg(1960) + vbCrLf + ex.Message, MsgLoader.GetMsg(460), MessageBoxButtons.OK, MessageBoxIcon.Error) : Exit Sub
        End Try

        ' Second ring set, counted in CorrectVxC: other visible closed (Tipo 10) contours, then
        ' open polylines inside the boundary.
        Try
          '****************************************************
          '*** Aggiunta di contorni chiusi                  ***
          '****************************************************
          PoliCorrect = 0
          ReDim CorrectVxC(ObjContorni.GetCount + 1)
          For k = 1 To ObjContorni.GetCount
            If k <> IdxContorno Then  '   EscludoIl Contorno Selezionato
              Contorno = ObjContorni.ContornoByIndex(k)
              If ObjLayers.LayerByIndex(Contorno.layer).visibile Then
                If Contorno.Tipo = 10 Then
                  ' Same name matching as the open-contour loop, again relying on StrEstr from
                  ' this estrai call.
                  NV_OK = estrai("|", Contorno.StriPunti) - 1
                  If NV_OK >= 2 Then
                    If ContornoValidoTri(NomePto, TotPuntiTriang, NV_OK - 1) Then
                      PoliCorrect = PoliCorrect + 1
                      CorrectVxC(PoliCorrect) = NV_OK
                      ReDim Preserve PTC(TotVertici + NV_OK)

                      For kk = 0 To NV_OK - 1
                        For j = 1 To TotPuntiTriang
                          If NomePto(j) = StrEstr(kk) And IdxLIB(j) = Contorno.idLibretto Then
                            PTC(TotVertici + kk + 1) = j : Exit For : End If
                        Next
                      Next
                      TotVertici = TotVertici + NV_OK
                    End If
                  End If
                End If
              End If
            End If
          Next
          ReDim Preserve CorrectVxC(PoliCorrect)
          ' After the trim this equals PoliCorrect; the next loop uses it as the ring counter.
          PoliCorrect = CorrectVxC.GetUpperBound(0)
          TotVertici = PTC.GetUpperBound(0)

          '****************************************************
          '*** Aggiunta di polilinee aperte                 ***
          '****************************************************
          '***TrovaVerticiInside
          For k = 1 To entGrafiche.GetCount
            Dim CurrEnt As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(k)
            Dim CurrLayer As CubeDoc.Types.Layer = ObjLayers.LayerByIndex(CurrEnt.Layer)
            ' Same inside test as for closed polylines, but only Flag 0 entities pass here because
            ' closed ones were taken above.
            If k <> LocalVarInteger(0) And CurrEnt.Tipo = 8 And CurrLayer.visibile Then
              For o = 1 To CurrEnt.Num
                If CubeDoc.CubeGeomUtils.PtoInside(PuntiTriang, N_pt_topo, CurrEnt.Vertex(o).x, CurrEnt.Vertex(o).y, Teta) <> 4 Then GoTo NestPoli
              Next
              If CurrEnt.Flag = 0 Then 'Per inserire le polilinee aperte, quelle chiuse sono gia' state inserite
                ' Open polylines keep all Num vertices, and their PTC run is not closed back to
                ' its first point.
                ReDim Preserve VXC(TotPuntiTriang + CurrEnt.Num), VYC(TotPuntiTriang + CurrEnt.Num), VZC(TotPuntiTriang + CurrEnt.Num)
                ReDim Preserve NomePto(TotPuntiTriang + CurrEnt.Num), IdxLIB(TotPuntiTriang + CurrEnt.Num), PTC(TotVertici + CurrEnt.Num)
                For l = 1 To CurrEnt.Num 'Memorizzo vertici su strutture di punti triangolazione
                  NomePto(TotPuntiTriang + l) = "~" + k.ToString().Trim() + l.ToString().Trim()
                  IdxLIB(TotPuntiTriang + l) = 0
                  VXC(TotPuntiTriang + l) = CurrEnt.Vertex(l).x : VYC(TotPuntiTriang + l) = CurrEnt.Vertex(l).y : VZC(TotPuntiTriang + l) = CurrEnt.Vertex(l).z
                  PTC(TotVertici + l) = TotPuntiTriang + l
                Next
                TotPuntiTriang = TotPuntiTriang + CurrEnt.Num : TotVertici = TotVertici + CurrEnt.Num
                PoliCorrect = PoliCorrect + 1
                ReDim Preserve CorrectVxC(PoliCorrect) : CorrectVxC(PoliCorrect) = CurrEnt.Num
              End If
            End If
NestPoli:
          Next

          '****************************************************
          '*** Aggiunta di punti                            ***
          '****************************************************
          NumEnt = entGrafiche.GetCount
          ' Point entities (Tipo 5) add coordinates only; NomePto and IdxLIB are not extended, and
          ' the arrays are trimmed afterwards.
          ReDim Preserve VXC(TotPuntiTriang + NumEnt), VYC(TotPuntiTriang + NumEnt), VZC(TotPuntiTriang + NumEnt)
          For k = 1 To NumEnt
            Dim CurrP As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(k)
            Dim CurrLayer As CubeDoc.Types.Layer = ObjLayers.LayerByIndex(CurrP.Layer)
            If CurrP.Tipo = 5 And CurrLayer.visibile Then
              ' Only the first vertex of a point entity is tested and stored.
              If CubeDoc.CubeGeomUtils.PtoInside(PuntiTriang, N_pt_topo, CurrP.Vertex(1).x, CurrP.Vertex(1).y, Teta) = 4 Then
                TotPuntiTriang = TotPuntiTriang + 1
                VXC(TotPuntiTriang) = CurrP.Vertex(1).x
                VYC(TotPuntiTriang) = CurrP.Vertex(1).y
                VZC(TotPuntiTriang) = CurrP.Vertex(1).z
              End If
            End If
          Next
          ReDim Preserve VXC(TotPuntiTriang), VYC(TotPuntiTriang), VZC(TotPuntiTriang)
        Catch ex As Exception
          Cursor.Current = Cursors.Default
          MessageBox.Show(MsgLoader.GetMsg(1961) + vbCrLf + ex.Message, MsgLoader.GetMsg(460), MessageBoxButtons.OK, MessageBoxIcon.Error) : Exit Sub
        End Try

        '***********************************************************************************************************
        '*** TriangolaPunti                                                                                      ***
        '***********************************************************************************************************
        Cursor.Current = Cursors.WaitCursor
        ' PerformTri is replaced for each run, and its ProgBar events drive ProgBarTri.
        PerformTri = New TriVinc.ClassTri
        ProgBar.Value = 0
        ProgBar.Visible = True
        Dim VX() As Double, VY() As Double, VZ() As Double, NT As Integer, Errore As Boolean
        ' The triangulator receives these one-element arrays, and the triangle corners are read
        ' back from them afterwards.
        ReDim VX(0), VY(0), VZ(0)
        PerformTri.FileLog = ThpTempDir + "\trilog.dat"
        PerformTri.ErroreTri = False
        PerformTri.NumAnelli = NumAnelli
        ' N_pt_topo tells the triangulator how many leading points form the boundary. The method
        ' continues only when this call returns True.
        Errore = PerformTri.TriangolaPunti(VXC, VYC, VZC, PTC, N_pt_topo, PuntiRemove, CorrectVxC, VX, VY, VZ, 0)
        If Errore Then

          NT = entGrafiche.GetCount
          ' The undo record stores code 47, ThpFinCAD and the entity count taken before the
          ' triangles are added.
          ReindirFileUndo() : MemUndo.Write(CShort(47)) : MemUndo.Write(ThpFinCAD) : MemUndo.Write(NT) : MemUndo.Close()

          ' Corners come in triples from index 1, so an upper bound of 6 gives two triangles: 1-3
          ' and 4-6.
          For k = 1 To VX.GetUpperBound(0) / 3
            ' Each triangle becomes a Tipo 9 entity on the active layer, with the colour, line
            ' type and thickness taken from ImpostDis(1..3).
            Dim Ld As CubeDoc.Types.Disegno = entGrafiche.AddNewEntityOfType(9)
            Ld.Num = 3
            Ld.Layer = LayerActive
            Ld.Colore = ImpostDis(1)
            Ld.TipoLin = ImpostDis(2)
            Ld.Spessore = ImpostDis(3)
            ReDim Ld.Vertex(3)
            Ld.Vertex(1).x = VX(k * 3 - 2) : Ld.Vertex(1).y = VY(k * 3 - 2) : Ld.Vertex(1).z = VZ(k * 3 - 2)
            Ld.Vertex(2).x = VX(k * 3 - 1) : Ld.Vertex(2).y = VY(k * 3 - 1) : Ld.Vertex(2).z = VZ(k * 3 - 1)
            Ld.Vertex(3).x = VX(k * 3) : Ld.Vertex(3).y = VY(k * 3) : Ld.Vertex(3).z = VZ(k * 3)
          Next

          ' Redraws before the log check, so the triangles already show when the log opens.
          RigeneraGrafica(False)
          Cursor.Current = Cursors.Default
          ' ErroreTri set by the triangulator opens its log file in the editor, if that file
          ' exists.
          If PerformTri.ErroreTri Then
            If File.Exists(ThpTempDir + "\trilog.dat") Then
              Using CtlEdit As New ThEditor.ShowEditor()
                CtlEdit.VisualizzaEditor(ThpTempDir + "\trilog.dat", 1, Nothing, 0, 0)
              End Using
            End If
          End If
        End If

        '********************************************************************************************************
        '********************************************************************************************************
        '********************************************************************************************************

        ProgBar.Value = 0
        ProgBar.Visible = False
        ' Releases the work arrays; setting PerformTri to Nothing after this also stops its
        ' progress events reaching the form.
        Erase VX, VY, VZ, NomePto, IdxLIB, PuntiTriang, PuntiRemove, PTC, CorrectVxC

        PerformTri = Nothing

      End If '*** CLICK 1 NON EFFETTUATO
    End If '*** VARCMDS <> 1

  End Sub

  ''' <summary>
  ''' Returns True when every StrEstr piece from 0 to NumVCnt equals one of NomiPtiTri(1..TotPti),
  ''' and returns False at the first piece without a match. With NumVCnt below 0 it returns True.
  ''' </summary>
  Private Function ContornoValidoTri(ByVal NomiPtiTri() As String, ByVal TotPti As Integer, ByVal NumVCnt As Integer) As Boolean

    Dim k As Integer, i As Integer

    For i = 0 To NumVCnt
      For k = 1 To TotPti
        If StrEstr(i) = NomiPtiTri(k) Then GoTo NestOK
      Next
      ContornoValidoTri = False : Exit Function
NestOK:
    Next

    ContornoValidoTri = True

  End Function

  ''' <summary>
  ''' Scans visible, named topographic points and takes the first whose x and y both lie within Teta
  ''' of Pos. The test is a square, not a distance, and z is ignored.
  ''' </summary>
  Private Sub TrovaPuntoSuPolilinea(ByVal idxPoli As Integer, ByVal Pos As CubeDoc.Types.co3d, ByRef NomePto As String, ByRef idLib As Short)

    Dim k As Integer
    Dim ObjDoc As CubeDoc.CubeDocument = getActiveDocument()
    Dim ObjLayers As CubeDoc.CubeLayers = ObjDoc.GetLayers
    Dim ObjPtiTopo As CubeDoc.CubePuntiTopo = ObjDoc.GetPuntiTopo

    For k = 1 To ObjPtiTopo.GetCount
      Dim PtoTopo As CubeDoc.CubePuntoTopo = ObjPtiTopo.PointByIndex(k)
      If ObjLayers.LayerByIndex(PtoTopo.Layer).visibile And PtoTopo.Nome <> "" Then
        If Math.Abs(Pos.x - PtoTopo.Pos.x) < Teta And Math.Abs(Pos.y - PtoTopo.Pos.y) < Teta Then
          NomePto = PtoTopo.Nome : idLib = PtoTopo.idLibretto : Exit Sub
        End If
      End If
    Next

    ' No match gives "~" plus idxPoli; the caller passes the vertex index, so vertex 3 becomes
    ' "~3".
    NomePto = "~" + idxPoli.ToString().Trim() : idLib = 0

  End Sub

  ''' <summary>
  ''' Runs on each ProgBar event raised by the current PerformTri and copies its value to the form's
  ''' progress bar.
  ''' </summary>
  Private Sub ProgBarTri(ByVal BarValue As Short) Handles PerformTri.ProgBar
    ProgBar.Value = BarValue
  End Sub

#End Region


End Class
