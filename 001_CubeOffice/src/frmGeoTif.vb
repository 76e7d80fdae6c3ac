''' <summary>
''' Georeferences a list of photos as GeoTIFF files. Scale, coordinate mode, anchor position and
''' coordinate-system name are read from a state file on load, edited through the form's controls
''' and written back on closing. The forward button copies the controls into the same fields, then
''' calls ConversioneGeoTiff once per listed photo. Each call takes the pixel size and top-left
''' corner from those fields and from the public coordinate arrays at the photo's index, writes a
''' sidecar file, and runs external converters through Shell. The public arrays must follow the
''' order of lst_listaFoto.
''' </summary>
Public Class frmGeoTif

    ''' <summary>
    ''' Pixel size. In cartesian mode it is used as is, in the units of Est/Nord. In geographic mode
    ''' it is converted to degrees. On load, a value of zero or below becomes 0.1.
    ''' </summary>
    Private ScalaGeoTif As Double
    ''' <summary>
    ''' The value 1 selects Latitudine/Longitudine. Any other value makes the conversion use
    ''' Est/Nord.
    ''' </summary>
    Private CoordinateGeoTif As Integer
    ''' <summary>
    ''' Which point of the image the stored coordinates refer to: 0 centre, 1 top-left, 2 top-right,
    ''' 3 bottom-left, 4 bottom-right. These are the offsets applied in ConversioneGeoTiff and match
    ''' PosizioneCheck.
    ''' </summary>
    Private PosizioneGeoTif As Integer
    ''' <summary>
    ''' The value "None" selects a plain world file. Any other name is written into the GeoTIFF key
    ''' listing as ProjectedCSTypeGeoKey.
    ''' </summary>
    Private CSGeotif As String
    Private Noclick As Boolean
    ''' <summary>
    ''' Per-photo coordinates, indexed like lst_listaFoto: photo k uses element k-1. If an array is
    ''' missing or too short, that photo's conversion throws and counts as an error.
    ''' </summary>
    Public Est() As Double
    Public Nord() As Double
    Public Latitudine() As Double
    Public Longitudine() As Double

    Private Sub FormGeoTif_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ApplicaMessaggi()
        'Aggiorna parametri
        Noclick = True
        ' The state file holds four lines: scale, coordinate mode, position and coordinate-system
        ' name, in the order FormClosing writes them. Val turns unreadable text into 0, which the
        ' checks below map to defaults.
        Dim nomefilestato As String = GetDataFolder() & "WPhotoGT.txt"
        If IO.File.Exists(nomefilestato) Then
            Try
                Dim fstato As New IO.StreamReader(nomefilestato, System.Text.Encoding.Default)
                Try
                    ScalaGeoTif = Val(fstato.ReadLine())
                    CoordinateGeoTif = CInt(Val(fstato.ReadLine()))
                    PosizioneGeoTif = CInt(Val(fstato.ReadLine()))
                    CSGeotif = fstato.ReadLine()
                Catch ex As Exception
                End Try
                fstato.Close()
                fstato.Dispose()
            Catch ex As Exception
            End Try
        End If
        LabelScala.Text = MsgLoader.GetMsg(15512) & " 1:"
        ' Defaults are set first, so a stored mode or position outside the known cases still
        ' leaves a button checked.
        RadioButtonC.Checked = True
        RadioButtonCentro.Checked = True
        If ScalaGeoTif <= 0 Then
            ScalaGeoTif = 0.1
        End If
        TextBoxScala.Text = MyOutFormat(ScalaGeoTif, "0.##########", 0)
        ' Only 0 and 1 are mapped here. Any other stored value keeps the cartesian default.
        If CoordinateGeoTif = 0 Then
            RadioButtonC.Checked = True
        End If
        If CoordinateGeoTif = 1 Then
            RadioButtonG.Checked = True
        End If
        PosizioneCheck()
        '
        ComboBoxCS.Items.Clear()
        ' "None" always comes first. The names from CTS.txt, one per line, are sorted and appended
        ' after it.
        ComboBoxCS.Items.Add("None")
        Dim nomefilects As String = GetDataFolder() & "CTS.txt"
        If IO.File.Exists(nomefilects) Then
            Try
                Dim fcts As New IO.StreamReader(nomefilects, System.Text.Encoding.Default)
                Dim S As String
                Dim Vsort As New ArrayList
                Try
                    Do Until fcts.EndOfStream()
                        S = fcts.ReadLine()
                        If S IsNot Nothing Then Vsort.Add(S)
                    Loop
                Catch ex As Exception
                End Try
                Vsort.Sort()
                For k As Integer = 1 To Vsort.Count
                    ComboBoxCS.Items.Add(Vsort(k - 1))
                Next k
                fcts.Close()
                fcts.Dispose()
            Catch ex As Exception
            End Try
        End If
        ' An empty or unread saved name falls back to "None", which shows the plain world-file
        ' choice.
        If CSGeotif = "" Then
            CSGeotif = "None"
        End If
        ComboBoxCS.Text = CSGeotif
        '
        Noclick = False

    End Sub
    ''' <summary>
    ''' Checks the radio button and sets the caption that match PosizioneGeoTif. Values outside 0–4
    ''' change nothing.
    ''' </summary>
    Public Sub PosizioneCheck()
        Select Case PosizioneGeoTif
            Case 0
                RadioButtonCentro.Checked = True
                lbl_dove.Text = MsgLoader.GetMsg(15507)
            Case 1
                RadioButtonAltoSx.Checked = True
                lbl_dove.Text = MsgLoader.GetMsg(15514)
            Case 2
                RadioButtonAltoDx.Checked = True
                lbl_dove.Text = MsgLoader.GetMsg(15515)
            Case 3
                RadioButtonBassoSx.Checked = True
                lbl_dove.Text = MsgLoader.GetMsg(15516)
            Case 4
                RadioButtonBassoDx.Checked = True
                lbl_dove.Text = MsgLoader.GetMsg(15517)
        End Select
    End Sub
    Private Sub FormGeoTif_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

        Dim whitebrush As New SolidBrush(Color.White)

        ' Paints a white band 60 pixels tall with the icon. The instruction label gets the same
        ' colour so it blends into the band.
        e.Graphics.FillRectangle(whitebrush, 0, 0, Me.ClientRectangle.Width, 60)
        lbl_istruz.BackColor = whitebrush.Color
        e.Graphics.DrawImage(My.Resources.rasteron32, 10, 4, 40, 40)
        whitebrush.Dispose()

    End Sub
    Private Sub btnAnnulla_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAnnulla.Click

        Me.Close()
        Me.Dispose()

    End Sub '0
    Private Sub btnAvanti_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAvanti.Click

        ' Converte la foto in GeoTiff
        Try
            ScalaGeoTif = Val(TextBoxScala.Text)
        Catch ex As Exception
            MessageBox.Show(MsgLoader.GetMsg(15518), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Exit Sub
        End Try
        If RadioButtonC.Checked Then
            CoordinateGeoTif = 10
        End If
        If RadioButtonG.Checked Then
            CoordinateGeoTif = 1
        End If
        If RadioButtonCentro.Checked Then PosizioneGeoTif = 0
        If RadioButtonAltoSx.Checked Then PosizioneGeoTif = 1
        If RadioButtonAltoDx.Checked Then PosizioneGeoTif = 2
        If RadioButtonBassoSx.Checked Then PosizioneGeoTif = 3
        If RadioButtonBassoDx.Checked Then PosizioneGeoTif = 4
        CSGeotif = "None"
        Try
            CSGeotif = ComboBoxCS.Text
        Catch ex As Exception
        End Try

        ' Converte le foto in GeoTiff
        lst_geotif.Items.Clear()
        ' Photos are passed by 1-based index. Failures are only counted, and their output names
        ' are left out of lst_geotif.
        Dim Nerr As Integer = 0
        Dim Fototif As String = ""
        For k As Integer = 1 To lst_listaFoto.Items.Count

            If ConversioneGeoTiff(k, Fototif) Then
                lst_geotif.Items.Add(Fototif)
            Else
                Nerr += 1
            End If

        Next

        If Nerr > 0 Then
            lbl_errore.Text = MsgLoader.GetMsg(15519) & " " & Nerr.ToString()
        End If

    End Sub '0
    ''' <summary>
    ''' Converts photo i (1-based). It returns True with FotoTif set to the output path, or False if
    ''' any step throws. The steps run in order: read the image size, delete old outputs, write the
    ''' sidecar, run conv and then geotifcp, and replace the .tif with geotifcp's result. Shell exit
    ''' codes are not checked. A geotifcp failure only shows up as the missing temp file at the copy
    ''' step.
    ''' </summary>
    Public Function ConversioneGeoTiff(ByVal i As Integer, ByRef FotoTif As String) As Boolean

        ' geotifcp takes the name of its output as it is, so the folder goes with this system's
        ' separator.
        Dim DataDir As String = GetDataFolder().Replace("\", IO.Path.DirectorySeparatorChar)
        Dim Photofile As String

        Photofile = CStr(lst_listaFoto.Items(i - 1))
        Cursor = Cursors.WaitCursor
        Try
            ' The bitmap is opened only for its pixel size and disposed at once, so the file is
            ' not held while the converters run.
            Dim bitmap1 As New System.Drawing.Bitmap(Photofile)
            Dim Larg As Integer = bitmap1.Width
            Dim Alt As Integer = bitmap1.Height
            bitmap1.Dispose()

            lbl_errore.Text = ""

            ' elimina file eventuali preesistenti
            FotoTif = Replace(Photofile, ".jpg", ".tif", , , CompareMethod.Text)
            If IO.File.Exists(FotoTif) Then
                IO.File.Delete(FotoTif)
            End If
            Dim pic1 As String = Photofile
            Dim pic2 As String = FotoTif

            Dim picout As String
            picout = pic2
            ' The temp file is deleted first. Otherwise, if geotifcp writes nothing, a leftover
            ' from an earlier photo would be copied as this photo's result.
            Dim picout2 As String = DataDir & "geo_abc.tif"
            If IO.File.Exists(picout2) Then
                IO.File.Delete(picout2)
            End If
            ' definizione del nome del World file  
            Dim NomeWorldFile As String
            ' The .tfw is the six-line world file read by geotifcp -e. The .txt holds a tag
            ' listing read by geotifcp -g.
            If CSGeotif = "None" Then
                NomeWorldFile = Replace(picout, ".tif", ".tfw")
            Else
                NomeWorldFile = Replace(picout, ".tif", ".txt")
            End If

            ' definizione del World file 
            ' Without a byte order mark (Mono's default encoding writes one), which geotifcp cannot
            ' parse.
            Dim WorldFile As New IO.StreamWriter(NomeWorldFile, False, New System.Text.UTF8Encoding(False))
            Dim Scala As Double = ScalaGeoTif
            Dim ScalaY As Double = ScalaGeoTif
            Dim Est1, Nord1 As Double
            If CoordinateGeoTif = 1 Then
                Dim deltalat As Double = 1.0# / 60 / 60 / 1000
                Dim deltalong As Double = 1.0# / 60 / 60 / 1000
                Dim DxLat As Double
                Dim DxLong As Double
                ' Worked example: suppose DxLat came back as 0.025 m. A scale of 0.1 then becomes
                ' 0.1 × (1/3,600,000) / 0.025 ≈ 1.11e-6 degree per pixel.
                CalcolaArcoSecondo(Latitudine(i - 1), Longitudine(i - 1), deltalong, deltalat, DxLat, DxLong)
                ' deltalat and deltalong are one thousandth of an arc second (1/3,600,000 degree).
                ' DxLat is the east metres of deltalong and DxLong the north metres of deltalat, so
                ' each axis gets its pixel size in degrees.
                Scala = Scala * deltalong / DxLat
                ScalaY = ScalaY * deltalat / DxLong
                ' In geographic mode, longitude is the X (east) value and latitude the Y (north)
                ' value.
                Est1 = Longitudine(i - 1)
                Nord1 = Latitudine(i - 1)
            Else
                Est1 = Est(i - 1)
                Nord1 = Nord(i - 1)
            End If
            '
            ' esplicita la posizione del centro della mappa
            Dim posizione As Integer = PosizioneGeoTif
            ' Moves the anchor to the top-left corner, which both output formats use. Rows run
            ' south, so the top edge lies Alt × ScalaY north of a bottom anchor. Example: a 4000 ×
            ' 3000 photo at 0.1, anchored at the centre, gives Est1 − 200 and Nord1 + 150.
            ' Position 1 is already the top-left corner.
            If PosizioneGeoTif = 3 Then Nord1 += Alt * ScalaY
            If PosizioneGeoTif = 2 Then Est1 -= Larg * Scala
            If PosizioneGeoTif = 4 Then Est1 -= Larg * Scala : Nord1 += Alt * ScalaY
            If PosizioneGeoTif = 0 Then Est1 -= Larg / 2 * Scala : Nord1 += Alt / 2 * ScalaY
            '
            Dim Est2, Nord2, FormatoCoord, FormatoPixel As String
            ' Degrees need 8 decimals for positions. Cartesian values use 4 decimals for both
            ' positions and pixel sizes.
            If CoordinateGeoTif = 1 Then
                FormatoCoord = "0.00000000"
                ' A pixel in degrees is a few tenths of a millionth: 12 decimals keep its digits.
                FormatoPixel = "0.000000000000"
            Else
                FormatoCoord = "0.0000"
                FormatoPixel = FormatoCoord
            End If
            Est2 = MyOutFormat(Est1, FormatoCoord, 0)
            Nord2 = MyOutFormat(Nord1, FormatoCoord, 0)
            If CSGeotif = "None" Then
                ' World file order: X pixel size, two rotation terms of 0, Y pixel size negated
                ' because rows run south, then X and Y of the top-left corner.
                WorldFile.WriteLine(MyOutFormat(Scala, FormatoPixel, 0))
                WorldFile.WriteLine("0")
                WorldFile.WriteLine("0")
                WorldFile.WriteLine(MyOutFormat(-ScalaY, FormatoPixel, 0))
                WorldFile.WriteLine(Est2)
                WorldFile.WriteLine(Nord2)
                WorldFile.Close()
            Else
                WorldFile.WriteLine("Geotiff_Information:")
                WorldFile.WriteLine("   Version: 1")
                WorldFile.WriteLine("   Key_Revision: 1.0")
                WorldFile.WriteLine("Tagged_Information:")
                ' The tie point maps raster point (0,0,0) to model point (Est2, Nord2, 0). PadLeft
                ' keeps the listing's column layout.
                WorldFile.WriteLine("                ModelTiepointTag(2, 3)")
                WorldFile.WriteLine("         0                0                0                ")
                WorldFile.WriteLine(Est2.PadLeft(14, " "c) & Space(3) & Nord2.PadLeft(14, " "c) & "           0                ")
                WorldFile.WriteLine("                ModelPixelScaleTag(1, 3)")
                ' X and Y pixel sizes, equal for cartesian coordinates. Z scale is 0.
                WorldFile.WriteLine(MyOutFormat(Scala, FormatoPixel, 0).PadLeft(14, " "c) & Space(2) & MyOutFormat(ScalaY, FormatoPixel, 0).PadLeft(14, " "c) & "           0                ")
                WorldFile.WriteLine("      End_Of_Tags.")
                WorldFile.WriteLine("Keyed_Information:")
                WorldFile.WriteLine("      GTModelTypeGeoKey (Short,1): ModelTypeProjected")
                WorldFile.WriteLine("      GTRasterTypeGeoKey (Short,1): RasterPixelIsArea")
                WorldFile.WriteLine("      GeogLinearUnitsGeoKey (Short,1): Linear_Meter")
                WorldFile.WriteLine("      GeogAngularUnitsGeoKey (Short,1): Angular_Degree")
                ' The combo text is inserted as typed or chosen, with no check against the CTS.txt
                ' names.
                WorldFile.WriteLine("      ProjectedCSTypeGeoKey (Short,1): " & CSGeotif)
                WorldFile.WriteLine("      End_Of_Keys.")
                WorldFile.WriteLine("   End_Of_Geotiff.")
                WorldFile.Close()
            End If
            '
            ' Converte il file
            Dim Arg1 As String = "conv """ & pic1 & """ -t --o """ & pic2 & """"
            Shell(Arg1, AppWinStyle.Hide, True, -1)
            If CSGeotif = "None" Then
                ' geotifcp applies the sidecar to the plain TIFF and writes the georeferenced copy
                ' to the temp file in the data folder.
                Arg1 = "geotifcp -e """ & NomeWorldFile & """ """ & FotoTif & """ """ & picout2 & """"
            Else
                Arg1 = "geotifcp -g """ & NomeWorldFile & """ """ & FotoTif & """ """ & picout2 & """"
            End If
            Shell(Arg1, AppWinStyle.Hide, True, -1)

            'Crea nuovo file
            If IO.File.Exists(FotoTif) Then
                IO.File.Delete(FotoTif)
            End If
            IO.File.Copy(picout2, FotoTif)
            'elimina file temporanei
            If IO.File.Exists(picout2) Then
                IO.File.Delete(picout2)
            End If
            If IO.File.Exists(NomeWorldFile) Then
                IO.File.Delete(NomeWorldFile)
            End If
            '
            Cursor = Cursors.Default
            ConversioneGeoTiff = True

        Catch ex As Exception
            Cursor = Cursors.Default
            ConversioneGeoTiff = False
        End Try

    End Function '0
    Private Sub frmGeoTif_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing

        'Salva parametri
        Dim nomefilestato As String = GetDataFolder() & "WPhotoGT.txt"
        Try
            Dim fstato As New IO.StreamWriter(nomefilestato, False, System.Text.Encoding.Default)
            Try
                fstato.WriteLine(MyOutFormat(ScalaGeoTif, "0.##########", 0))
                fstato.WriteLine(CoordinateGeoTif.ToString)
                fstato.WriteLine(PosizioneGeoTif.ToString)
                fstato.WriteLine(CSGeotif)
            Catch ex As Exception
            End Try
            fstato.Close()
            fstato.Dispose()
        Catch ex As Exception
        End Try

    End Sub '0

    ''' <summary>
    ''' The radio handlers keep PosizioneGeoTif and the caption in step with the user's choice. Only
    ''' the newly checked button acts, because the button being unchecked also raises
    ''' CheckedChanged.
    ''' </summary>
    Private Sub RadioButtonAltoSx_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonAltoSx.CheckedChanged
        If Noclick Then Exit Sub
        If (RadioButtonAltoSx.Checked) Then
            lbl_dove.Text = MsgLoader.GetMsg(15514)
            PosizioneGeoTif = 1
        End If
    End Sub
    Private Sub RadioButtonAltoDx_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonAltoDx.CheckedChanged
        If Noclick Then Exit Sub
        If (RadioButtonAltoDx.Checked) Then
            lbl_dove.Text = MsgLoader.GetMsg(15515)
            PosizioneGeoTif = 2
        End If
    End Sub
    Private Sub RadioButtonCentro_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonCentro.CheckedChanged
        If Noclick Then Exit Sub
        If (RadioButtonCentro.Checked) Then
            lbl_dove.Text = MsgLoader.GetMsg(15507)
            PosizioneGeoTif = 0
        End If
    End Sub
    Private Sub RadioButtonBassoSx_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonBassoSx.CheckedChanged
        If Noclick Then Exit Sub
        If (RadioButtonBassoSx.Checked) Then
            lbl_dove.Text = MsgLoader.GetMsg(15516)
            PosizioneGeoTif = 3
        End If
    End Sub
    Private Sub RadioButtonBassoDx_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonBassoDx.CheckedChanged
        If Noclick Then Exit Sub
        If (RadioButtonBassoDx.Checked) Then
            lbl_dove.Text = MsgLoader.GetMsg(15517)
            PosizioneGeoTif = 4
        End If
    End Sub

    ''' <summary>
    ''' Loads localized captions by message number. Load later replaces LabelScala with message
    ''' 15512 followed by " 1:".
    ''' </summary>
    Private Sub ApplicaMessaggi()

        lbl_istruz.Text = MsgLoader.GetMsg(15501)
        btnAnnulla.Text = MsgLoader.GetMsg(15502)
        btnAvanti.Text = MsgLoader.GetMsg(15503)
        RadioButtonC.Text = MsgLoader.GetMsg(15504)
        RadioButtonG.Text = MsgLoader.GetMsg(15505)
        GroupBoxOrigine.Text = MsgLoader.GetMsg(15506)
        lbl_dove.Text = MsgLoader.GetMsg(15507)
        LabelScala.Text = MsgLoader.GetMsg(15508)
        lbl_listaFoto.Text = MsgLoader.GetMsg(15509)
        lbl_ListafotoG.Text = MsgLoader.GetMsg(15510)
        Text = MsgLoader.GetMsg(15511)

    End Sub

End Class
