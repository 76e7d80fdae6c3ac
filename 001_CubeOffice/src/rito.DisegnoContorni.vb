' Implements the commands for Contorno objects on the main form. DisegnaContorno is called again
' for each user input and builds a Contorno vertex by vertex from existing CubePuntoTopo points.
' It keeps its progress in form-level state: VarCmdS selects the step, NumVC, VettCoord,
' VettPuntiCont and VettColTl hold the 1-based vertex data, and LocalVarString and LocalVarInteger
' carry the name, type, per-vertex value and libretto id. ElaboraContorno rebuilds stored vertices
' from their point-name strings. SelezionaSingoloContorno converts a typed or picked coordinate to
' screen space and passes it to the plan or 3D hit test, which returns the contour and segment
' through ByRef indices. The file also launches external forms and shows generated text in an
' editor.
Imports CubeDoc.Types
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Text
Imports System.IO

Partial Public Class rito
  Inherits System.Windows.Forms.RibbonForm

  Private Sub GestioneLibrettiPregeo()
    ' GetSetting reads the per-user VB registry area and falls back to NAZ when the value is
    ' absent, so only an explicit different value blocks the command.
    If GetSetting(var_globalGPS.ChiaveRegistro, "pregeo", "tipo", "NAZ") <> "NAZ" Then
      MessageBox.Show("Il comando non è disponibile con Pregeo RTAA configurato. Avviare Pregeo e configurare i libretti dal suo interno.", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
      Return
    End If

    Dim pregeodir As String = GetSetting(var_globalGPS.ChiaveRegistro, "pregeo", "dir", "c:\pregeo")
    Dim pregeover As String = GetSetting(var_globalGPS.ChiaveRegistro, "pregeo", "ver", "10.60-G")

    ' 10.60-G is the only version accepted; any other stored version string ends in the
    ' configuration warning.
    If pregeover = "10.60-G" Then
      Dim frm As Pregeo1060.PregeoCls = New Pregeo1060.PregeoCls
      ' Adds the archive file path to the directory for GestioneLibretti, while CartellaPregeo
      ' below re-reads the setting so it receives the bare directory.
      pregeodir += "\arch\arch2.db"
      frm.ThoposDirTemp = var_global.ThpTempDir
      frm.ThoposDirRes = var_global.ThpResDir
      frm.CartellaPregeo = GetSetting(var_globalGPS.ChiaveRegistro, "pregeo", "dir", "c:\pregeo")
      frm.GestioneLibretti(pregeodir)
      frm.Dispose()
    Else
      MessageBox.Show("Pregeo non configurato correttamente. Andare su 'Importazioni programma' e configurare la versione corretta di Pregeo", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End If
  End Sub

  ''' <summary>
  ''' The dialog copies the main form's window state, and in Normal state also its bounds, so it
  ''' opens over the main form; when maximized or minimized only WindowState is passed.
  ''' </summary>
  Private Sub ConnettiSister()
    Dim frm As Pregeo1060.frm_sister
    frm = New Pregeo1060.frm_sister()
    frm.SisterURL = My.Settings.SisterWWW
    frm.WindowState = Me.WindowState
    If Me.WindowState = Windows.Forms.FormWindowState.Normal Then
      frm.Top = Me.Top
      frm.Left = Me.Left
      frm.Height = Me.Height
      frm.Width = Me.Width
    End If
    frm.ShowDialog()
    frm.Dispose()
  End Sub

  Private Sub FirmaDigitalePDF()
    Dim frm As Pregeo1060.frm_firma
    frm = New Pregeo1060.frm_firma
    frm.ShowDialog()
    frm.Dispose()
  End Sub

  Private Sub GeneraContorniPregeo()
    Dim pregeo As New cls_pregeo
    Dim risultato As String = ""
    ' CreaContorniPregeo fills risultato by reference, and a blank or whitespace-only result is
    ' treated as nothing produced.
    pregeo.CreaContorniPregeo(risultato)
    If risultato.Trim <> "" Then
      ' Overwrites contprg.txt in the temp folder with the system default encoding; the editor
      ' then opens that same file.
      Using miofile As New StreamWriter(var_global.ThpTempDir & "\contprg.txt", False, System.Text.Encoding.Default)
        miofile.WriteLine(risultato)
        miofile.Close()
      End Using
      Using ed As New ThEditor.ShowEditor
        ed.ThpResDir = var_global.ThpResDir
        ed.VisualizzaEditor(var_global.ThpTempDir & "\contprg.txt", 1, New Point(0, 0), 0, 0)
      End Using
    Else
      MessageBox.Show("Nessun contorno Pregeo creato", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End If
  End Sub

  ''' <summary>
  ''' Step 1 takes the contour name, step 2 the first point, step 3 each next point or the closing
  ''' keyword, and step 4 an end point for automatic filling. The arrays are 1-based and index 0 is
  ''' never used.
  ''' </summary>
  Private Sub DisegnaContorno(ByVal StriCmd As String)
    Dim novert As Integer
    Dim PuntoImp As co3d
    Dim ValTipoSnap As Short
    Dim IdPto As Integer

    Dim doc2 As CubeDoc.CubeDocument = var_global.getActiveDocument()
    Dim lays2 As CubeDoc.CubeLayers = doc2.GetLayers()
    Dim pt2 As CubeDoc.CubePuntiTopo = doc2.GetPuntiTopo()
    Dim ctn2 As CubeDoc.CubeContorni = doc2.GetContorni

    If VarCmdS = 1 Then
      ' A blank input leaves the command in step 1, and names longer than 20 characters after
      ' trimming are rejected.
      If StriCmd.Trim <> "" Then
        If StriCmd.Trim.Length > 20 Then
          MessageBox.Show(MsgLoader.GetMsg(1944), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
          Exit Sub
        End If
        ' Pipes become underscores; the same character separates point names in StriPunti.
        StriCmd = StriCmd.Replace("|", "_")
        LocalVarString(1) = StriCmd.Trim
        VarCmdS = 2
        LblIstruz.Text = MsgLoader.GetMsg(1945)
        VarCmdOpDef = ""
      End If
    ElseIf VarCmdS = 2 Then 'primo punto contorno
      ' Only a pick that resolves to an existing point (IdPto > 0) starts the contour; otherwise
      ' the step stays 2 and the next input is tried.
      If SelezionaSingoloPuntoTopo(StriCmd, PuntoImp, ValTipoSnap, IdPto) Then
        If IdPto > 0 Then
          NumVC = 1
          ReDim VettCoord(1)
          ReDim VettPuntiCont(1)
          ReDim VettColTl(1)
          Dim pt As CubeDoc.CubePuntoTopo = pt2.PointByIndex(IdPto)
          VettCoord(1) = pt.Pos
          VettPuntiCont(1) = pt.Nome
          ' A vertex's VettColTl entry is normally written when its successor arrives; the first
          ' one is set now and the last one when the contour is closed.
          VettColTl(1) = LocalVarInteger(0)
          P1Click = pt.Pos
          ' The first point's libretto id becomes the constraint that every later vertex is
          ' checked against.
          LocalVarInteger(2) = pt.idLibretto
          VarCmdS = 3
          LblIstruz.Text = MsgLoader.GetMsg(1069)
          VarCmdOpDef = MsgLoader.GetMsg(825)
        End If
      End If
    ElseIf VarCmdS = 3 Then 'vertici successivi
      ' The text of message 825, also offered as the default option, finishes the contour.
      If StriCmd = MsgLoader.GetMsg(825) Then 'nuova linea
        If NumVC < 2 Then
          MessageBox.Show(MsgLoader.GetMsg(1946), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
          Exit Sub
        End If
        ' Types 2–6 and 11 must be closed, with at least three vertices and the last name equal to
        ' the first. For example, A,B,C,A passes with NumVC = 4, while A,B,C fails because C
        ' differs from A.
        If LocalVarInteger(1) = 2 Or LocalVarInteger(1) = 3 Or LocalVarInteger(1) = 4 Or LocalVarInteger(1) = 5 Or LocalVarInteger(1) = 6 Or LocalVarInteger(1) = 11 Then
          'Poligoni chiusi, ricontrollare che primo punto = ultimo punto
          If NumVC < 3 Then
            MessageBox.Show(MsgLoader.GetMsg(1947), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
          End If
          If VettPuntiCont(1) <> VettPuntiCont(NumVC) Then
            MessageBox.Show(MsgLoader.GetMsg(1948), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
          End If
        End If
        ' Undo record: opcode 41, the current ThpFinCAD value, and the contour count before the
        ' addition.
        novert = ctn2.GetCount
        var_global.ReindirFileUndo()
        var_global.MemUndo.Write(Convert.ToInt16(41))
        var_global.MemUndo.Write(var_global.ThpFinCAD)
        var_global.MemUndo.Write(novert)
        var_global.MemUndo.Close()
        ' Fills the last vertex's value, which no successor will ever set.
        VettColTl(NumVC) = LocalVarInteger(0)
        ' novert becomes the count after the addition and is passed to UpgradeBufferContorno.
        novert += 1
        Dim newcont As CubeDoc.Contorno = ctn2.AddNewContorno
        newcont.Nome = LocalVarString(1)
        newcont.Tipo = LocalVarInteger(1)
        newcont.Qualita = ""
        newcont.NumV = NumVC
        newcont.layer = var_global.LayerActive
        newcont.idLibretto = LocalVarInteger(2)
        ReDim newcont.vertex(NumVC)
        ReDim newcont.ColTl(NumVC)
        ' Each name is followed by '|', so four vertices give e.g. 'A|B|C|A|'; ElaboraContorno
        ' parses this format back.
        Dim temp As String = ""
        Dim nv2 As Short
        For nv2 = 1 To NumVC
          temp = temp & VettPuntiCont(nv2) & "|"
          newcont.vertex(nv2) = VettCoord(nv2)
          newcont.ColTl(nv2) = VettColTl(nv2)
        Next
        newcont.StriPunti = temp
        UpgradeBufferContorno(novert)
        AggiornaAutoGestioneProgetto()
        LblIstruz.Text = MsgLoader.GetMsg(1949)
        ' Returns to step 1 and clears the vertex arrays, so the next input is read as a new
        ' contour name.
        VarCmdS = 1
        Erase VettCoord
        Erase VettPuntiCont
        Erase VettColTl
        NumVC = 0
        temp = ""
        AspettaStringa = True
      ElseIf StriCmd = "intpti" Then
        VarCmdS = 4
        LblIstruz.Text = MsgLoader.GetMsg(1950)
        VarCmdOpDef = MsgLoader.GetMsg(1070)
      Else 'se non è "fine" o "intpti" controlla se è un punto esistente
        If SelezionaSingoloPuntoTopo(StriCmd, PuntoImp, ValTipoSnap, IdPto) Then
          If IdPto > 0 Then
            Dim apt As CubeDoc.CubePuntoTopo = pt2.PointByIndex(IdPto)
            ' Every vertex must share the libretto id of the first point.
            If apt.idLibretto <> LocalVarInteger(2) Then
              MessageBox.Show(MsgLoader.GetMsg(1951), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
              Exit Sub
            End If
            ' A point whose name equals the last vertex (case-insensitive) is ignored, so
            ' consecutive duplicates never become zero-length segments.
            If String.Compare(VettPuntiCont(NumVC), apt.Nome, True) <> 0 Then
              NumVC += 1
              ReDim Preserve VettCoord(NumVC)
              ReDim Preserve VettPuntiCont(NumVC)
              ReDim Preserve VettColTl(NumVC)
              VettCoord(NumVC) = apt.Pos
              VettPuntiCont(NumVC) = apt.Nome
              ' Sets the previous vertex's value; the new vertex's entry stays 0 until it gets a
              ' successor or the contour is finished.
              VettColTl(NumVC - 1) = LocalVarInteger(0)
              P1Click = apt.Pos
            End If
          End If
        End If
      End If
    ElseIf VarCmdS = 4 Then 'vertici successivi, interpolazione automatica
      ' The picked point marks the end of the range; InserimentoIntervalloPunti appends the points
      ' in between and puts the command back in step 3.
      If SelezionaSingoloPuntoTopo(StriCmd, PuntoImp, ValTipoSnap, IdPto) Then
        If IdPto > 0 Then
          Dim apt As CubeDoc.CubePuntoTopo = pt2.PointByIndex(IdPto)
          If apt.idLibretto <> LocalVarInteger(2) Then
            MessageBox.Show(MsgLoader.GetMsg(1951), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
          End If
          InserimentoIntervalloPunti(IdPto, apt.idLibretto)
        End If
      End If
    End If
  End Sub

  ''' <summary>
  ''' Walks forward from the last vertex name. Each pass puts the current name in LocalVarString(0),
  ''' asks NomePuntoProposto(4, ...) for the next name and reads its index from idNext. Proposed
  ''' points are appended until a name matches the picked end point idLast. An empty name or idNext
  ''' &lt;= 0 stops early and keeps what was appended.
  ''' </summary>
  Private Sub InserimentoIntervalloPunti(ByVal idLast As Integer, ByVal idLib As Short)
    Dim idNext As Integer
    Dim doc2 As CubeDoc.CubeDocument = var_global.getActiveDocument()
    Dim lays2 As CubeDoc.CubeLayers = doc2.GetLayers()
    Dim pt2 As CubeDoc.CubePuntiTopo = doc2.GetPuntiTopo()
    Dim idx As Integer = idLast
    Dim NomeNext As String = VettPuntiCont(NumVC)
    Dim apt As CubeDoc.CubePuntoTopo
    Dim npt As CubeDoc.CubePuntoTopo
    Dim aptl As CubeDoc.CubePuntoTopo
    Dim el As CubeDoc.CubePuntoTopo
    Do While True
      LocalVarString(0) = NomeNext
      NomeNext = NomePuntoProposto(4, idLib, idNext)
      apt = pt2.PointByIndex(idLast)
      ' If the names run 10, 11, 12, 13 and 13 was picked, 11 and 12 go through the ElseIf branch
      ' and 13 matches here and is added last.
      If String.Compare(NomeNext, apt.Nome, True) = 0 Then
        NumVC += 1
        ReDim Preserve VettCoord(NumVC)
        ReDim Preserve VettPuntiCont(NumVC)
        ReDim Preserve VettColTl(NumVC)
        npt = pt2.PointByIndex(idNext)
        VettCoord(NumVC) = npt.Pos
        VettPuntiCont(NumVC) = apt.Nome
        VettColTl(NumVC - 1) = LocalVarInteger(0)
        P1Click = npt.Pos
        Exit Do
      ElseIf NomeNext <> "" And idNext > 0 Then
        NumVC += 1
        ReDim Preserve VettCoord(NumVC)
        ReDim Preserve VettPuntiCont(NumVC)
        ReDim Preserve VettColTl(NumVC)
        aptl = pt2.PointByIndex(idNext)
        VettCoord(NumVC) = aptl.Pos
        VettPuntiCont(NumVC) = aptl.Nome
        VettColTl(NumVC - 1) = LocalVarInteger(0)
        idx = idNext
      Else
        el = pt2.PointByIndex(idx)
        P1Click = el.Pos
        Exit Do
      End If
    Loop
    VarCmdS = 3
    LblIstruz.Text = MsgLoader.GetMsg(1071)
    VarCmdOpDef = MsgLoader.GetMsg(825)
  End Sub

  ''' <summary>
  ''' Contours with an empty name are skipped; indices run 1-based up to GetCount.
  ''' </summary>
  Private Sub ElaboraTuttiContorni()
    Dim nc As Integer
    Dim ic As Integer
    Dim doc2 As CubeDoc.CubeDocument = var_global.getActiveDocument()
    Dim ctn2 As CubeDoc.CubeContorni = doc2.GetContorni
    nc = ctn2.GetCount
    For ic = 1 To nc
      If ctn2.ContornoByIndex(ic).Nome <> "" Then
        ElaboraContorno(ic)
      End If
    Next
  End Sub

  ''' <summary>
  ''' Rebuilds a contour's vertices from the names in StriPunti, looking each name up within the
  ''' contour's libretto. The decrement accounts for the trailing '|' after every stored name, and
  ''' the names are read from StrEstr starting at index 0. Names that no longer resolve are dropped
  ''' and the remaining vertices are compacted.
  ''' </summary>
  Private Sub ElaboraContorno(ByVal idc As Integer)
    Dim doc2 As CubeDoc.CubeDocument = var_global.getActiveDocument()
    Dim lays2 As CubeDoc.CubeLayers = doc2.GetLayers()
    Dim pt2 As CubeDoc.CubePuntiTopo = doc2.GetPuntiTopo()
    Dim ctn2 As CubeDoc.CubeContorni = doc2.GetContorni
    Dim ctn As CubeDoc.Contorno = ctn2.ContornoByIndex(idc)
    Dim novert As Short
    novert = var_global.estrai("|", ctn.StriPunti)
    novert -= 1
    Dim idp As Integer
    Dim j As Short
    Dim std As Short
    Dim std2 As String
    Dim idLib As Short

    ' With one name or none the contour is left untouched.
    If novert > 1 Then
      j = 0
      std2 = ""
      ' vertex is rebuilt from scratch while ColTl keeps its values by position, so a value can
      ' shift onto a different point when an earlier name is dropped.
      ReDim ctn.vertex(novert)
      ReDim Preserve ctn.ColTl(novert)
      For std = 1 To novert
        idp = idPuntoConNome(var_global.StrEstr(std - 1), ctn.idLibretto)
        If idp <> -1 Then
          j += 1
          Dim apt As CubeDoc.CubePuntoTopo = pt2.PointByIndex(idp)
          std2 = std2 & apt.Nome & "|"
          ctn.vertex(j) = apt.Pos
          If j = 1 Then
            idLib = apt.idLibretto
          End If
          ' A zero value takes the previous vertex's value, or 1 for the first vertex; e.g. stored
          ' 3,0,0 becomes 3,3,3.
          If ctn.ColTl(j) = 0 Then
            If j > 1 Then
              ctn.ColTl(j) = ctn.ColTl(j - 1)
            Else
              ctn.ColTl(j) = 1
            End If
          End If
        End If
      Next
      ' If fewer than two names still resolve, the old data stays but Tipo becomes 0. That
      ' excludes the contour from hit-testing and highlighting here.
      If j > 1 Then
        ctn.StriPunti = std2
        ctn.NumV = j
        ReDim Preserve ctn.ColTl(j)
        ReDim Preserve ctn.vertex(j)
        ctn.idLibretto = idLib
      Else
        ctn.Tipo = 0
      End If
    End If
    ' Releases the split buffer held in var_global so later splits start empty.
    Erase var_global.StrEstr
  End Sub

  ''' <summary>
  ''' Hit-tests contours against a square around screen point (cdsx, cdsy) with a half-side of
  ''' w_tolleransnap pixels. A segment is hit when it crosses either of the square's diagonals,
  ''' tested in real coordinates. Indices are scanned from highest to lowest and the first hit wins.
  ''' Only layers that are visible and not locked, and only contours with Tipo &gt; 0 and vertices,
  ''' are tested; otherwise 0/0 is returned.
  ''' </summary>
  Private Sub SelezionaContorno(ByVal cdsx As Single, ByVal cdsy As Single, ByRef Snap_i As Integer, ByRef Snap_Sub_i As Integer)
    Dim doc2 As CubeDoc.CubeDocument = var_global.getActiveDocument()
    Dim lays2 As CubeDoc.CubeLayers = doc2.GetLayers()
    Dim ctn2 As CubeDoc.CubeContorni = doc2.GetContorni
    Dim ux As Single
    Dim uy As Single
    Dim ux1 As Single
    Dim uy1 As Single
    Dim w_tolleransnap As Short
    Dim rxint As Double
    Dim ryint As Double
    Dim ic As Integer
    Dim iv As Integer
    Dim reg(3) As co3d

    Snap_i = 0
    Snap_Sub_i = 0

    ' The tolerance grows to 8x and then 64x dim_sa while (2·tol − 1)/FattScreen stays below 0.006
    ' and then 0.0006, and below 0.0005 selection is abandoned. Example: dim_sa = 3 and FattScreen
    ' = 2000 give 5/2000 = 0.0025, so tol becomes 24, and 47/2000 then passes both later checks.
    w_tolleransnap = dim_sa
    If (w_tolleransnap * 2 - 1) / var_global.FattScreen < 0.006 Then w_tolleransnap = dim_sa * 8
    If (w_tolleransnap * 2 - 1) / var_global.FattScreen < 0.0006 Then w_tolleransnap = dim_sa * 64
    If (w_tolleransnap * 2 - 1) / var_global.FattScreen < 0.0005 Then Snap_i = 0 : Snap_Sub_i = 0 : Exit Sub

    Dim nc As Integer = ctn2.GetCount

    ' Corners 0 and 2, and 1 and 3, are opposite, so the two tested segments are the square's
    ' diagonals.
    reg(0).x = ScreenToRealX(cdsx - w_tolleransnap)
    reg(0).y = ScreenToRealY(cdsy + w_tolleransnap)

    reg(1).x = ScreenToRealX(cdsx + w_tolleransnap)
    reg(1).y = ScreenToRealY(cdsy + w_tolleransnap)

    reg(2).x = ScreenToRealX(cdsx + w_tolleransnap)
    reg(2).y = ScreenToRealY(cdsy - w_tolleransnap)

    reg(3).x = ScreenToRealX(cdsx - w_tolleransnap)
    reg(3).y = ScreenToRealY(cdsy - w_tolleransnap)

    For ic = nc To 1 Step -1
      Dim ctm As CubeDoc.Contorno = ctn2.ContornoByIndex(ic)
      Dim lyr As CubeDoc.Types.Layer = lays2.LayerByIndex(ctm.layer)
      If lyr.visibile And Not lyr.bloccato Then
        If Not IsNothing(ctm.vertex) And ctm.Tipo > 0 Then
          For iv = 1 To ctm.NumV - 1
            ux = RealToScreenX(ctm.vertex(iv).x)
            uy = RealToScreenY(ctm.vertex(iv).y)
            ux1 = RealToScreenX(ctm.vertex(iv + 1).x)
            uy1 = RealToScreenY(ctm.vertex(iv + 1).y)
            ' Segments that OutOfScreen reports as off-screen are skipped before any intersection
            ' test.
            If (OutOfScreen(ux, uy, ux1, uy1, False) = False) Then
              ' real_intersection returns True when the segment crosses the diagonal, and
              ' rxint/ryint only receive the crossing point, which is not used here.
              If fCAD.real_intersection(ctm.vertex(iv + 1).x, ctm.vertex(iv + 1).y, ctm.vertex(iv).x, ctm.vertex(iv).y, reg(0).x, reg(0).y, reg(2).x, reg(2).y, rxint, ryint) = False Then
                If fCAD.real_intersection(ctm.vertex(iv + 1).x, ctm.vertex(iv + 1).y, ctm.vertex(iv).x, ctm.vertex(iv).y, reg(1).x, reg(1).y, reg(3).x, reg(3).y, rxint, ryint) = True Then
                  Snap_Sub_i = iv
                  Snap_i = ic
                  Exit Sub
                End If
              Else
                Snap_Sub_i = iv
                Snap_i = ic
                Exit Sub
              End If
            End If
          Next iv
        End If
      End If
    Next ic
  End Sub

  ''' <summary>
  ''' Runs the same diagonal test for the 3D view. Each vertex is offset by OrigineVista3D and
  ''' projected with From3Dto2DX/Y using the view angles, and the tolerance square uses the 3D
  ''' screen conversions and FattScreen3D.
  ''' </summary>
  Private Sub SelezionaContorno3D(ByVal cdsx As Single, ByVal cdsy As Single, ByRef Snap_i As Integer, ByRef Snap_Sub_i As Integer)

    Dim doc2 As CubeDoc.CubeDocument = var_global.getActiveDocument()
    Dim lays2 As CubeDoc.CubeLayers = doc2.GetLayers()
    Dim ctn2 As CubeDoc.CubeContorni = doc2.GetContorni
    Dim ux As Single
    Dim uy As Single
    Dim ux1 As Single
    Dim uy1 As Single
    Dim w_tolleransnap As Short
    Dim rxint As Double
    Dim ryint As Double
    Dim ic As Integer
    Dim iv As Integer
    Dim reg(3) As co3d

    ' The angles are in gon, where 200 equals π radians; e.g. AngOriz = 100 gives TRX = 1 and TRY
    ' = 0.
    Dim TRX As Double = Math.Sin(AngOriz * Math.PI / 200)
    Dim [TRY] As Double = Math.Cos(AngOriz * Math.PI / 200)
    Dim TRX1 As Double = Math.Sin(AngVert * Math.PI / 200)
    Dim TRY1 As Double = Math.Cos(AngVert * Math.PI / 200)

    Snap_i = 0
    Snap_Sub_i = 0

    w_tolleransnap = dim_sa
    If (w_tolleransnap * 2 - 1) / FattScreen3D < 0.006 Then w_tolleransnap = dim_sa * 8
    If (w_tolleransnap * 2 - 1) / FattScreen3D < 0.0006 Then w_tolleransnap = dim_sa * 64
    If (w_tolleransnap * 2 - 1) / FattScreen3D < 0.0005 Then Snap_i = 0 : Snap_Sub_i = 0 : Exit Sub

    Dim nc As Integer = ctn2.GetCount

    reg(0).x = ScreenToRealX3D(cdsx - w_tolleransnap)
    reg(0).y = ScreenToRealY3D(cdsy + w_tolleransnap)

    reg(1).x = ScreenToRealX3D(cdsx + w_tolleransnap)
    reg(1).y = ScreenToRealY3D(cdsy + w_tolleransnap)

    reg(2).x = ScreenToRealX3D(cdsx + w_tolleransnap)
    reg(2).y = ScreenToRealY3D(cdsy - w_tolleransnap)

    reg(3).x = ScreenToRealX3D(cdsx - w_tolleransnap)
    reg(3).y = ScreenToRealY3D(cdsy - w_tolleransnap)

    For ic = nc To 1 Step -1
      Dim ctm As CubeDoc.Contorno = ctn2.ContornoByIndex(ic)
      Dim lyr As CubeDoc.Types.Layer = lays2.LayerByIndex(ctm.layer)
      If lyr.visibile And Not lyr.bloccato Then
        If Not IsNothing(ctm.vertex) And ctm.Tipo > 0 Then
          For iv = 1 To ctm.NumV - 1
            ux = RealToScreenX3D(From3Dto2DX(DistPtoVis, TRX, TRX1, [TRY], TRY1, ctm.vertex(iv).x - OrigineVista3D.x, ctm.vertex(iv).y - OrigineVista3D.y, ctm.vertex(iv).z - OrigineVista3D.z))
            uy = RealToScreenY3D(From3Dto2DY(DistPtoVis, TRX, TRX1, [TRY], TRY1, ctm.vertex(iv).x - OrigineVista3D.x, ctm.vertex(iv).y - OrigineVista3D.y, ctm.vertex(iv).z - OrigineVista3D.z))
            ux1 = RealToScreenX3D(From3Dto2DX(DistPtoVis, TRX, TRX1, [TRY], TRY1, ctm.vertex(iv + 1).x - OrigineVista3D.x, ctm.vertex(iv + 1).y - OrigineVista3D.y, ctm.vertex(iv + 1).z - OrigineVista3D.z))
            uy1 = RealToScreenY3D(From3Dto2DY(DistPtoVis, TRX, TRX1, [TRY], TRY1, ctm.vertex(iv + 1).x - OrigineVista3D.x, ctm.vertex(iv + 1).y - OrigineVista3D.y, ctm.vertex(iv + 1).z - OrigineVista3D.z))
            If (OutOfScreen3D(ux, uy, ux1, uy1, False) = False) Then
              ' The intersection runs on projected 2D coordinates, recomputed here instead of
              ' derived back from the screen values above.
              If fCAD.real_intersection(From3Dto2DX(DistPtoVis, TRX, TRX1, [TRY], TRY1, ctm.vertex(iv).x - OrigineVista3D.x, ctm.vertex(iv).y - OrigineVista3D.y, ctm.vertex(iv).z - OrigineVista3D.z), From3Dto2DY(DistPtoVis, TRX, TRX1, [TRY], TRY1, ctm.vertex(iv).x - OrigineVista3D.x, ctm.vertex(iv).y - OrigineVista3D.y, ctm.vertex(iv).z - OrigineVista3D.z), _
                                  From3Dto2DX(DistPtoVis, TRX, TRX1, [TRY], TRY1, ctm.vertex(iv + 1).x - OrigineVista3D.x, ctm.vertex(iv + 1).y - OrigineVista3D.y, ctm.vertex(iv + 1).z - OrigineVista3D.z), From3Dto2DY(DistPtoVis, TRX, TRX1, [TRY], TRY1, ctm.vertex(iv + 1).x - OrigineVista3D.x, ctm.vertex(iv + 1).y - OrigineVista3D.y, ctm.vertex(iv + 1).z - OrigineVista3D.z), _
                                  reg(0).x, reg(0).y, reg(2).x, reg(2).y, rxint, ryint) = False Then
                If fCAD.real_intersection(From3Dto2DX(DistPtoVis, TRX, TRX1, [TRY], TRY1, ctm.vertex(iv).x - OrigineVista3D.x, ctm.vertex(iv).y - OrigineVista3D.y, ctm.vertex(iv).z - OrigineVista3D.z), From3Dto2DY(DistPtoVis, TRX, TRX1, [TRY], TRY1, ctm.vertex(iv).x - OrigineVista3D.x, ctm.vertex(iv).y - OrigineVista3D.y, ctm.vertex(iv).z - OrigineVista3D.z), _
                                  From3Dto2DX(DistPtoVis, TRX, TRX1, [TRY], TRY1, ctm.vertex(iv + 1).x - OrigineVista3D.x, ctm.vertex(iv + 1).y - OrigineVista3D.y, ctm.vertex(iv + 1).z - OrigineVista3D.z), From3Dto2DY(DistPtoVis, TRX, TRX1, [TRY], TRY1, ctm.vertex(iv + 1).x - OrigineVista3D.x, ctm.vertex(iv + 1).y - OrigineVista3D.y, ctm.vertex(iv + 1).z - OrigineVista3D.z), _
                                  reg(1).x, reg(1).y, reg(3).x, reg(3).y, rxint, ryint) = True Then
                  Snap_Sub_i = iv
                  Snap_i = ic
                  Exit Sub
                End If
              Else
                Snap_Sub_i = iv
                Snap_i = ic
                Exit Sub
              End If
            End If
          Next iv
        End If
      End If
    Next ic
  End Sub

  ''' <summary>
  ''' LayoutFin chooses the buffers: plan for 1, 4, 5, 6, 7 and 3D for 3, 4, 5, 8, 9; 2 and any
  ''' other value draw nothing.
  ''' </summary>
  Private Sub EvidenziaContorno(ByVal Snap_i As Integer)

    Select Case LayoutFin
      Case 1
        EvidenziaContorno2D(Snap_i, BufferGraphicPianta)
      Case 3
        EvidenziaContorno3D(Snap_i, BufferGraphic3D)
      Case 4, 5
        EvidenziaContorno2D(Snap_i, BufferGraphicPianta)
        EvidenziaContorno3D(Snap_i, BufferGraphic3D)
      Case 6, 7
        EvidenziaContorno2D(Snap_i, BufferGraphicPianta)
      Case 2
      Case 8, 9
        EvidenziaContorno3D(Snap_i, BufferGraphic3D)
    End Select
  End Sub

  ''' <summary>
  ''' Draws the vertices as one polyline with a 3-pixel dotted pen in the plan background color.
  ''' Closed types already repeat the first point at the end, so they appear closed. Nothing is
  ''' drawn for Tipo 0 or missing vertices.
  ''' </summary>
  Private Sub EvidenziaContorno2D(ByVal Snap_i As Integer, ByVal BufferGr As Graphics)
    'tratta i dati in coordinate schermo
    Dim doc2 As CubeDoc.CubeDocument = var_global.getActiveDocument()
    Dim ctn2 As CubeDoc.CubeContorni = doc2.GetContorni

    Dim ctn As CubeDoc.Contorno = ctn2.ContornoByIndex(Snap_i)

    Dim ic As Integer
    Dim penna As New Drawing.Pen(PicCADPianta.BackColor)
    penna.Width = 3
    penna.DashStyle = Drawing2D.DashStyle.Dot
    If ctn.Tipo > 0 And Not IsNothing(ctn.vertex) Then
      ' vp is 0-based with NumV slots, holding vertex(1) to vertex(NumV).
      Dim vp(ctn.NumV - 1) As Point
      For ic = 1 To ctn.NumV
        vp(ic - 1).X = RealToScreenX(ctn.vertex(ic).x)
        vp(ic - 1).Y = RealToScreenY(ctn.vertex(ic).y)
      Next
      BufferGr.DrawLines(penna, vp)
    End If
    penna.Dispose()
  End Sub

  ''' <summary>
  ''' Returns False only when EstraiCoordinate cannot read the input; otherwise True, even with no
  ''' hit, so callers must test Snap_i &gt; 0. For view value 2 no test runs and the ByRef indices
  ''' keep whatever the caller passed.
  ''' </summary>
  Private Function SelezionaSingoloContorno(ByVal StriCmd As String, ByRef ValTipoSnap As Short, ByRef Snap_i As Integer, ByRef Snap_Sub_i As Integer, ByRef CoordImp As co3d) As Boolean
    Dim xvm As Single
    Dim yvm As Single

    If Not EstraiCoordinate(StriCmd, CoordImp, ValTipoSnap, 0, "") Then
      Return False
    End If
    If var_global.ThpFinCAD = CAD_PIANTA Then
      xvm = RealToScreenX(CoordImp.x)
      yvm = RealToScreenY(CoordImp.y)
      SelezionaContorno(xvm, yvm, Snap_i, Snap_Sub_i)
    ElseIf var_global.ThpFinCAD = 2 Then
    ElseIf var_global.ThpFinCAD = CAD_3D Then
      ' Only the view-origin offset is applied before the 3D screen conversion.
      xvm = RealToScreenX3D(CoordImp.x - OrigineVista3D.x)
      yvm = RealToScreenY3D(CoordImp.y - OrigineVista3D.y)
      SelezionaContorno3D(xvm, yvm, Snap_i, Snap_Sub_i)
    End If
    Return True
  End Function

End Class
