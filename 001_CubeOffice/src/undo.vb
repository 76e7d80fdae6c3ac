' Reverts the most recent recorded edit of the active document using a stack of binary records in
' the temp folder, where thundo1.tmp is the newest and higher-numbered files are older.
' annulla_azione reads the leading Int16 action code of thundo1.tmp through the shared ReadUndo
' field and dispatches to one undo_ handler, which reads the rest of the record in the order the
' writer stored it. It then closes the reader and calls OldUndoFile to shift the stack down by one
' slot. A second pass peeks at the code of the next record, so that certain actions also pull back
' a companion record. Typical handlers cut a collection back to a saved size or write saved values
' over existing elements, and many end with a call to rito.ExternalCommand.
Imports System
Imports System.IO
Imports System.Windows.Forms
Imports System.Threading.Thread
Imports System.Environment
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Drawing
Imports CubeDoc

''' <summary>
''' All handlers share one BinaryReader. annulla_azione opens it, each handler advances it field by
''' field, and annulla_azione closes it. A handler, and any handler it calls, must therefore read
''' exactly the fields of its record in the writer's order, or every read after the first mismatch
''' lands on the wrong bytes.
''' </summary>
Public Class undo
    ''' <summary>
    ''' Reopened on thundo1.tmp for every record that is read. It is Nothing until the first open,
    ''' which is why each close is guarded with IsNot Nothing.
    ''' </summary>
    Dim ReadUndo As BinaryReader
    ''' <summary>
    ''' Returns the action code at the head of the newest record without applying or removing it. It
    ''' returns 0 when thundo1.tmp is absent, and also when opening or reading fails, after showing
    ''' the error to the user.
    ''' </summary>
    Function LastCodeUndo() As Short
        MemUndo.Close()
        Try
            If File.Exists(ThpTempDir & "\thundo1.tmp") Then
                ' File.Open with only a FileMode opens for read/write with no sharing, so a file
                ' still held open by another stream makes this throw and lands in the Catch below.
                ReadUndo = New BinaryReader(File.Open(ThpTempDir & "\thundo1.tmp", FileMode.Open))
                LastCodeUndo = ReadUndo.ReadInt16
            Else
                LastCodeUndo = 0
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & " ; " & GetMsg(2454), GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            LastCodeUndo = 0
        End Try
        ' The reader is closed even on the error path, so the file is not left locked for the next
        ' open in annulla_azione.
        If ReadUndo IsNot Nothing Then
            ReadUndo.Close()
            ReadUndo.Dispose()
        End If
    End Function
    ''' <summary>
    ''' Undoes the newest record and then any companion records tied to it. The order is: read the
    ''' code, run the handler, close the reader, pop the stack with OldUndoFile, then peek at the
    ''' new head. A code that matches no Case runs no handler, but its record is still dropped by
    ''' OldUndoFile below.
    ''' </summary>
    Public Sub annulla_azione()

        MemUndo.Close()

        ' idcodeundo is the code of the record being undone. idcodeundo2 is the code of the record
        ' that becomes the head after the pop, and it is used only by the second Select.
        Dim idcodeundo, idcodeundo2 As Short
        Try
            If File.Exists(ThpTempDir & "\thundo1.tmp") Then
                ReadUndo = New BinaryReader(File.Open(ThpTempDir & "\thundo1.tmp", FileMode.Open))
                idcodeundo = ReadUndo.ReadInt16
            Else
                idcodeundo = 0
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & " ; " & GetMsg(2454), GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            idcodeundo = 0
        End Try

        ' Codes that share a Case share one handler, so their records must have the same layout
        ' after the code, beginning with the Int16 action value that most handlers test.
        Select Case idcodeundo
            Case 0
                ' A zero code comes from a missing thundo1.tmp or a failed read, and only a
                ' message is shown. Execution still reaches OldUndoFile below.
                MessageBox.Show(GetMsg(1311), GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Case 1, 4, 8, 38, 40, 47, 52, 58, 104, 129, 137, 163, 177
                '1=azione zoom
                '4=azione sposta
                '8=azione ruota
                '38=azione ridiseg
                '40=ricalcola attributi caditoie
                '47=disegna simbolo
                '52=movimento disegno non georef
                '58=modifica geometria disegno
                '104=ricrea solidi
                '129=trasf lin proj
                '137=spezzabis
                '163=statmec
                '177=modifica geom fog.
                undo_disegnoCAD()
            Case 11
                'azione spezza cad
                undo_spezzaCAD()
            Case 12
                'azione inserisci raster
                undo_inserRaster()
            Case 13, 14, 15, 22, 49, 53, 116, 117, 118, 138, 139, 180
                'articoli 13=modifica oggetti
                '14=scala raster
                '15=ruota raster
                '22=taglia raster
                '49=massimizza raster
                '53=esegui copig
                '116=applica prosp
                '117=applica offset
                '118=misura immagine
                '138=preteBIS
                '139=raw to png
                '180=duplica rimuovi parti sov.
                undo_modificaRaster()
            ' These codes all restore CAD entities through undo_modifica_prop: a count, then for
            ' each entity its index and full field set.
            Case 2, 3, 5, 7, 9, 10, 16, 17, 19, 24, 25, 26, 27, 37, 48, 51, 55, 97, 102, 103, 109, 110, 122, 124, 142, 162
                'codici 2=interpolazione
                '3=congiungi
                '5=modifica attributi punti su img
                '7=modifica cad (piante)
                '9=taglia cad (piante)
                '10=modificaCADemb(piante)
                '16=modifica punti su img
                '17=disegna punto su immagine
                '19=inserisci caditoie su XD
                '24=sovrapponi CE con XD
                '25=copia layout
                '26=sovrapponi XD piano con immag con globGPS
                '27=propaga XD
                '37=canc vertici
                '48=fondi
                '51=tag traccia
                '55=stocRap
                '97=inserisr su img
                '102=canc disegni
                '103=taglia lin su orto
                '109=canc elem su img
                '110=ricrea 3D
                '122=modifica simbolo
                '124=inter CAD 123
                '142=cancella parti piano
                '162=tagliapiantampat
                undo_modifica_prop()
            Case 18
                'cod 18 spost layer
                undo_layer_da_entita()
            Case 20, 23
                'codici 20, 23=isola layer
                undo_isola_layer()
            Case 21
                'codice 21 elimina layer
                undo_elimina_layer()
            Case 6, 36, 57, 106, 136
                'codici 6=copia CAD
                '36=applica colore
                '57=incolla su img
                '106=importa shape
                undo_incolla_appunti()
            Case 28
                'codice 28=ordine disegni
                undo_ordinedis()
            Case 29
                'codice 29=raccorda CAD
                undo_raccordaCAD()
            Case 30, 50, 131, 140
                'codici 30, 50=inserisci punto topografico
                '131=inserisci punto disegno
                '140=aggiungi vert. punti img
                undo_PuntoTopo()
            ' These codes all restore topographic points through undo_modificaPuntoTopo, which
            ' also propagates any restored name change to contours and image files.
            Case 31, 32, 33, 34, 35, 54, 56, 83, 84, 85, 86, 87, 88, 89, 90, 91, 96, 98, 105, 108, 120, 121, 130, 132, 134, 173
                'codici 31=modifica geometria punti
                '32=modifica attributi punti
                '33=modificaVertPto
                '34=sposta punto
                '35=muovi colore
                '54=shift szero
                '56=avvicina punto
                '83=conf p1p
                '84=conf p1
                '85=conf 1 anc
                '86=conf 2 anc
                '87=conf 1 norm
                '88=conf 2 anc per coord
                '89=conf 1 norm per coord
                '90=conf 3 anc
                '91=trova errori traversale
                '96=aggiorna immagine
                '98=elimina proposta szero saldata
                '105=cancella err. trasf
                '108=ripristina proposta per staz.
                '120=apre zdo
                '121=punti da foto
                '130=ripropone misura cele
                '132=modifica quota punto
                '134=conf 2p1r
                '173=elaba matrice
                undo_modificaPuntoTopo()
            Case 46
                'codice 46 = importa file edm
                undo_importaFileEDM()
            Case 41, 99
                'codice 41 = disegna contorno
                undo_DisegnaContorno()
            Case 42, 43, 44, 45
                '43 = modifica contorno
                undo_ModificaContorno()
            Case 60, 141
                'cod 60 = nuova stazione cele.
                '141=inser. punto conf
                undo_nuova_stazione_cele()
            Case 61
                'cod 61 = cancella staz cele.
                undo_cancella_staz_cele()
            Case 62
                'cod 62 = misurazione cele.
                undo_misura_cele()
            Case 63, 69
                'cod 63 e 69= modifica misure cele
                undo_modifica_mis_staz_cele()
            Case 64
                'cod 64 = nuovo selvabex.
                undo_nuovo_selvabex()

            Case 65
                'cod 65 = cancella selvabex.
                undo_cancella_selvabex()
            Case 66
                'cod 66 = misurazione selvabex.
                undo_misura_selvabex()
            Case 67, 70
                'cod 67e70 = modifica misure selvabex.
                undo_modifica_misure_selvabex()

            Case 68
                'cod 68 = elaborazione libretto.
                undo_elaborazione_libretto()
            Case 71
                'cod 71 = misurazione Xyz
                undo_misura_xyz()
            Case 72
                'cod 72 = modifica misure XYZ
                undo_modifica_misure_xyz()
            Case 73
                'cod 73= misuraz. livell.
                undo_misura_livell()
            Case 74
                'cod 74 modifica misure livell.
                undo_modifica_misure_livell()
            Case 75
                'cod 75 nuova stazione gps
                undo_nuova_stazione_gps()
            Case 76
                'cod 76 cancella stazione gps
                undo_cancella_staz_gps()

            Case 77
                'cod 77 misurazione GPS
                undo_misura_gps()
            Case 78, 79
                'cod 78 e 79 modifica misure staz gps
                undo_modifica_mis_staz_gps()
            Case 80
                'cod 80 misuraz. lat long.
                undo_misura_latlong()
            Case 81
                'cod81 modifica misure lat long.
                undo_modifica_misure_latlong()
            Case 82, 107, 113, 125, 127
                'cod 82 modifica libretto misure totale.
                undo_modifica_libretto_tot()
            Case 93, 174
                'cod 93 elimina libretto.
                undo_elim_libretto()
            Case 94
                'cod 94 misurazione inquadramento.
                undo_misura_inquadramento()
            Case 95
                'cod 95 modifica misure inquadramento.
                undo_modifica_inquadramenti()
            Case 100
                'codice 100 = importa lib Pregeo
                undo_importa_lib_pregeo()
            Case 101
                'codice 101 = definisci poligonali.
                undo_defin_polig()
            Case 111
                'codice 111 = undo_nuova_nuvola
                undo_nuova_nuvola()
            Case 112
                'codice 112 = undo_nuovo_dem
                undo_nuovo_dem()
            Case 114
                'codice 114 = undo_elab_code_pto
                undo_elab_code_pto()
            Case 115
                'codice 115 = undo_ordine_raster
                undo_ordine_raster()

            Case 119
                'codice 119 = undo_proposta_agg.
                undo_proposta_agg()
            Case 123
                'codice 123 = undo_canc_inter_selvabex.
                undo_cancella_inter_selvabex()
            Case 128
                'codice 128 = undo_nuovo_layer
                undo_nuovo_layer()
            Case 135
                'codice 135 = undo_spezza_contorno.
                undo_spezza_contorno()
            Case 143, 151, 153, 155, 170
                'codice 143 e 151 = undo_progettoSez.
                undo_progettoSez()
            ' Every code here restores section entities from EntProgSez through the same record
            ' layout in undo_modifica_sez.
            Case 144, 145, 149, 150, 152, 154, 156, 157, 158, 160, 161, 164, 165, 166, 167, 168, 169, 171, 172
                'codice 144, 145, 149, 150, 152, 154 e 156 = undo_modifica_sez.
                undo_modifica_sez()
            Case 146
                undo_nuovo_progetto_sez()
            Case 147
                undo_elimina_progettosez()
            Case 148
                undo_incolla_appunti_sez()
            Case 159
                undo_spezzaSez()

        End Select

        ' The reader must be closed before OldUndoFile runs, because the file was opened without
        ' sharing and File.Delete on it would otherwise fail.
        If ReadUndo IsNot Nothing Then ReadUndo.Close()
        OldUndoFile()
        ' Only the code of the new head record is read here. Its payload stays unread until the
        ' second Select decides whether it belongs to the action just undone.
        Try
            If File.Exists(ThpTempDir & "\thundo1.tmp") Then
                ReadUndo = New BinaryReader(File.Open(ThpTempDir & "\thundo1.tmp", FileMode.Open))
                idcodeundo2 = ReadUndo.ReadInt16
            Else
                idcodeundo = 0
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & " ; " & GetMsg(2454) & " (2)", GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            idcodeundo2 = 0
        End Try

        ' The second Select is keyed on the first code, and each Case acts only when the peeked
        ' code is the expected companion. For example, undoing code 31 with code 82 as the next
        ' record also runs undo_modifica_libretto_tot on that record. With any other next code the
        ' record is left in place for a later undo.
        Select Case idcodeundo

            Case 31, 34, 35, 83, 84, 85, 86, 87, 89, 90, 91, 134

                If idcodeundo2 = 82 Then
                    ' The handler continues reading from ReadUndo, which is already past the
                    ' companion's code. It therefore sees the payload exactly as annulla_azione's
                    ' first dispatch would.
                    undo_modifica_libretto_tot()
                    ' Close before pop, for the same locking reason as after the first Select.
                    ReadUndo.Close()
                    OldUndoFile()
                End If

            Case 93

                If idcodeundo2 = 92 Then
                    undo_modificaPuntoTopo()
                    ReadUndo.Close()
                    OldUndoFile()
                End If

            Case 173

                If idcodeundo2 = 57 Then
                    undo_incolla_appunti()
                    ReadUndo.Close()
                    OldUndoFile()
                End If

            Case 174

                ' Code 174 can be paired with up to two companions in sequence: 175, undone as
                ' point changes, and then 176, undone as contour changes. The second peek happens
                ' only after the first companion has been popped.
                If idcodeundo2 = 175 Then
                    undo_modificaPuntoTopo()
                    ReadUndo.Close()
                    OldUndoFile()
                    ' After the pop a new head may exist, so the reader is reopened to peek at its
                    ' code for the second companion.
                    Try
                        If File.Exists(ThpTempDir & "\thundo1.tmp") Then
                            ReadUndo = New BinaryReader(File.Open(ThpTempDir & "\thundo1.tmp", FileMode.Open))
                            idcodeundo2 = ReadUndo.ReadInt16
                        Else
                            idcodeundo = 0
                        End If
                    Catch ex As Exception
                        MessageBox.Show(ex.Message & " ; " & GetMsg(2454) & " (2)", GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        idcodeundo2 = 0
                    End Try
                    If idcodeundo2 = 176 Then
                        undo_ModificaContorno()
                        ReadUndo.Close()
                        OldUndoFile()
                    End If
                    ' ExternalCommand(6, 0) runs whenever the 175 companion was found, whether or
                    ' not 176 followed.
                    rito.ExternalCommand(6, 0)
                End If

            Case 177

                If idcodeundo2 = 110 Then
                    undo_modifica_prop()
                    ReadUndo.Close()
                    OldUndoFile()
                End If

            Case 180
                ' Code 180 mirrors the 174 chain with companions 179 and 178, and then also puts
                ' back two data files from backup copies kept in the temp folder.
                If idcodeundo2 = 179 Then
                    undo_modificaPuntoTopo()
                    ReadUndo.Close()
                    OldUndoFile()
                    Try
                        If File.Exists(ThpTempDir & "\thundo1.tmp") Then
                            ReadUndo = New BinaryReader(File.Open(ThpTempDir & "\thundo1.tmp", FileMode.Open))
                            idcodeundo2 = ReadUndo.ReadInt16
                        Else
                            idcodeundo = 0
                        End If
                    Catch ex As Exception
                        MessageBox.Show(ex.Message & " ; " & GetMsg(2454) & " (2)", GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        idcodeundo2 = 0
                    End Try
                    If idcodeundo2 = 178 Then
                        undo_ModificaContorno()
                        ReadUndo.Close()
                        OldUndoFile()
                    End If
                    ' Each backup is copied over its live file and then removed, so a second undo
                    ' finds no backup and leaves the live file alone.
                    If FileReady(ThpTempDir & "\dittaold.tmp") Then
                        If FileReady(ThpTempDir & "\dittaedm.tdl") Then
                            ' The live file is deleted first because File.Copy without the
                            ' overwrite flag throws when the destination already exists.
                            File.Delete(ThpTempDir & "\dittaedm.tdl")
                        End If
                        File.Copy(ThpTempDir & "\dittaold.tmp", ThpTempDir & "\dittaedm.tdl")
                        If FileReady(ThpTempDir & "\dittaold.tmp") Then
                            File.Delete(ThpTempDir & "\dittaold.tmp")
                        End If
                    End If
                    If FileReady(ThpTempDir & "\empold.tmp") Then
                        If FileReady(ThpTempDir & "\fileemp.tdl") Then
                            File.Delete(ThpTempDir & "\fileemp.tdl")
                        End If
                        File.Copy(ThpTempDir & "\empold.tmp", ThpTempDir & "\fileemp.tdl")
                        If FileReady(ThpTempDir & "\empold.tmp") Then
                            File.Delete(ThpTempDir & "\empold.tmp")
                        End If
                    End If
                    rito.ExternalCommand(5, 0)
                End If

        End Select


        ' This disposes a reader left open after a peek whose code matched nothing. That record
        ' was only peeked and never popped, so it stays at slot 1 intact.
        If ReadUndo IsNot Nothing Then ReadUndo.Dispose()

    End Sub
    ''' <summary>
    ''' Pops the undo stack. Slot 1 is deleted and each slot 2..NumUndo is renamed one number lower.
    ''' For example, with NumUndo = 3 and all three files present, thundo1 is removed, thundo2
    ''' becomes thundo1 and thundo3 becomes thundo2. A missing slot is skipped, so with only thundo3
    ''' present it becomes thundo2 and slot 1 stays empty.
    ''' </summary>
    Private Sub OldUndoFile()
        Dim i As Short
        If File.Exists(ThpTempDir & "\thundo1.tmp") Then
            File.Delete(ThpTempDir & "\thundo1.tmp")
        End If
        ' NumUndo from application settings bounds the stack. With a value below 2 the loop does
        ' not run and only slot 1 is deleted.
        For i = 2 To My.Settings.NumUndo
            If File.Exists(ThpTempDir & "\thundo" & i.ToString.Trim & ".tmp") Then
                ' The lower slot is deleted first because File.Move throws IOException when the
                ' destination exists. In this loop a lower slot is only removed when a higher one is there to
                ' replace it.
                If File.Exists(ThpTempDir & "\thundo" & (i - 1).ToString.Trim & ".tmp") Then
                    File.Delete(ThpTempDir & "\thundo" & (i - 1).ToString.Trim & ".tmp")
                End If
                File.Move(ThpTempDir & "\thundo" & i.ToString.Trim & ".tmp", ThpTempDir & "\thundo" & (i - 1).ToString.Trim & ".tmp")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Undoes a point-code processing step in two parts. First the CAD entities created by the step
    ''' are removed through a saved index. Then a list of points is rewritten with their saved
    ''' attributes, and a restored name is carried into contour point strings and image file names.
    ''' </summary>
    Private Sub undo_elab_code_pto()
        Dim i As Integer
        Dim idc, j, k As Integer
        Dim UndoAction As Short
        Dim OldName As String
        Dim Newrec As String

        Dim Doc As CubeDocument = getActiveDocument()
        Doc.GetLayers()
        Dim Punti As CubePuntiTopo = Doc.GetPuntiTopo()
        Dim Contorni As CubeContorni = Doc.GetContorni()
        Dim EntDis As CubeEntDisPianta = Doc.GetEntDisPianta()

        UndoAction = ReadUndo.ReadInt16
        ' Action values other than 1, 3 and 4 leave the document as it is, and only the
        ' ExternalCommand at the end runs.
        If UndoAction = 1 Or UndoAction = 3 Or UndoAction = 4 Then
            ' The first Int32 is the CAD entity index passed to DeleteAllPointsAfterIndex. The
            ' second Int32 is the number of point records that follow.
            idc = ReadUndo.ReadInt32
            EntDis.DeleteAllPointsAfterIndex(idc)
            idc = ReadUndo.ReadInt32
            For i = 1 To idc
                'find point attrib
                j = ReadUndo.ReadInt32
                Dim Pto As CubeDoc.CubePuntoTopo = Punti.PointByIndex(j)
                With Pto
                    ' The current name is kept before it is overwritten, so that a restored rename
                    ' can be detected and propagated below.
                    OldName = .Nome

                    .Nome = ReadUndo.ReadString
                    .Tipo = ReadUndo.ReadInt32
                    ' Each coordinate is read in x, y, z order, and a new co3d is built from it
                    ' and the other two current components. After the three lines Pos holds all
                    ' three stored values.
                    .Pos = New CubeDoc.Types.co3d(ReadUndo.ReadDouble, .Pos.y, .Pos.z)
                    .Pos = New CubeDoc.Types.co3d(.Pos.x, ReadUndo.ReadDouble, .Pos.z)
                    .Pos = New CubeDoc.Types.co3d(.Pos.x, .Pos.y, ReadUndo.ReadDouble)
                    .OffsetX = ReadUndo.ReadSingle
                    .OffsetY = ReadUndo.ReadSingle
                    .Descrizione = ReadUndo.ReadString
                    .Code = ReadUndo.ReadString
                    .Simbolo = ReadUndo.ReadInt16
                    .ColoreSimb = ReadUndo.ReadInt16
                    .ColoreTxt = ReadUndo.ReadInt16
                    .DimSimb = ReadUndo.ReadSingle
                    .RotSimb = ReadUndo.ReadSingle
                    .HFont = ReadUndo.ReadSingle
                    .NomeFont = ReadUndo.ReadString
                    .Layer = ReadUndo.ReadInt16
                    .idLibretto = ReadUndo.ReadInt16
                    .Risorsa = ReadUndo.ReadString
                    .sqmX = ReadUndo.ReadSingle
                    .sqmY = ReadUndo.ReadSingle
                    .sqmZ = ReadUndo.ReadSingle
                    .Etichetta = ReadUndo.ReadString
                    ' String.Compare with ignoreCase False makes a change in letter case alone
                    ' count as a rename.
                    If String.Compare(OldName, .Nome, False) <> 0 Then
                        For k = 1 To Contorni.GetCount()
                            With Contorni.ContornoByIndex(k)
                                If .Nome <> "" Then
                                    ' Only named contours that belong to the same libretto as the
                                    ' point have their point string rewritten.
                                    If .idLibretto = Pto.idLibretto Then
                                        CambiaNomePuntoContorno(k, OldName, Pto.Nome)
                                    End If
                                End If
                            End With
                        Next
                    End If
                    ' The image rename is tried for every point with a resource, not only for
                    ' renamed ones. Risorsa is updated only when CambiaNomePuntoSuImmagini reports
                    ' a moved file through Newrec.
                    If .Risorsa <> "" Then
                        Newrec = ""
                        CambiaNomePuntoSuImmagini(.idLibretto, OldName, .Nome, Newrec)
                        If Newrec <> "" Then .Risorsa = Newrec
                    End If
                End With
            Next

        End If

        rito.ExternalCommand(4, 0)

    End Sub

    ''' <summary>
    ''' Removes the layers added by a new-layer action by passing the saved layer index to
    ''' DeleteAllLayersAfterIndex. Action values 1 to 4 apply, and any other value skips both the
    ''' cut and the ExternalCommand.
    ''' </summary>
    Private Sub undo_nuovo_layer()
        With getActiveDocument().GetLayers()
            Dim idLayerAll, UndoAction As Short
            UndoAction = ReadUndo.ReadInt16
            If UndoAction = 1 Or UndoAction = 2 Or UndoAction = 3 Or UndoAction = 4 Then
                idLayerAll = ReadUndo.ReadInt16

                .DeleteAllLayersAfterIndex(idLayerAll)

                ' The active layer falls back to 1 when it was among the removed layers.
                If LayerActive > idLayerAll Then
                    LayerActive = 1
                End If

                rito.ExternalCommand(2, 0)
            End If
        End With

    End Sub

    ''' <summary>
    ''' Undoes an applied proposal by reading three Int32 indices in fixed order (points, contours,
    ''' layers) and passing each to the matching Delete...AfterIndex method.
    ''' </summary>
    Private Sub undo_proposta_agg()
        Dim Doc As CubeDocument = getActiveDocument()
        Dim Layers As CubeLayers = Doc.GetLayers()
        Dim Punti As CubePuntiTopo = Doc.GetPuntiTopo()
        Dim Contorni As CubeContorni = Doc.GetContorni()
        Dim arrivepto, arrivecont, arriveLayer As Integer

        arrivepto = ReadUndo.ReadInt32
        Punti.DeleteAllPointsAfterIndex(arrivepto)
        arrivecont = ReadUndo.ReadInt32
        Contorni.DeleteAllContorniAfterIndex(arrivecont)
        arriveLayer = ReadUndo.ReadInt32

        Layers.DeleteAllLayersAfterIndex(arriveLayer)
        ' Here the active layer is clamped to the saved index rather than reset to 1. For example,
        ' arriveLayer = 5 and LayerActive = 7 gives LayerActive = 5, while LayerActive = 3 is
        ' kept.
        If LayerActive > arriveLayer Then
            LayerActive = arriveLayer
        End If

        rito.ExternalCommand(2, 0)
        rito.ExternalCommand(5, 0)
    End Sub
    ''' <summary>
    ''' Undoes a raster reorder by swapping the same two image indices again. A single swap is its
    ''' own inverse, so no other state is needed.
    ''' </summary>
    Private Sub undo_ordine_raster()
        Dim IndexImg1, IndexImg2 As Short

        With getActiveDocument().GetEntRaster()
            IndexImg1 = ReadUndo.ReadInt16
            IndexImg2 = ReadUndo.ReadInt16
            .SwapImageOrder(IndexImg1, IndexImg2)

        End With
        rito.ExternalCommand(7, 0)

    End Sub
    ''' <summary>
    ''' Removes DEMs added by an action. ReDim Preserve keeps elements 0..PrevNumDem and drops the
    ''' rest. For example, with four DEMs at 1..4 and PrevNumDem = 3, the fourth is discarded.
    ''' </summary>
    Private Sub undo_nuovo_dem()
        Dim UndoAction As Short
        UndoAction = ReadUndo.ReadInt16
        If UndoAction = 1 Or UndoAction = 3 Then

            Dim PrevNumDem As Short
            PrevNumDem = ReadUndo.ReadInt16
            ReDim Preserve ThpDEM(PrevNumDem)
        End If
        rito.ExternalCommand(5, 0)
    End Sub
    ''' <summary>
    ''' Same truncation as undo_nuovo_dem, applied to the Nuvole array. It only acts for action
    ''' values 1 and 3.
    ''' </summary>
    Private Sub undo_nuova_nuvola()
        Dim UndoAction As Short
        UndoAction = ReadUndo.ReadInt16
        If UndoAction = 1 Or UndoAction = 3 Then

            Dim PrevNumNuv As Short
            PrevNumNuv = ReadUndo.ReadInt16
            ReDim Preserve Nuvole(PrevNumNuv)
        End If
        rito.ExternalCommand(5, 0)
    End Sub

    ''' <summary>
    ''' Cuts the polygon array of one libretto back to its saved upper bound. The libretto is
    ''' addressed by position idLib in LibrettiMisure.
    ''' </summary>
    Private Sub undo_defin_polig()
        Dim idLib, PrevNumPoli As Short
        idLib = ReadUndo.ReadInt16
        PrevNumPoli = ReadUndo.ReadInt16
        ReDim Preserve LibrettiMisure(idLib).Poligonali(PrevNumPoli)

        rito.ExternalCommand(6, 0)
    End Sub
    ''' <summary>
    ''' Undoes a libretto import. The payload is four Int32 values in order: point index, new upper
    ''' bound of LibrettiMisure, layer index and raster index. Each one cuts back its collection.
    ''' </summary>
    Private Sub undo_importa_lib_pregeo()
        Dim arrivePt, arriveLayer, ArriveEntRaster As Integer
        Dim Doc As CubeDocument = getActiveDocument()
        Dim Layers As CubeLayers = Doc.GetLayers()
        Dim Punti As CubePuntiTopo = Doc.GetPuntiTopo()
        Dim EntRaster As CubeEntRaster = Doc.GetEntRaster()

        Select Case ReadUndo.ReadInt16
            Case 1, 3, 4
                arrivePt = ReadUndo.ReadInt32
                Punti.DeleteAllPointsAfterIndex(arrivePt)
                ' The upper bound is read inside the ReDim itself, so the read order of the record
                ' depends on this statement's position between the point and layer reads.
                ReDim Preserve LibrettiMisure(ReadUndo.ReadInt32)
                ' The active libretto index is reset to 0 because the one that was active may have
                ' been removed by the ReDim.
                IndexLibrettoAttivo = 0

                arriveLayer = ReadUndo.ReadInt32

                Layers.DeleteAllLayersAfterIndex(arriveLayer)
                If LayerActive > arriveLayer Then
                    LayerActive = arriveLayer
                End If
                ArriveEntRaster = ReadUndo.ReadInt32
                EntRaster.DeleteAllEntRasterAfterIndex(ArriveEntRaster)

        End Select

        rito.ExternalCommand(2, 0)
        rito.ExternalCommand(5, 0)
        rito.ExternalCommand(6, 0)

    End Sub

    ''' <summary>
    ''' Replaces the whole inquadramento list of a libretto. The ReDim here has no Preserve, so
    ''' every entry is cleared and then refilled from the record at indices 1..SizeArrayPtiInq,
    ''' leaving index 0 at its default. The misura_ handlers, by contrast, only truncate with
    ''' Preserve.
    ''' </summary>
    Private Sub undo_modifica_inquadramenti()
        Dim i As Short
        Dim idLib, SizeArrayPtiInq As Short
        idLib = ReadUndo.ReadInt16

        SizeArrayPtiInq = ReadUndo.ReadInt16
        ReDim LibrettiMisure(idLib).Inquadramenti(SizeArrayPtiInq)

        For i = 1 To SizeArrayPtiInq
            ' Each entry is stored as name, three doubles for x, y, z and a description. The same
            ' order is expected again when undo_modifica_libretto_tot calls this method at the end
            ' of its record.
            With LibrettiMisure(idLib).Inquadramenti(i)
                .NomePto = ReadUndo.ReadString
                .PosPto.x = ReadUndo.ReadDouble
                .PosPto.y = ReadUndo.ReadDouble
                .PosPto.z = ReadUndo.ReadDouble
                .DescrPto = ReadUndo.ReadString
            End With
        Next i
        rito.ExternalCommand(6, 0)
    End Sub
    ''' <summary>
    ''' Cuts the inquadramento list back to its saved upper bound with ReDim Preserve. This drops
    ''' the measurements a new survey appended and keeps the earlier ones unchanged.
    ''' </summary>
    Private Sub undo_misura_inquadramento()
        Dim idLib, PrevNumStaz As Short
        idLib = ReadUndo.ReadInt16

        PrevNumStaz = ReadUndo.ReadInt16
        ReDim Preserve LibrettiMisure(idLib).Inquadramenti(PrevNumStaz)

        rito.ExternalCommand(6, 0)
    End Sub
    ''' <summary>
    ''' Reverts a libretto removal by writing the saved idLibretto value back to the entry at
    ''' position idLib. No arrays are resized.
    ''' </summary>
    Private Sub undo_elim_libretto()
        Dim idLib, oldActLib As Short
        idLib = ReadUndo.ReadInt16
        oldActLib = ReadUndo.ReadInt16

        LibrettiMisure(idLib).idLibretto = oldActLib
        rito.ExternalCommand(6, 0)
    End Sub
    ''' <summary>
    ''' Restores every measurement list of one libretto from one composite record. In order, it
    ''' rebuilds total-station stations with their readings, resizes the GPS points, rebuilds
    ''' selvabex stations, and then rebuilds lat/long, XYZ, levelling and inquadramento lists. The
    ''' nested handlers read their own headers from the same stream, and each of them calls
    ''' ExternalCommand(6, 0).
    ''' </summary>
    Private Sub undo_modifica_libretto_tot()
        Dim idLib, oldNumStaz, oldNumStazGPS, NumSt As Short
        idLib = ReadUndo.ReadInt16

        oldNumStaz = ReadUndo.ReadInt16
        ' Without Preserve this clears every station, so each one must be fully rebuilt from the
        ' record in the loop below.
        ReDim LibrettiMisure(idLib).LibStaz(oldNumStaz)

        oldNumStazGPS = ReadUndo.ReadInt16
        ReDim LibrettiMisure(idLib).PuntiGPS(oldNumStazGPS)

        'modifiche staz cel
        For NumSt = 1 To oldNumStaz
            ' After name, height and description, the nested undo_modifica_mis_staz_cele call
            ' reads its own libretto and station indices from the stream. The writer therefore
            ' repeats them for each station, and they must match idLib and NumSt for the readings
            ' to land on this station.
            With LibrettiMisure(idLib).LibStaz(NumSt)
                .NomeStaz = ReadUndo.ReadString
                .HStaz = ReadUndo.ReadSingle
                .DescrStaz = ReadUndo.ReadString
                'modifiche misurazioni su staz celerim.
                undo_modifica_mis_staz_cele()
            End With
        Next

        ' The same Short variable is reused for the selvabex count, read fresh from the record
        ' after all station data.
        oldNumStaz = ReadUndo.ReadInt16
        ReDim LibrettiMisure(idLib).LibSelvabex(oldNumStaz)
        'modifiche misurazioni selvabex.
        For NumSt = 1 To oldNumStaz
            ' Each selvabex entry stores start point, end point, angle correction and description,
            ' and then its measurement block is read by undo_modifica_misure_selvabex with its own
            ' indices.
            With LibrettiMisure(idLib).LibSelvabex(NumSt)
                .PtoStart = ReadUndo.ReadString
                .PtoEnd = ReadUndo.ReadString
                .AngCorr = ReadUndo.ReadSingle
                .DescrSelvabex = ReadUndo.ReadString
                undo_modifica_misure_selvabex()
            End With
        Next

        'undo modifica misure latlong.
        undo_modifica_misure_latlong()
        ' These calls must stay in this order, because each one reads its own idLib and size
        ' header straight after the previous block ends.
        undo_modifica_misure_xyz()
        undo_modifica_misure_livell()
        undo_modifica_inquadramenti()

    End Sub
    ''' <summary>
    ''' Replaces the lat/long measurements of a libretto. The list is cleared by ReDim and then
    ''' refilled at indices 1..N from eight fields per measurement.
    ''' </summary>
    Private Sub undo_modifica_misure_latlong()
        Dim i As Short
        Dim idLib, ArraySizeLibLatLong As Short
        idLib = ReadUndo.ReadInt16
        ArraySizeLibLatLong = ReadUndo.ReadInt16
        ReDim LibrettiMisure(idLib).LibLatLong(ArraySizeLibLatLong)
        With LibrettiMisure(idLib)
            For i = 1 To ArraySizeLibLatLong
                With .LibLatLong(i)
                    .NomePtoRil = ReadUndo.ReadString
                    .LatPtoRil = ReadUndo.ReadDouble
                    .LongPtoRil = ReadUndo.ReadDouble
                    .HEllPtoRil = ReadUndo.ReadSingle
                    .HAnt = ReadUndo.ReadSingle
                    .DescrPtoRil = ReadUndo.ReadString
                    .CodePtoRil = ReadUndo.ReadString
                    .Escluso = ReadUndo.ReadBoolean
                End With
            Next i
        End With
        rito.ExternalCommand(6, 0)
    End Sub
    ''' <summary>
    ''' Truncates the lat/long list to the saved upper bound with ReDim Preserve, dropping
    ''' measurements appended by the action.
    ''' </summary>
    Private Sub undo_misura_latlong()
        Dim idLib, PrevNumPNomePtoStaz As Short
        idLib = ReadUndo.ReadInt16

        PrevNumPNomePtoStaz = ReadUndo.ReadInt16
        ReDim Preserve LibrettiMisure(idLib).LibLatLong(PrevNumPNomePtoStaz)

        rito.ExternalCommand(6, 0)
    End Sub

    Private Sub undo_modifica_mis_staz_gps()

        Dim idLib, NumStaz, NpunStaze As Short
        idLib = ReadUndo.ReadInt16

        NumStaz = ReadUndo.ReadInt16

        NpunStaze = ReadUndo.ReadInt16

        rito.ExternalCommand(6, 0)

    End Sub
    Private Sub undo_misura_gps()

        Dim idLib, NumStaz, prevPunPrec As Short

        idLib = ReadUndo.ReadInt16
        NumStaz = ReadUndo.ReadInt16
        prevPunPrec = ReadUndo.ReadInt16
        rito.ExternalCommand(6, 0)
    End Sub
    ''' <summary>
    ''' Restores the gpsBase string of one GPS station from the record. The station's other fields
    ''' are left as they are.
    ''' </summary>
    Private Sub undo_cancella_staz_gps()

        Dim idLib, NumStaz As Short
        Dim OldgpsBase As String
        idLib = ReadUndo.ReadInt16
        NumStaz = ReadUndo.ReadInt16
        OldgpsBase = ReadUndo.ReadString
        LibrettiMisure(idLib).PuntiGPS(NumStaz).gpsBase = OldgpsBase
        rito.ExternalCommand(6, 0)
    End Sub
    ''' <summary>
    ''' Drops GPS stations added by the action by cutting PuntiGPS back to the saved upper bound.
    ''' </summary>
    Private Sub undo_nuova_stazione_gps()

        Dim idLib, PrevNumStaz As Short
        idLib = ReadUndo.ReadInt16

        PrevNumStaz = ReadUndo.ReadInt16
        ReDim Preserve LibrettiMisure(idLib).PuntiGPS(PrevNumStaz)

        rito.ExternalCommand(6, 0)

    End Sub
    ''' <summary>
    ''' Replaces the levelling list, cleared by ReDim. Each reading holds station name, level
    ''' height, observed point name and reading value.
    ''' </summary>
    Private Sub undo_modifica_misure_livell()

        Dim i As Short
        Dim idLib, SizeArrayLibLivell As Short

        idLib = ReadUndo.ReadInt16
        SizeArrayLibLivell = ReadUndo.ReadInt16
        ReDim LibrettiMisure(idLib).LibLivell(SizeArrayLibLivell)

        With LibrettiMisure(idLib)
            For i = 1 To SizeArrayLibLivell
                With .LibLivell(i)
                    .NomePtoStaz = ReadUndo.ReadString
                    .HLivello = ReadUndo.ReadSingle
                    .NomePtoOss = ReadUndo.ReadString
                    .Lettura = ReadUndo.ReadSingle
                End With
            Next i
        End With
        rito.ExternalCommand(6, 0)

    End Sub
    ''' <summary>
    ''' Truncates the levelling list with ReDim Preserve to the saved upper bound.
    ''' </summary>
    Private Sub undo_misura_livell()

        Dim idLib, PrevNumPNomePtoStaz As Short
        idLib = ReadUndo.ReadInt16

        PrevNumPNomePtoStaz = ReadUndo.ReadInt16
        ReDim Preserve LibrettiMisure(idLib).LibLivell(PrevNumPNomePtoStaz)

        rito.ExternalCommand(6, 0)

    End Sub
    ''' <summary>
    ''' Replaces the XYZ list. Each entry holds name, three coordinate doubles, description, code
    ''' and two exclusion flags, one for planimetry and one for height.
    ''' </summary>
    Private Sub undo_modifica_misure_xyz()
        Dim i As Short
        Dim idLib, ArraySizeLibXYZ As Short
        idLib = ReadUndo.ReadInt16
        ArraySizeLibXYZ = ReadUndo.ReadInt16
        ReDim LibrettiMisure(idLib).LibXYZ(ArraySizeLibXYZ)
        With LibrettiMisure(idLib)
            For i = 1 To ArraySizeLibXYZ
                With .LibXYZ(i)
                    .NomePtoRil = ReadUndo.ReadString
                    .PosPtoRil.x = ReadUndo.ReadDouble
                    .PosPtoRil.y = ReadUndo.ReadDouble
                    .PosPtoRil.z = ReadUndo.ReadDouble
                    .DescrPtoRil = ReadUndo.ReadString
                    .CodePtoRil = ReadUndo.ReadString
                    .EsclusoXY = ReadUndo.ReadBoolean
                    .EsclusoZ = ReadUndo.ReadBoolean
                End With
            Next i
        End With
        rito.ExternalCommand(6, 0)
    End Sub
    ''' <summary>
    ''' Truncates the XYZ list with ReDim Preserve to the saved upper bound.
    ''' </summary>
    Private Sub undo_misura_xyz()
        Dim idLib, PrevNumPNomePtoStaz As Short
        idLib = ReadUndo.ReadInt16

        PrevNumPNomePtoStaz = ReadUndo.ReadInt16
        ReDim Preserve LibrettiMisure(idLib).LibXYZ(PrevNumPNomePtoStaz)

        rito.ExternalCommand(6, 0)
    End Sub
    ''' <summary>
    ''' Undoes the processing of a libretto. Three Int32 indices cut back CAD entities, points and
    ''' layers in that order, and then the processed flag of the libretto is cleared.
    ''' </summary>
    Private Sub undo_elaborazione_libretto()
        Dim i As Short
        Dim idc As Integer

        Dim Doc As CubeDocument = getActiveDocument()
        Dim Layers As CubeLayers = Doc.GetLayers()
        Dim Punti As CubePuntiTopo = Doc.GetPuntiTopo()
        Dim EntDis As CubeEntDisPianta = Doc.GetEntDisPianta()

        idc = ReadUndo.ReadInt32
        EntDis.DeleteAllPointsAfterIndex(idc)
        idc = ReadUndo.ReadInt32
        Punti.DeleteAllPointsAfterIndex(idc)
        idc = ReadUndo.ReadInt32
        Layers.DeleteAllLayersAfterIndex(idc)

        'metto a falso elaborato
        Dim idLib As Short
        ' This value is matched against the idLibretto field of each entry, not used as a position
        ' in the array. If no entry matches, no flag is changed.
        idLib = ReadUndo.ReadInt16
        ' The search starts at 1, and only the first matching libretto is updated.
        For i = 1 To LibrettiMisure.GetUpperBound(0)
            If LibrettiMisure(i).idLibretto = idLib Then
                LibrettiMisure(i).Elaborato = False
                Exit For
            End If
        Next

        rito.ExternalCommand(2, 0)
        rito.ExternalCommand(5, 0)

    End Sub

    ''' <summary>
    ''' Replaces the measurements of one selvabex station. Six parallel arrays are cleared to the
    ''' same upper bound and filled together, so that index i in each array describes the same
    ''' measurement.
    ''' </summary>
    Private Sub undo_modifica_misure_selvabex()
        Dim i As Short
        Dim idLib, idPtoStart As Short
        Dim SizeArrayLibSelvabex As Short
        idLib = ReadUndo.ReadInt16
        idPtoStart = ReadUndo.ReadInt16
        SizeArrayLibSelvabex = ReadUndo.ReadInt16
        ReDim LibrettiMisure(idLib).LibSelvabex(idPtoStart).NomePtoRil(SizeArrayLibSelvabex)
        ReDim LibrettiMisure(idLib).LibSelvabex(idPtoStart).Distanza(SizeArrayLibSelvabex)
        ReDim LibrettiMisure(idLib).LibSelvabex(idPtoStart).Squadro(SizeArrayLibSelvabex)
        ReDim LibrettiMisure(idLib).LibSelvabex(idPtoStart).DescrPtoRil(SizeArrayLibSelvabex)
        ReDim LibrettiMisure(idLib).LibSelvabex(idPtoStart).CodePtoRil(SizeArrayLibSelvabex)
        ReDim LibrettiMisure(idLib).LibSelvabex(idPtoStart).Escluso(SizeArrayLibSelvabex)
        With LibrettiMisure(idLib).LibSelvabex(idPtoStart)

            ' Per measurement the record holds name, distance, squaring, description, code and
            ' exclusion flag. These six reads fill index i of all six arrays.
            For i = 1 To SizeArrayLibSelvabex
                .NomePtoRil(i) = ReadUndo.ReadString
                .Distanza(i) = ReadUndo.ReadSingle
                .Squadro(i) = ReadUndo.ReadSingle
                .DescrPtoRil(i) = ReadUndo.ReadString
                .CodePtoRil(i) = ReadUndo.ReadString
                .Escluso(i) = ReadUndo.ReadBoolean

            Next i
        End With
        rito.ExternalCommand(6, 0)

    End Sub
    ''' <summary>
    ''' Truncates the six parallel measurement arrays of one selvabex station to the same upper
    ''' bound, so they keep equal lengths after the undo.
    ''' </summary>
    Private Sub undo_misura_selvabex()
        Dim idLib, idPtoStart, SizeArrayLibSelvabex As Short
        idLib = ReadUndo.ReadInt16
        idPtoStart = ReadUndo.ReadInt16
        SizeArrayLibSelvabex = ReadUndo.ReadInt16
        ReDim Preserve LibrettiMisure(idLib).LibSelvabex(idPtoStart).NomePtoRil(SizeArrayLibSelvabex)
        ReDim Preserve LibrettiMisure(idLib).LibSelvabex(idPtoStart).Distanza(SizeArrayLibSelvabex)
        ReDim Preserve LibrettiMisure(idLib).LibSelvabex(idPtoStart).Squadro(SizeArrayLibSelvabex)
        ReDim Preserve LibrettiMisure(idLib).LibSelvabex(idPtoStart).DescrPtoRil(SizeArrayLibSelvabex)
        ReDim Preserve LibrettiMisure(idLib).LibSelvabex(idPtoStart).CodePtoRil(SizeArrayLibSelvabex)
        ReDim Preserve LibrettiMisure(idLib).LibSelvabex(idPtoStart).Escluso(SizeArrayLibSelvabex)
        rito.ExternalCommand(6, 0)
    End Sub
    ''' <summary>
    ''' Writes the saved start point name back to one selvabex station. The removal that is being
    ''' undone left that field changed.
    ''' </summary>
    Private Sub undo_cancella_selvabex()
        Dim idLib, idPtoStart As Short
        Dim OldPtoStart As String
        idLib = ReadUndo.ReadInt16
        idPtoStart = ReadUndo.ReadInt16
        OldPtoStart = ReadUndo.ReadString
        LibrettiMisure(idLib).LibSelvabex(idPtoStart).PtoStart = OldPtoStart
        rito.ExternalCommand(6, 0)

    End Sub
    ''' <summary>
    ''' Same as undo_cancella_selvabex but for two stations in one record. Each pair is a station
    ''' index followed by its saved start point.
    ''' </summary>
    Private Sub undo_cancella_inter_selvabex()
        Dim idLib, idPtoStart As Short
        Dim OldPtoStart As String
        idLib = ReadUndo.ReadInt16
        idPtoStart = ReadUndo.ReadInt16
        OldPtoStart = ReadUndo.ReadString
        LibrettiMisure(idLib).LibSelvabex(idPtoStart).PtoStart = OldPtoStart
        idPtoStart = ReadUndo.ReadInt16
        OldPtoStart = ReadUndo.ReadString
        LibrettiMisure(idLib).LibSelvabex(idPtoStart).PtoStart = OldPtoStart

        rito.ExternalCommand(6, 0)

    End Sub

    ''' <summary>
    ''' Drops selvabex stations added by the action by cutting LibSelvabex back to the saved upper
    ''' bound.
    ''' </summary>
    Private Sub undo_nuovo_selvabex()
        Dim idLib, PrevNumStaz As Short
        idLib = ReadUndo.ReadInt16

        PrevNumStaz = ReadUndo.ReadInt16
        ReDim Preserve LibrettiMisure(idLib).LibSelvabex(PrevNumStaz)

        rito.ExternalCommand(6, 0)
    End Sub
    ''' <summary>
    ''' Replaces the readings of one total-station station. Nine parallel arrays are cleared to the
    ''' same upper bound and refilled together, so index i holds name, azimuth, zenith, distance,
    ''' prism height, description, code and two exclusion flags for one reading.
    ''' </summary>
    Private Sub undo_modifica_mis_staz_cele()

        Dim idLib, idNumStaz, SizeArray, i As Short
        idLib = ReadUndo.ReadInt16

        idNumStaz = ReadUndo.ReadInt16
        SizeArray = ReadUndo.ReadInt16
        ReDim LibrettiMisure(idLib).LibStaz(idNumStaz).NomePtoRil(SizeArray)
        ReDim LibrettiMisure(idLib).LibStaz(idNumStaz).AzimPtoRil(SizeArray)
        ReDim LibrettiMisure(idLib).LibStaz(idNumStaz).ZenPtoRil(SizeArray)
        ReDim LibrettiMisure(idLib).LibStaz(idNumStaz).DistPtoRil(SizeArray)
        ReDim LibrettiMisure(idLib).LibStaz(idNumStaz).HPrPtoRil(SizeArray)
        ReDim LibrettiMisure(idLib).LibStaz(idNumStaz).DescrPtoRil(SizeArray)
        ReDim LibrettiMisure(idLib).LibStaz(idNumStaz).CodePtoRil(SizeArray)
        ReDim LibrettiMisure(idLib).LibStaz(idNumStaz).EsclusoXY(SizeArray)
        ReDim LibrettiMisure(idLib).LibStaz(idNumStaz).EsclusoZ(SizeArray)
        For i = 1 To SizeArray
            With LibrettiMisure(idLib).LibStaz(idNumStaz)
                .NomePtoRil(i) = ReadUndo.ReadString
                .AzimPtoRil(i) = ReadUndo.ReadSingle
                .ZenPtoRil(i) = ReadUndo.ReadSingle
                .DistPtoRil(i) = ReadUndo.ReadSingle
                .HPrPtoRil(i) = ReadUndo.ReadSingle
                .DescrPtoRil(i) = ReadUndo.ReadString
                .CodePtoRil(i) = ReadUndo.ReadString
                .EsclusoXY(i) = ReadUndo.ReadBoolean
                .EsclusoZ(i) = ReadUndo.ReadBoolean
            End With
        Next i

        rito.ExternalCommand(6, 0)
    End Sub
    ''' <summary>
    ''' Truncates all nine reading arrays of one station to the saved upper bound with ReDim
    ''' Preserve, keeping them aligned.
    ''' </summary>
    Private Sub undo_misura_cele()

        Dim idLib, idNumStaz, PrevNumP As Short
        idLib = ReadUndo.ReadInt16

        idNumStaz = ReadUndo.ReadInt16
        PrevNumP = ReadUndo.ReadInt16
        ReDim Preserve LibrettiMisure(idLib).LibStaz(idNumStaz).NomePtoRil(PrevNumP)
        ReDim Preserve LibrettiMisure(idLib).LibStaz(idNumStaz).AzimPtoRil(PrevNumP)
        ReDim Preserve LibrettiMisure(idLib).LibStaz(idNumStaz).ZenPtoRil(PrevNumP)
        ReDim Preserve LibrettiMisure(idLib).LibStaz(idNumStaz).DistPtoRil(PrevNumP)
        ReDim Preserve LibrettiMisure(idLib).LibStaz(idNumStaz).HPrPtoRil(PrevNumP)
        ReDim Preserve LibrettiMisure(idLib).LibStaz(idNumStaz).DescrPtoRil(PrevNumP)
        ReDim Preserve LibrettiMisure(idLib).LibStaz(idNumStaz).CodePtoRil(PrevNumP)
        ReDim Preserve LibrettiMisure(idLib).LibStaz(idNumStaz).EsclusoXY(PrevNumP)
        ReDim Preserve LibrettiMisure(idLib).LibStaz(idNumStaz).EsclusoZ(PrevNumP)

        rito.ExternalCommand(6, 0)

    End Sub
    ''' <summary>
    ''' Writes the saved station name back to one total-station station.
    ''' </summary>
    Private Sub undo_cancella_staz_cele()

        Dim idLib, idNumStaz As Short
        Dim OldNome As String
        idLib = ReadUndo.ReadInt16

        idNumStaz = ReadUndo.ReadInt16
        OldNome = ReadUndo.ReadString
        LibrettiMisure(idLib).LibStaz(idNumStaz).NomeStaz = OldNome
        rito.ExternalCommand(6, 0)

    End Sub
    ''' <summary>
    ''' Drops stations appended by the action by cutting LibStaz back to the saved upper bound.
    ''' </summary>
    Private Sub undo_nuova_stazione_cele()
        Dim idLib, PrevNumStaz As Short
        idLib = ReadUndo.ReadInt16

        PrevNumStaz = ReadUndo.ReadInt16
        ReDim Preserve LibrettiMisure(idLib).LibStaz(PrevNumStaz)

        rito.ExternalCommand(6, 0)
    End Sub
    ''' <summary>
    ''' Undoes a file import for action values 1, 3 and 4. Five Int32 indices cut back, in order,
    ''' points, CAD entities, contours, layers and rasters. A trailing Int32 flag then decides
    ''' whether the imported fileemp.tdl is removed.
    ''' </summary>
    Private Sub undo_importaFileEDM()

        Dim arrivePt, arriveLayer, arriveCont, arrivePtCAD, ArriveEntRaster As Integer
        Dim UndoAction As Short
        Dim Doc As CubeDocument = getActiveDocument()
        Dim Layers As CubeLayers = Doc.GetLayers()
        Dim Punti As CubePuntiTopo = Doc.GetPuntiTopo()
        Dim Contorni As CubeContorni = Doc.GetContorni()
        Dim EntRaster As CubeEntRaster = Doc.GetEntRaster()
        Dim EntDis As CubeEntDisPianta = Doc.GetEntDisPianta()

        UndoAction = ReadUndo.ReadInt16
        If UndoAction = 1 Or UndoAction = 3 Or UndoAction = 4 Then
            arrivePt = ReadUndo.ReadInt32
            Punti.DeleteAllPointsAfterIndex(arrivePt)
            arrivePtCAD = ReadUndo.ReadInt32
            EntDis.DeleteAllPointsAfterIndex(arrivePtCAD)
            arriveCont = ReadUndo.ReadInt32
            Contorni.DeleteAllContorniAfterIndex(arriveCont)
            arriveLayer = ReadUndo.ReadInt32

            Layers.DeleteAllLayersAfterIndex(arriveLayer)
            ' The active layer is clamped to the last kept layer, as in undo_proposta_agg.
            If LayerActive > arriveLayer Then
                LayerActive = arriveLayer
            End If
            ArriveEntRaster = ReadUndo.ReadInt32
            EntRaster.DeleteAllEntRasterAfterIndex(ArriveEntRaster)
            ' arrivePt is reused for the trailing flag. Only the value 1 deletes fileemp.tdl.
            arrivePt = ReadUndo.ReadInt32
            If arrivePt = 1 Then
                If FileReady(ThpTempDir & "\fileemp.tdl") Then
                    File.Delete(ThpTempDir & "\fileemp.tdl")
                End If

            End If

        End If

        rito.ExternalCommand(2, 0)
        rito.ExternalCommand(5, 0)
    End Sub
    ''' <summary>
    ''' Removes contours drawn by the action through the saved contour index, for action values 1
    ''' and 3.
    ''' </summary>
    Private Sub undo_DisegnaContorno()
        Dim arrivecont As Integer
        With getActiveDocument().GetContorni()
            Select Case ReadUndo.ReadInt16
                Case 1, 3
                    arrivecont = ReadUndo.ReadInt32
                    .DeleteAllContorniAfterIndex(arrivecont)
            End Select
        End With

        rito.ExternalCommand(5, 0)
    End Sub
    ''' <summary>
    ''' Rewrites the contours listed in the record with their saved fields and geometry. For action
    ''' values other than 1 and 3 nothing is read and only the ExternalCommand runs.
    ''' </summary>
    Private Sub undo_ModificaContorno()
        Dim ContId, j, SizeArray As Integer
        With getActiveDocument().GetContorni()

            Select Case ReadUndo.ReadInt16

                Case 1, 3

                    Dim NumC, i As Integer
                    NumC = ReadUndo.ReadInt32
                    For i = 1 To NumC
                        ContId = ReadUndo.ReadInt32
                        With .ContornoByIndex(ContId)
                            .Tipo = ReadUndo.ReadInt16
                            .Ditta = ReadUndo.ReadInt16
                            .layer = ReadUndo.ReadInt16
                            .NumV = ReadUndo.ReadInt16
                            .RA = ReadUndo.ReadSingle
                            .RD = ReadUndo.ReadSingle
                            .Classe = ReadUndo.ReadInt16
                            .SupCens = ReadUndo.ReadSingle
                            .idLibretto = ReadUndo.ReadInt16
                            .Qualita = ReadUndo.ReadString
                            .Nome = ReadUndo.ReadString
                            .StriPunti = ReadUndo.ReadString

                            ' The stored size is an upper bound, so SizeArray + 1 vertices follow.
                            ' For example, SizeArray = 3 reads 12 doubles into
                            ' vertex(0)..vertex(3). ColTl uses the same convention with one Int16
                            ' each.
                            SizeArray = ReadUndo.ReadInt32
                            ReDim .vertex(SizeArray)
                            For j = 0 To SizeArray
                                .vertex(j).x = ReadUndo.ReadDouble
                                .vertex(j).y = ReadUndo.ReadDouble
                                .vertex(j).z = ReadUndo.ReadDouble
                            Next

                            SizeArray = ReadUndo.ReadInt32

                            ReDim .ColTl(SizeArray)

                            For j = 0 To SizeArray
                                .ColTl(j) = ReadUndo.ReadInt16
                            Next
                        End With
                    Next

            End Select
        End With

        rito.ExternalCommand(5, 0)
    End Sub

    ''' <summary>
    ''' Same per-contour restore as undo_ModificaContorno. A trailing Int32 then removes the
    ''' contours that the split created beyond the saved index.
    ''' </summary>
    Private Sub undo_spezza_contorno()
        Dim ContId, j, SizeArray As Integer
        With getActiveDocument().GetContorni()

            Select Case ReadUndo.ReadInt16

                Case 1, 3

                    Dim NumC, i As Integer
                    NumC = ReadUndo.ReadInt32
                    For i = 1 To NumC
                        ContId = ReadUndo.ReadInt32
                        With .ContornoByIndex(ContId)
                            .Tipo = ReadUndo.ReadInt16
                            .Ditta = ReadUndo.ReadInt16
                            .layer = ReadUndo.ReadInt16
                            .NumV = ReadUndo.ReadInt16
                            .RA = ReadUndo.ReadSingle
                            .RD = ReadUndo.ReadSingle
                            .Classe = ReadUndo.ReadInt16
                            .SupCens = ReadUndo.ReadSingle
                            .idLibretto = ReadUndo.ReadInt16
                            .Qualita = ReadUndo.ReadString
                            .Nome = ReadUndo.ReadString
                            .StriPunti = ReadUndo.ReadString

                            SizeArray = ReadUndo.ReadInt32
                            ReDim .vertex(SizeArray)
                            For j = 0 To SizeArray
                                .vertex(j).x = ReadUndo.ReadDouble
                                .vertex(j).y = ReadUndo.ReadDouble
                                .vertex(j).z = ReadUndo.ReadDouble
                            Next

                            SizeArray = ReadUndo.ReadInt32

                            ReDim .ColTl(SizeArray)

                            For j = 0 To SizeArray
                                .ColTl(j) = ReadUndo.ReadInt16
                            Next
                        End With
                    Next
                    ' Read after all contour records, so the writer must put the contour index
                    ' last.
                    SizeArray = ReadUndo.ReadInt32
                    .DeleteAllContorniAfterIndex(SizeArray)


            End Select
        End With
    End Sub
    ''' <summary>
    ''' Restores saved attributes of a list of topographic points. It copies GPS-type values back
    ''' into their libretto arrays and carries a restored name into contours and image file names.
    ''' </summary>
    Private Sub undo_modificaPuntoTopo()
        Dim Doc As CubeDocument = getActiveDocument()
        Doc.GetLayers()
        Dim Punti As CubePuntiTopo = Doc.GetPuntiTopo()
        Dim Contorni As CubeContorni = Doc.GetContorni()
        Dim ObjPto As New PtiTopo
        Dim i, j As Integer
        Dim v As Integer

        Dim idPt As Integer
        Dim OldName, NewName As String
        Select Case ReadUndo.ReadInt16
            Case 1, 3, 4
                v = ReadUndo.ReadInt32
                For i = 1 To v
                    idPt = ReadUndo.ReadInt32
                    Dim Pto As CubeDoc.CubePuntoTopo = Punti.PointByIndex(idPt)
                    With Pto
                        OldName = .Nome
                        .Nome = ReadUndo.ReadString
                        .Tipo = ReadUndo.ReadInt32
                        .Pos = New CubeDoc.Types.co3d(ReadUndo.ReadDouble, .Pos.y, .Pos.z)
                        .Pos = New CubeDoc.Types.co3d(.Pos.x, ReadUndo.ReadDouble, .Pos.z)
                        .Pos = New CubeDoc.Types.co3d(.Pos.x, .Pos.y, ReadUndo.ReadDouble)
                        .OffsetX = ReadUndo.ReadSingle
                        .OffsetY = ReadUndo.ReadSingle
                        .Descrizione = ReadUndo.ReadString
                        .Code = ReadUndo.ReadString
                        .Simbolo = ReadUndo.ReadInt16

                        .ColoreSimb = ReadUndo.ReadInt16
                        .ColoreTxt = ReadUndo.ReadInt16
                        .DimSimb = ReadUndo.ReadSingle
                        .RotSimb = ReadUndo.ReadSingle
                        .HFont = ReadUndo.ReadSingle
                        .NomeFont = ReadUndo.ReadString
                        .Layer = ReadUndo.ReadInt16
                        .idLibretto = ReadUndo.ReadInt16
                        .Risorsa = ReadUndo.ReadString
                        .sqmX = ReadUndo.ReadSingle
                        .sqmY = ReadUndo.ReadSingle
                        .sqmZ = ReadUndo.ReadSingle
                        .Etichetta = ReadUndo.ReadString
                        Dim l As Short
                        ' Symbol codes above 100 carry their own outline in the record. An Int16
                        ' upper bound l is followed by l + 1 pairs of singles, so every other
                        ' symbol record is that much shorter.
                        If .Simbolo > 100 Then
                            l = ReadUndo.ReadInt16
                            ReDim .VertSimb(l)
                            For j = 0 To l
                                .VertSimb(j).X = ReadUndo.ReadSingle
                                .VertSimb(j).Y = ReadUndo.ReadSingle
                            Next
                        End If

                        ' A point of Tipo 1 is mirrored into GPS station arrays of its libretto.
                        ' idStaz and idPoint locate the slot, and the restored values are copied
                        ' there so the libretto and the point agree.
                        If .Tipo > 0 Then
                            Select Case .Tipo
                                Case 1 'gps
                                    With LibrettiMisure(Pto.idLibretto).PuntiGPS(Pto.idStaz)
                                        .gpsNomiP(Pto.idPoint) = Pto.Nome
                                        .gpsCoord(Pto.idPoint).x = Pto.Pos.x
                                        .gpsCoord(Pto.idPoint).y = Pto.Pos.y
                                        .gpsCoord(Pto.idPoint).z = Pto.Pos.z
                                        .gpsOffset(Pto.idPoint).x = Pto.OffsetX
                                        .gpsOffset(Pto.idPoint).y = Pto.OffsetY
                                        .gpsCodeP(Pto.idPoint) = Pto.Descrizione
                                        .gpsSimbolo(Pto.idPoint) = Pto.Simbolo
                                        .gpsColoreSimb(Pto.idPoint) = Pto.ColoreSimb
                                        .gpsColoreTxt(Pto.idPoint) = Pto.ColoreTxt
                                        .gpsDimSimb(Pto.idPoint) = Pto.DimSimb
                                        .gpsRotSimb(Pto.idPoint) = Pto.RotSimb
                                        .gpsHFont(Pto.idPoint) = Pto.HFont
                                        .gpsNomeFont(Pto.idPoint) = Pto.NomeFont
                                        .gpsLayer(Pto.idPoint) = Pto.Layer
                                        .GpsErr(Pto.idPoint).x = Pto.sqmX
                                        .GpsErr(Pto.idPoint).y = Pto.sqmY
                                        .GpsErr(Pto.idPoint).z = Pto.sqmZ

                                    End With
                            End Select

                        End If

                        ' Both the contour rename and the image rename run only when the restored
                        ' name differs from the current one.
                        If OldName <> .Nome Then
                            For j = 1 To Contorni.GetCount()
                                With Contorni.ContornoByIndex(j)
                                    If .Nome <> "" Then
                                        If .idLibretto = Pto.idLibretto Then
                                            CambiaNomePuntoContorno(j, OldName, Pto.Nome)
                                        End If
                                    End If
                                End With
                            Next
                            If .Risorsa <> "" Then
                                NewName = ""
                                CambiaNomePuntoSuImmagini(.idLibretto, OldName, .Nome, NewName)
                                If NewName <> "" Then .Risorsa = NewName
                            End If
                        End If

                    End With
                Next
        End Select

        rito.ExternalCommand(4, 0)

    End Sub

    ''' <summary>
    ''' Removes points added by the action through the saved point index, for action values 1, 2 and
    ''' 3.
    ''' </summary>
    Private Sub undo_PuntoTopo()
        Dim idc As Integer
        With getActiveDocument().GetPuntiTopo()
            Select Case ReadUndo.ReadInt16
                Case 1, 2, 3
                    idc = ReadUndo.ReadInt32
                    .DeleteAllPointsAfterIndex(idc)
            End Select
        End With

        rito.ExternalCommand(5, 0)

    End Sub
    ''' <summary>
    ''' Rewrites the CAD entities changed by a fillet and then removes the entities it added. Each
    ''' entity block holds its index, scalar fields, two strings and SizeArray + 1 vertices. A final
    ''' Int32 entity index follows all blocks.
    ''' </summary>
    Private Sub undo_raccordaCAD()
        Dim idd, idc, i, j, SizeArray As Integer
        With getActiveDocument().GetEntDisPianta()
            Select Case ReadUndo.ReadInt16
                Case 1, 3
                    idc = ReadUndo.ReadInt32
                    For i = 1 To idc
                        idd = ReadUndo.ReadInt32
                        With .EntDisPiantaByIndex(idd)
                            .Tipo = ReadUndo.ReadInt32
                            .Colore = ReadUndo.ReadInt16
                            .Flag = ReadUndo.ReadInt16
                            .Layer = ReadUndo.ReadInt16
                            .Num = ReadUndo.ReadInt32
                            .NumBlocco = ReadUndo.ReadInt16
                            .Spessore = ReadUndo.ReadInt16
                            .TipoLin = ReadUndo.ReadInt16
                            .Stri = ReadUndo.ReadString
                            .StriNomi = ReadUndo.ReadString

                            SizeArray = ReadUndo.ReadInt32
                            ReDim .Vertex(SizeArray)
                            For j = 0 To SizeArray
                                .Vertex(j).x = ReadUndo.ReadDouble
                                .Vertex(j).y = ReadUndo.ReadDouble
                                .Vertex(j).z = ReadUndo.ReadDouble
                            Next
                        End With
                    Next
                    idc = ReadUndo.ReadInt32
                    .DeleteAllPointsAfterIndex(idc)
            End Select
        End With
    End Sub
    ''' <summary>
    ''' Reverts a drawing-order change by replaying swaps of entity pairs. The pairs are applied in
    ''' file order, so when pairs share an entity the writer must list them in the order that
    ''' rebuilds the old sequence.
    ''' </summary>
    Private Sub undo_ordinedis()
        Dim idd1, idd2, idc, i As Integer
        With getActiveDocument().GetEntDisPianta()
            Select Case ReadUndo.ReadInt16
                Case 1, 3
                    idc = ReadUndo.ReadInt32
                    For i = 1 To idc
                        idd1 = ReadUndo.ReadInt32
                        idd2 = ReadUndo.ReadInt32
                        .SwapEntities(idd1, idd2)
                    Next
            End Select
        End With
        rito.ExternalCommand(2, 0)
    End Sub
    ''' <summary>
    ''' Removes what a paste or import added: three Int32 indices cut back CAD entities, points and
    ''' layers in that order.
    ''' </summary>
    Private Sub undo_incolla_appunti()
        Dim idd As Integer
        Dim Doc As CubeDocument = getActiveDocument()
        Dim Layers As CubeLayers = Doc.GetLayers()
        Dim Punti As CubePuntiTopo = Doc.GetPuntiTopo()
        Dim EntDis As CubeEntDisPianta = Doc.GetEntDisPianta()

        Select Case ReadUndo.ReadInt16
            Case 1, 3
                idd = ReadUndo.ReadInt32
                EntDis.DeleteAllPointsAfterIndex(idd)
                idd = ReadUndo.ReadInt32
                Punti.DeleteAllPointsAfterIndex(idd)
                idd = ReadUndo.ReadInt32
                Layers.DeleteAllLayersAfterIndex(idd)

        End Select

        rito.ExternalCommand(2, 0)
        rito.ExternalCommand(5, 0)

    End Sub

    ''' <summary>
    ''' Writes the saved name back onto the layer at the recorded index. Only Nome is restored, and
    ''' the refresh runs only for action values 1 to 4.
    ''' </summary>
    Private Sub undo_elimina_layer()
        Dim idLayer As Short
        With getActiveDocument().GetLayers()
            Select Case ReadUndo.ReadInt16
                Case 1, 2, 3, 4

                    idLayer = ReadUndo.ReadInt16

                    .LayerByIndex(idLayer).Nome = ReadUndo.ReadString
                    rito.ExternalCommand(2, 0)

            End Select

        End With
    End Sub
    ''' <summary>
    ''' Restores visibility and lock flags for the layers listed in the record. Each entry is an
    ''' Int32 layer index followed by two booleans.
    ''' </summary>
    Private Sub undo_isola_layer()
        Dim i, idLay, idLayerold As Integer
        With getActiveDocument().GetLayers()
            Select Case ReadUndo.ReadInt16
                Case 1, 2, 3
                    idLay = ReadUndo.ReadInt32
                    For i = 1 To idLay
                        idLayerold = ReadUndo.ReadInt32
                        With .LayerByIndex(idLayerold)
                            .visibile = ReadUndo.ReadBoolean
                            .bloccato = ReadUndo.ReadBoolean

                        End With
                    Next
            End Select
        End With

    End Sub

    Private Sub undo_layer_da_entita()

        'reset layer attivo

        Select Case ReadUndo.ReadInt16
            ' Undoes a change of the active layer by restoring the saved LayerActive value.
            Case 1, 2, 3
                LayerActive = ReadUndo.ReadInt16

                rito.ExternalCommand(2, 0)

        End Select
    End Sub

    ''' <summary>
    ''' Restores one raster's placement, scale, layer, palette, transparency and file path. When the
    ''' record asks for it, the bitmap is also reloaded from a saved image file.
    ''' </summary>
    Private Sub undo_modificaRaster()
        Dim idraster, reapply As Integer
        With getActiveDocument()
            .GetLayers()
            With .GetEntRaster()
                Select Case ReadUndo.ReadInt16
                    Case 1, 3
                        idraster = ReadUndo.ReadInt32
                        Dim b As String
                        With .EntRasterByIndex(idraster)
                            .Origine.x = ReadUndo.ReadDouble
                            .Origine.y = ReadUndo.ReadDouble
                            .FattScalaX = ReadUndo.ReadSingle
                            .FattScalaY = ReadUndo.ReadSingle
                            .Layer = ReadUndo.ReadInt16
                            .PaletteByLayer = ReadUndo.ReadBoolean
                            .TraspON = ReadUndo.ReadBoolean
                            ' The transparency colour is stored as a single ARGB Int32 and turned
                            ' back into a Color here.
                            .TraspColor = Color.FromArgb(ReadUndo.ReadInt32)
                            .FileRaster = ReadUndo.ReadString

                            ' Only the value 1 is followed by a path string. Any other value ends
                            ' the record after this Int16.
                            reapply = ReadUndo.ReadInt16
                            If reapply = 1 Then
                                b = ReadUndo.ReadString
                                ' The old bitmap is disposed before it is replaced, so its image
                                ' memory and any file handle are released. New Bitmap with True
                                ' applies the image's colour management data.
                                .Bmp.Dispose()
                                .Bmp = New Bitmap(b, True)
                            End If
                        End With
                End Select
            End With
        End With

    End Sub

    ''' <summary>
    ''' Removes an inserted raster. The stored Int16 is the new raster's own index, so idraster - 1
    ''' is passed as the cut point. For example, idraster = 5 passes 4 and removes entry 5 onward.
    ''' </summary>
    Private Sub undo_inserRaster()
        Dim idraster As Short
        With getActiveDocument().GetEntRaster()
            Select Case ReadUndo.ReadInt16
                Case 1, 3
                    idraster = ReadUndo.ReadInt16
                    .DeleteAllEntRasterAfterIndex(idraster - 1)
            End Select
        End With

        rito.ExternalCommand(5, 0)

    End Sub
    ''' <summary>
    ''' Removes CAD entities drawn by the action through the saved index. No ExternalCommand is
    ''' issued here.
    ''' </summary>
    Private Sub undo_disegnoCAD()
        Dim idd As Integer
        With getActiveDocument().GetEntDisPianta()
            Select Case ReadUndo.ReadInt16
                Case 1, 2, 3
                    idd = ReadUndo.ReadInt32
                    .DeleteAllPointsAfterIndex(idd)
            End Select
        End With

    End Sub
    ''' <summary>
    ''' Undoes a CAD split by removing the pieces created after the saved index and then restoring
    ''' the original entity's type and vertex list.
    ''' </summary>
    Private Sub undo_spezzaCAD()
        Dim idd, i, SizeArray As Integer
        With getActiveDocument().GetEntDisPianta()
            Select Case ReadUndo.ReadInt16
                Case 1, 3
                    idd = ReadUndo.ReadInt32
                    .DeleteAllPointsAfterIndex(idd)
                    idd = ReadUndo.ReadInt32
                    With .EntDisPiantaByIndex(idd)
                        .Tipo = ReadUndo.ReadInt32
                        SizeArray = ReadUndo.ReadInt32
                        .Num = SizeArray
                        ReDim .Vertex(SizeArray)
                        ' In this record layout the vertices fill indices 1..SizeArray, matching
                        ' Num, and index 0 is not read.
                        For i = 1 To SizeArray
                            .Vertex(i).x = ReadUndo.ReadDouble
                            .Vertex(i).y = ReadUndo.ReadDouble
                            .Vertex(i).z = ReadUndo.ReadDouble
                        Next
                    End With
            End Select

        End With

    End Sub

    ''' <summary>
    ''' Rewrites each listed CAD entity with its saved fields and vertices. Entity count is
    ''' unchanged, so no truncation follows.
    ''' </summary>
    Private Sub undo_modifica_prop()
        Dim idd, j, SizeArray As Integer
        With getActiveDocument().GetEntDisPianta()
            Select Case ReadUndo.ReadInt16
                Case 1, 3
                    Dim NumD, i As Integer
                    NumD = ReadUndo.ReadInt32
                    For i = 1 To NumD
                        idd = ReadUndo.ReadInt32
                        With .EntDisPiantaByIndex(idd)
                            .Tipo = ReadUndo.ReadInt32
                            .Colore = ReadUndo.ReadInt16
                            .Flag = ReadUndo.ReadInt16
                            .Layer = ReadUndo.ReadInt16
                            .Num = ReadUndo.ReadInt32
                            .NumBlocco = ReadUndo.ReadInt16
                            .Spessore = ReadUndo.ReadInt16
                            .TipoLin = ReadUndo.ReadInt16
                            .Stri = ReadUndo.ReadString
                            .StriNomi = ReadUndo.ReadString

                            SizeArray = ReadUndo.ReadInt32
                            ReDim .Vertex(SizeArray)
                            For j = 0 To SizeArray
                                .Vertex(j).x = ReadUndo.ReadDouble
                                .Vertex(j).y = ReadUndo.ReadDouble
                                .Vertex(j).z = ReadUndo.ReadDouble
                            Next
                        End With
                    Next
            End Select
        End With

    End Sub

    ''' <summary>
    ''' Cuts the section entity array back to the saved upper bound. Unlike the document handlers,
    ''' it acts only for action value 2.
    ''' </summary>
    Private Sub undo_progettoSez()
        Dim SizeArray As Integer
        Select Case ReadUndo.ReadInt16
            Case 2
                SizeArray = ReadUndo.ReadInt32
                ReDim Preserve EntProgSez(SizeArray)
        End Select

    End Sub
    ''' <summary>
    ''' NumEntSez counts section entities. Vertex2D holds sizearray+1 points.
    ''' </summary>
    Private Sub undo_modifica_sez()
        Dim NumEntSez, i, j, k, sizearray As Integer
        Select Case ReadUndo.ReadInt16
            Case 2
                NumEntSez = ReadUndo.ReadInt32
                For j = 1 To NumEntSez

                    ' k is the position in EntProgSez. The fields are read in a fixed order of
                    ' twelve Int16 values and two strings before the vertex block.
                    k = ReadUndo.ReadInt32
                    With EntProgSez(k)
                        .TipoProg = ReadUndo.ReadInt16
                        .idPrg = ReadUndo.ReadInt16
                        .idSez = ReadUndo.ReadInt16
                        .Colore = ReadUndo.ReadInt16
                        .Layer = ReadUndo.ReadInt16
                        .Num = ReadUndo.ReadInt16
                        .Spessore = ReadUndo.ReadInt16
                        .TipoLin = ReadUndo.ReadInt16
                        .PtoProf1 = ReadUndo.ReadInt16
                        .PtoProf2 = ReadUndo.ReadInt16
                        .PtoProf3 = ReadUndo.ReadInt16
                        .NumBlocco = ReadUndo.ReadInt16
                        .Stri = ReadUndo.ReadString
                        .StriNomi = ReadUndo.ReadString

                        sizearray = ReadUndo.ReadInt32
                        ReDim .Vertex2D(sizearray)
                        For i = 0 To sizearray
                            .Vertex2D(i).x = ReadUndo.ReadDouble
                            .Vertex2D(i).y = ReadUndo.ReadDouble
                        Next
                    End With
                Next
        End Select

    End Sub
    ''' <summary>
    ''' Drops section projects added by the action with ReDim Preserve on ProgettiSez, for action
    ''' values 1 to 4.
    ''' </summary>
    Private Sub undo_nuovo_progetto_sez()
        Dim PrevNumPrgSez, UndoAction As Short
        UndoAction = ReadUndo.ReadInt16
        If UndoAction = 1 Or UndoAction = 2 Or UndoAction = 3 Or UndoAction = 4 Then
            PrevNumPrgSez = ReadUndo.ReadInt16

            ReDim Preserve ProgettiSez(PrevNumPrgSez)

            rito.ExternalCommand(26, 0)

        End If

    End Sub

    ''' <summary>
    ''' Writes the saved Tipo back onto one section project.
    ''' </summary>
    Private Sub undo_elimina_progettosez()
        Dim idPrgSez As Short
        Dim UndoAction As Short
        UndoAction = ReadUndo.ReadInt16
        Select Case UndoAction
            Case 1, 2, 3, 4
                idPrgSez = ReadUndo.ReadInt16

                ProgettiSez(idPrgSez).Tipo = ReadUndo.ReadInt16

                rito.ExternalCommand(26, 0)

        End Select
    End Sub
    ''' <summary>
    ''' Undoes a paste in the section view. Two Int32 values, reusing one variable, cut back
    ''' EntProgSez and then the document layers.
    ''' </summary>
    Private Sub undo_incolla_appunti_sez()
        With getActiveDocument().GetLayers()
            Dim arrivelayer As Integer
            Select Case ReadUndo.ReadInt16
                Case 2
                    arrivelayer = ReadUndo.ReadInt32
                    ReDim Preserve EntProgSez(arrivelayer)
                    arrivelayer = ReadUndo.ReadInt32
                    .DeleteAllLayersAfterIndex(arrivelayer)
            End Select
        End With
        rito.ExternalCommand(2, 0)
    End Sub
    ''' <summary>
    ''' Undoes a section split. EntProgSez is cut back to drop the pieces, and then entity k gets
    ''' its type and vertex list back.
    ''' </summary>
    Private Sub undo_spezzaSez()
        Dim PrevNumEntSez, j, k, sizearray As Integer
        Select Case ReadUndo.ReadInt16
            Case 2
                PrevNumEntSez = ReadUndo.ReadInt32
                ReDim Preserve EntProgSez(PrevNumEntSez)

                k = ReadUndo.ReadInt32
                EntProgSez(k).TipoProg = ReadUndo.ReadInt16
                ' Here the vertex count is an Int16, and vertices fill indices 1..sizearray.
                sizearray = ReadUndo.ReadInt16
                EntProgSez(k).Num = sizearray
                ReDim EntProgSez(k).Vertex2D(sizearray)
                For j = 1 To sizearray
                    EntProgSez(k).Vertex2D(j).x = ReadUndo.ReadDouble
                    EntProgSez(k).Vertex2D(j).y = ReadUndo.ReadDouble
                Next

        End Select

    End Sub

    ''' <summary>
    ''' Rewrites the pipe-separated point list of contour idc, replacing every entry equal to
    ''' OldName with NewName. It is called from both point handlers whenever a restored name differs
    ''' from the current one.
    ''' </summary>
    Public Sub CambiaNomePuntoContorno(ByVal idc As Integer, ByVal OldName As String, ByVal NewName As String)

        Dim i, NV As Short
        Dim NewStri As String

        With getActiveDocument.GetContorni.ContornoByIndex(idc)

            ' estrai is given the separator and the point string. Its result minus one becomes NV,
            ' and StrEstr(0)..StrEstr(NV - 1) are read as the names. For example, a result of 4
            ' means entries 0 to 2 are rewritten.
            NV = estrai("|", .StriPunti)
            NV -= 1
            ' The string is rebuilt only when NV is above 1. Otherwise StriPunti stays as it was.
            If NV > 1 Then
                NewStri = ""
                For i = 0 To NV - 1
                    If StrEstr(i) = OldName Then
                        ' Each name in the rebuilt string, including the last, is followed by "|".
                        NewStri &= NewName & "|"
                    Else
                        NewStri &= StrEstr(i) & "|"
                    End If
                Next
                .StriPunti = NewStri
            End If

        End With
        ' StrEstr is cleared after use so the next estrai call starts without stale names.
        StrEstr = Nothing

    End Sub
    ''' <summary>
    ''' Renames the image file tied to a point of libretto idLib from OldName to NewName. The new
    ''' path is returned in NewRes, or an empty string when there is no open file or no old image,
    ''' and callers update Risorsa only for a non-empty result.
    ''' </summary>
    Sub CambiaNomePuntoSuImmagini(ByVal idLib As Short, ByVal OldName As String, ByVal NewName As String, ByRef NewRes As String)

        ' With no document file open, no image folder can be derived, so nothing is moved.
        If FileThpAperto = "" Then
            NewRes = ""
            Exit Sub
        End If

        ' The path is the open file's path with its extension text removed and spaces turned to
        ' underscores, used as a folder. Inside it goes the point name with backslash, dot, slash
        ' and colon turned to underscores, then "_l", the libretto id and ".png". For example, a
        ' point named P.12 in libretto 3 gives P_12_l3.png.
        Dim OldRes As String = _
            FileThpAperto.Replace("." & fileExtens, "").Replace(" ", "_") & "\" _
            & OldName.Replace("\", "_").Replace(".", "_").Replace("/", "_").Replace(":", "_") _
            & "_l" & idLib.ToString.Trim & ".png"

        Dim PathDir As String

        ' Only an existing old image is moved. A missing one reports an empty NewRes.
        If File.Exists(OldRes) Then
            PathDir = _
            FileThpAperto.Replace("." & fileExtens, "").Replace(" ", "_") & "\" _
            & NewName.Replace("\", "_").Replace(".", "_").Replace("/", "_").Replace(":", "_") _
            & "_l" & idLib.ToString.Trim & ".png"
            ' File.Move throws if a file with the new name is already there.
            File.Move(OldRes, PathDir)
            NewRes = PathDir
        Else
            NewRes = ""
        End If


    End Sub

End Class
