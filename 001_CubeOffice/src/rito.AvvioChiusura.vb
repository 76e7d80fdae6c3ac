Imports System.Runtime.InteropServices
Imports System.IO
Imports CubeADriver
Imports MappeInternet
Imports ThEditor
Imports ArchPunti
Imports CubeDoc
Imports CubeDoc.Types
Imports CubeDoc.CubeAppEvent
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Text
Imports System.Windows.Forms.Keys
Imports System.Drawing.Drawing2D
Imports Pregeo1060
Imports ThMathUtils
Imports System.Net.Sockets
Imports CaratteristichePuntiGPS
Imports CaratteristicheGPS
Imports AppShared
Imports RefSystemDatum
Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

#Region " Variabili "

    ' Variabili buffer grafico e bitmap piane

    ' Variabili buffer grafico e bitmap sezione

    ' Variabili buffer grafico e bitmap 3D

    ' Oggetti dell'applicazione

    ' Variabili preferenze: disegno

    ' Intervallo autosalvataggio

    ' Array per restituire posizione finestra di sezione

    ' Variabili per creazione entità testo con protezione Sketch

    'Variabili punti di rilievo


#End Region


    Private Sub rito_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Posizionamento finestra applicazione
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Width = Screen.PrimaryScreen.WorkingArea.Width
        Me.Height = Screen.PrimaryScreen.WorkingArea.Height

        ' Cambia cursore in clessidra
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        ApplicaMessaggi()

        ' Avvia linkup
        If CubeDoc.ModuleAppID.isCubeLink Then FunzioniLink(False)

        ' Legge dal registro le eventuali impostazioni in lingua italiana e stile di visualizzazione delle altre
        Italiano_Altro()

        ' Focus su PicCadPianta per gestione comandi da tastiera
        PicCADPianta.Focus()

        Dim nFiletoOpen As String

        Dim wResetLayout As String

        ' Apertura Layout ultima sessione (o layout predefinito)
        If My.Application.CommandLineArgs.Count > 0 Then

            ' Only the last command-line argument is examined: "-reset" (trimmed, any case)
            ' restores the default layout and opens no file; anything else is taken as the project
            ' path.
            wResetLayout = My.Application.CommandLineArgs.Item(My.Application.CommandLineArgs.Count - 1).Trim.ToLower()
            If wResetLayout = "-reset" Then
                ' ripristiono il layout iniziale 
                GetLayout(True)
            Else
                GetLayout(False)
                nFiletoOpen = My.Application.CommandLineArgs.Item(My.Application.CommandLineArgs.Count - 1)

                If FileReady(nFiletoOpen) Then
                    Cursor.Current = Cursors.WaitCursor

                    Dim ioData As InOutData = New InOutData
                    ' Lancia procedura apertura file
                    Dim esito As Boolean = ioData.ApriFileLavoro(nFiletoOpen, MinAutosave, VersioneFile,
                                                                 ScalaPianta,
                                                                 SpessoriVideo,
                                                                  DMOffSet1, DMOffSet2, DMTipoSimb, DMPrec, DMSopprimi,
                                                                  DMSimb, DMHText, DMPosQt, DMFont, DMPrefix, DMSuffix,
                                                                  DMTpSimbQt, DMSimbQt, Elevazione, ModoQuota, PosFincSez, PtModoRil, PtDimEtic)

                    If (esito) Then
                        'creo file tbk
                        Dim xtbk As String = nFiletoOpen.Substring(0, nFiletoOpen.Length - 3) + "tbk"
                        System.IO.File.Copy(nFiletoOpen, xtbk, True)
                    End If

                    Call RigeneraGrafica(False)

                    InviaComando(MsgLoader.GetMsg(1088), False)

                    PopolaListaLayer()
                    ResettaComandi()
                    Salvato = True

                    If esito Then

                        FileThpAperto = nFiletoOpen
                        Salvato = True
                        'nomeapp
                        Me.Text = NomeProdotto + " - " + "[" + FileThpAperto + "]"

                        'lavori recenti
                        AggiornaLavoriRecenti()
                    Else
                        FileThpAperto = ""
                        Salvato = False
                        Me.Text = MsgLoader.GetMsg(430)

                        ' Aggiorna controllo lista scala
                        ListScale.Text = "1:" + ScalaPianta.ToString().Trim
                        ' This runs only when opening failed. With ScalaPianta 500 and UniMisDist
                        ' 1, the list shows "1:500" and CharFact becomes 500.
                        CharFact = ScalaPianta * UniMisDist
                    End If

                    AggiornaAutoGestioneProgetto()
                    Cursor.Current = Cursors.Default

                End If


            End If
        Else


            GetLayout(False)

        End If

        ' Cambia cursore in normale (freccia)
        Me.Cursor = System.Windows.Forms.Cursors.Default


    End Sub


    Private Sub rito_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Controlla conferma salvataggio progetto 
        If Not Salvato Then
            ' Answering No cancels the close. Yes continues closing, and nothing is saved here.
            If MessageBox.Show(MsgLoader.GetMsg(463), MsgLoader.GetMsg(464), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                e.Cancel = True
                Exit Sub
            End If
        End If

        ' Ripristina gestione comandi da linea di comando
        ResettaComandi()

        ' Scrive le preferenze sul registro
        '--scrive layout
        SaveLayout()

        ' Cancella bitmap dalla memoria
        Dim entRaster As CubeDoc.CubeEntRaster = getActiveDocument.GetEntRaster()

        ' The first exception skips all remaining release steps, including deleting the temp
        ' folder. The error is shown, but the form still closes because e.Cancel is not set.
        Try
            ' Libera tutte le bitmap dalla memoria
            entRaster.DisposeAllBitmaps()

            ' Chiude lo stream del file undo
            MemUndo.Close()
            ' The undo stream is closed before the temp folder is deleted, since an open file in
            ' it would make Directory.Delete fail.
            MemUndo.Dispose()

            ' Chiude il buffer di disegno della pianta e libera memoria
            BufferGraphicPianta.Dispose()
            BufferBitmapPianta.Dispose()

            ' Il thp db imposta subito a nothing la variabile
            If Not IsNothing(BufferGraphicTemp) Then BufferGraphicTemp.Dispose()
            If Not IsNothing(BufferBitmapTemp) Then
                BufferBitmapTemp.Dispose()
            End If


            If Not IsNothing(BufferGraphic3D) Then BufferGraphic3D.Dispose()
            If Not IsNothing(BufferBitmap3D) Then BufferBitmap3D.Dispose()

            ' Chiude il buffer di disegno della sezione e libera memoria
            If Not IsNothing(BufferGraphicSez) Then BufferGraphicSez.Dispose()
            If Not IsNothing(BufferBitmapSez) Then BufferBitmapSez.Dispose()

            ' Cancella la cartella di lavoro temporanea con tutti i contenuti
            If Directory.Exists(ThpTempDir) Then Directory.Delete(ThpTempDir, True)

            fCAD = Nothing

        Catch ex As Exception
            MessageBox.Show(ex.Message & " ; " & MsgLoader.GetMsg(465), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    '---------------------------------------------------------
    '-----------Cancellazione file temporanei
    '----------------------------------------------------------
    Private Sub CancellaFileTemp()
        Dim entRaster As CubeDoc.CubeEntRaster = getActiveDocument.GetEntRaster()

        Dim k As Short
        Dim fname As String


        Try
            ' Chiude lo stream del file undo
            MemUndo.Close()

            ' Cancella tutti i file temporanei
            Dim dirInfo As New DirectoryInfo(ThpTempDir)
            ' This pattern also matches thundo1.tmp, which is why the undo stream is closed first.
            For Each fInfo In dirInfo.GetFiles("*.tmp")
                File.Delete(fInfo.FullName)
            Next

            ' Recupera il numero di entità raster presenti nel disegno
            Dim nEntRast As Short = entRaster.GetCount()

            ' Ciclo di scrittura dati sul file di progetto
            For k = 1 To nEntRast

                ' Scrive i dati di una entità raster
                Dim entTemp As CubeDoc.Types.RasterImage = entRaster.EntRasterByIndex(k)

                ' Raster indexes run from 1 to GetCount. Only entities with a layer above zero are
                ' released here.
                If entTemp.Layer > 0 Then

                    'Controllo se le entita raster hanno dei layer assegnati, diversamente saranno immagini temporanee da ricalcolare


                    entTemp.Bmp.Dispose()
                    ' The temp copy is named by the length of the full raster path followed by its
                    ' file name. For example, "C:\img\a.tif" (12 characters) becomes
                    ' ThpTempDir\12a.tif.
                    fname = IO.Path.Combine(ThpTempDir, entTemp.FileRaster.Length.ToString.Trim & IO.Path.GetFileName(entTemp.FileRaster))
                    If FileReady(fname) Then File.Delete(fname)
                End If
            Next

            ' Crea il file undo
            MemUndo = New BinaryWriter(File.Open(ThpTempDir & "\" & "thundo1.tmp", FileMode.Create))
            ' The undo file is recreated holding a single Int16 zero (2 bytes) and then closed, so
            ' MemUndo is left closed.
            MemUndo.Write(Convert.ToInt16(0))

            ' Chiude lo stream del file undo
            MemUndo.Close()

            ' Cancella tutti i file di poligononi temporanei
            For Each fInfo In dirInfo.GetFiles("*.tdl")
                File.Delete(fInfo.FullName)
            Next

            ' Cancella tutti i file di report temporanei
            For Each fInfo In dirInfo.GetFiles("*.rep")
                File.Delete(fInfo.FullName)
            Next

            ' Cancella tutti i file report connessione parallela
            For Each fInfo In dirInfo.GetFiles("*.txt")
                ' Every .txt file in the temp folder goes, and the report below is recreated after
                ' the Try even if a step above failed.
                File.Delete(fInfo.FullName)
            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message & MsgLoader.GetMsg(466), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        ' Crea il file per nuovo report di connessione parallela
        fname = ThpTempDir & "\" & MsgLoader.GetMsg(1400) & ".txt"
        ' Append is False, so the report is overwritten. Encoding.Default is the system ANSI code
        ' page.
        Dim objWriter As New System.IO.StreamWriter(fname, False, System.Text.Encoding.Default)
        objWriter.WriteLine("*************************************************************************")
        objWriter.WriteLine(NomeProdotto + " version " + VersionCheck.getVersion())
        objWriter.WriteLine("Copyright © 2017-2018 - Obsato Positioning (part of CalsaTo Group)   ")
        objWriter.WriteLine("*************************************************************************")
        objWriter.WriteLine(MsgLoader.GetMsg(456) & Microsoft.VisualBasic.Strings.Format(Now(), " dd/MM/yyyy"))
        objWriter.WriteLine(MsgLoader.GetMsg(457) & Microsoft.VisualBasic.Strings.Format(Now(), " HH:mm:ss"))
        objWriter.Close()
        objWriter.Dispose()

    End Sub

    Private Sub GetLineCAD()
        Dim cubeThp As CubeDoc.CubeDocument
        cubeThp = getActiveDocument

        Dim myLineTable As CubeDoc.CubeLineTable = cubeThp.GetLineTable()
        Dim myTypeLine As CubeDoc.Types.TipoLinea

        ' A missing pattern file ends the whole application through End right after the message.
        If Not File.Exists(ThpResDir & "\" & "linepatt.txt") Then
            MessageBox.Show(MsgLoader.GetMsg(467), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End
        End If

        Dim objReader As New StreamReader(ThpResDir & "\" & "linepatt.txt", System.Text.Encoding.Default)
        Dim n As Short
        Dim stringa As String
        Dim k, j As Short
        n = 0


        ' Lettura elementi che compongono il path dell'oggetto


        Try

            Do While Not objReader.EndOfStream()

                stringa = objReader.ReadLine()
                ' Fields per line: 0 type number, 1 name, 2 "p" flag, 3 TipoRacc, and 4 onward the
                ' pattern values. Lines with 4 or fewer fields are skipped silently.
                k = estrai(";", stringa)   '******k contiene il numero di parti che formano la linea
                If k > 4 Then
                    ' For "p" lines the number of pattern values (k - 4) must be a multiple of 4.
                    ' With k = 12 the 8 values pass; with k = 10 the 6 values are rejected with a
                    ' message and the line is skipped.
                    If StrEstr(2) = "p" And Not (Math.IEEERemainder(k - 4, 4) = 0) Then
                        MessageBox.Show(MsgLoader.GetMsg(468), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Continue Do
                    End If

                    myTypeLine = myLineTable.AddNewLineType()
                    ' The pattern holds k - 4 values, indexed 0 to k - 5.
                    ReDim myTypeLine.Pattern(0 To k - 5)

                    ' identifico se è una linea di sistema
                    If CDbl(StrEstr(0)) > 16 Then
                        'passiamo a lingua corrente da sistema locale windows
                        Select Case StrEstr(1)
                            Case "Linea bosco (abeti)"
                                StrEstr(1) = MsgLoader.GetMsg(1504)
                            Case "Linea dir. (frecce)"
                                StrEstr(1) = MsgLoader.GetMsg(1505)
                            Case "Palude"
                                StrEstr(1) = MsgLoader.GetMsg(1506)
                            Case "Linea elettrica"
                                StrEstr(1) = MsgLoader.GetMsg(1507)
                            Case "Gasdotto"
                                StrEstr(1) = MsgLoader.GetMsg(1508)
                            Case "Ferrovia"
                                StrEstr(1) = MsgLoader.GetMsg(1509)
                            Case "Onde"
                                StrEstr(1) = MsgLoader.GetMsg(1510)
                            Case "Zig Zag"
                                StrEstr(1) = MsgLoader.GetMsg(1511)
                            Case "Muro in muratura"
                                StrEstr(1) = MsgLoader.GetMsg(1512)
                            Case "Muro a secco"
                                StrEstr(1) = MsgLoader.GetMsg(1513)
                            Case "Muro di sostegno"
                                StrEstr(1) = MsgLoader.GetMsg(1514)
                            Case "Rete metallica"
                                StrEstr(1) = MsgLoader.GetMsg(1515)
                            Case "Siepe"
                                StrEstr(1) = MsgLoader.GetMsg(1516)


                            Case Else
                                StrEstr(1) = StrEstr(1)
                        End Select

                    End If

                    myTypeLine.Nome = StrEstr(1)
                    ' A type number that does not convert to Int16 throws into the Catch, which
                    ' ends reading of all following lines.
                    myTypeLine.Tipo = Convert.ToInt16(StrEstr(0))
                    If StrEstr(2) = "p" Then
                        myTypeLine.MultiCaps = True
                    Else
                        myTypeLine.MultiCaps = False
                    End If
                    myTypeLine.TipoRacc = Convert.ToInt16(StrEstr(3))

                    For j = 0 To k - 5
                        ' Val accepts only "." as the decimal separator, so "2,5" is rewritten to
                        ' "2.5" before conversion.
                        myTypeLine.Pattern(j) = Val(StrEstr(j + 4).Replace(",", "."))
                    Next

                    n = n + 1
                End If

            Loop

        Catch
            ' Line types added before the failing line remain in the table.
            MessageBox.Show(MsgLoader.GetMsg(469), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        objReader.Close()
        objReader.Dispose()

    End Sub


End Class
