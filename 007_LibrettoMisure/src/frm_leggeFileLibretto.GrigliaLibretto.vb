' Loads ellipsoid parameters from an SQLite database into a combo box and into the parallel arrays
' asse and Schiacciamento. It also copies the option controls into shared globals and saved
' settings, opens a .cubefbk field book, and fills DataGridViewMisure from the FieldBook station
' array. RicalcolaMedie removes manually inserted points, recomputes the means, writes a two-part
' temporary report, and then rebuilds the grid through MetteLibrettoInGriglia. IndGriglia maps
' each grid row back to its 1-based station and point, so it is refilled together with the grid.
' Noclick is held True while the ellipsoid list is refilled.
Imports System.IO
Imports ArchPuntoBase
Imports ArchPunti
Imports ZalvoroFileTools
Imports ZalvoroWindowsTools
Imports System.Runtime.InteropServices
Imports ZalvoroClassiMisure
Imports ZalvoroDateTime
Imports ZalvoroRegistry
Imports ZalvoroTextFiles
Imports ZalvoroTopography
Imports ZalvoroLibrarian
Imports AppShared
Imports CubeDoc
Imports CubeDoc.Types
Imports RefSystemDatum


Partial Public Class frm_leggeFileLibretto
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Index 0 of the combo ("Null") is paired with a fixed axis and flattening, and each database
	''' row then appends one item and one array slot. Because of this, combo index n always matches
	''' asse(n) and Schiacciamento(n). If the database file is missing, the method returns at once
	''' and leaves the combo, the arrays and Noclick untouched.
	''' </summary>
	Public Sub Leggeellissoidi()

		Dim filepath As String = DefaultResDir & "ReferenceSystemsData.db3"

		If Not File.Exists(filepath) Then
			Return
		End If

		Dim connectionString As String = "Data Source= " & filepath & ";Version=3"
		Dim m_dbConnection As SQLite.SQLiteConnection = New SQLite.SQLiteConnection()
		Dim command As SQLite.SQLiteCommand = New SQLite.SQLiteCommand
		Dim reader As SQLite.SQLiteDataReader
		Dim monosim As String
		Dim i As Integer

		m_dbConnection.ConnectionString = connectionString
		m_dbConnection.Open()

		command.Connection = m_dbConnection
		monosim = "Select * FROM Ellipsoides;"

		command.CommandText = monosim

		reader = command.ExecuteReader()

		Dim ellissoide As String
		i = 0
		Noclick = True

		ComboBoxEllissoidi.Items.Clear()
		ComboBoxEllissoidi.Items.Add("Null")

		' ReDim Preserve to size 0 keeps only the first element, so any earlier entries are
		' dropped before the rows are appended.
		ReDim Preserve asse(0)
		asse(0) = 6378137 ' ERS89
		ReDim Preserve Schiacciamento(0)
		Schiacciamento(0) = 298.257223563 ' ERS89
		'ricerca dei dati degli ellissoidi sulla base dati appunti

		Do While True
			Try
				' The Boolean returned by Read is not checked. The loop ends when a row has an
				' empty ID or when reading a column throws past the last row, and the Catch turns
				' that exception into Exit Do.
				reader.Read()

				If CStr(reader.Item(reader.GetOrdinal("ID"))) = "" Then
					Exit Do
				End If

				ellissoide = reader.Item(reader.GetOrdinal("NAME"))
				ComboBoxEllissoidi.Items.Add(ellissoide)
				i += 1
				ReDim Preserve asse(i)
				' Val parses the leading numeric part of the value, and text with no number gives
				' 0.
				asse(i) = Val(reader.Item(reader.GetOrdinal("AXIS")))
				ReDim Preserve Schiacciamento(i)
				Schiacciamento(i) = Val(reader.Item(reader.GetOrdinal("FLAT")))
			Catch ex As Exception
				Exit Do
			End Try
		Loop
		' Close when done.
		reader.Close()
		m_dbConnection.Close()

		' When no ellipsoid name is set yet, "WGS 84" is used. If that name is not among the combo
		' items, AsseMaggiore and Flat keep their previous values.
		If NomeEllissoide = "" Then
			NomeEllissoide = "WGS 84"
		End If
		ComboBoxEllissoidi.Text = NomeEllissoide
		' The loop is 1-based, so i - 1 is the shared index into the items and both arrays. For
		' example, a match at the third item takes asse(2) and Schiacciamento(2).
		For i = 1 To ComboBoxEllissoidi.Items.Count
			If NomeEllissoide = ComboBoxEllissoidi.Items.Item(i - 1) Then
				AsseMaggiore = asse(i - 1)
				Flat = Schiacciamento(i - 1)
				Exit For
			End If
		Next i
		Noclick = False
	End Sub

	''' <summary>
	''' Snapshots the current detail-point style globals into their _1 counterparts, so the copies
	''' stay unchanged if the originals are changed later.
	''' </summary>
	Public Sub DuplivaVariabili()
		LayerPunto_1 = LayerPunto
		NomeFontPunto_1 = NomeFontPunto
		HFontPunto_1 = HFontPunto
		offDxp_1 = offDxp
		offDyp_1 = offDyp
		ColoreTxtPunto_1 = ColoreTxtPunto
		ColoreSimbPunto_1 = ColoreSimbPunto
		DimSimbPunto_1 = DimSimbPunto
		RotSimbPunto_1 = RotSimbPunto
		SimboloPunto_1 = SimboloPunto
	End Sub

	''' <summary>
	''' Returns False after showing a message if any step throws. Steps that had already run, such
	''' as creating layers or storing globals, are not undone, and My.Settings.Save is reached only
	''' if every earlier step succeeded.
	''' </summary>
	Public Function GetValori() As Boolean

		Try


			RappresentazioneAngolare = listRappresentazioneAngolare.Text
			' Only the first item of the angle list selects FullDegrees. Any other text, including
			' an empty one, selects Seconds.
			If RappresentazioneAngolare = listRappresentazioneAngolare.Items.Item(0) Then
				ComeRappresento = enAngleFormat.FullDegrees
			Else
				ComeRappresento = enAngleFormat.Seconds
			End If
			NomeEllissoide = ComboBoxEllissoidi.Text
			' Commas are turned into dots because Val only accepts a dot as the decimal separator,
			' so "45,5" becomes 45.5 and not 45.
			LatitudineApprossimata = Val(Replace(TextBoxLatitudine.Text, ",", "."))
			' Runs after the latitude is stored, and the RaggioSferaLocale value it leaves is
			' shown in TextBoxSferaLocale.
			CalcolaSferaLocale()
			TextBoxSferaLocale.Text = MyOutFormat(RaggioSferaLocale, "0.000", 0)

			NumeroSimboloNoto = listSimbNoti.SelectedIndex
			NumeroSimboloStaz = listSimbStazionni.SelectedIndex
			NumeroSimboloDet = listSimbDett.SelectedIndex
			Dec_LO = ListDecLO.Text
			Dec_LV = ListDecLV.Text
			Dec_DT = ListDecDT.Text
			Dec_HP = ListDecHP.Text
			Dec_ECC = ListDecECC.Text
			Dec_TP = ListDecTP.Text
			Dec_Coord = ListDecCoord.Text
			Dec_Quota = ListDecQuota.Text
			Dec_Sec = ListDecSecondi.Text
			ConsideraTempPress = CheckBoxTemperaturaPressione.Checked
			DistanzaSferica = CheckBoxSfericitàDistanze.Checked
			DislivelloSferico = CheckBoxSfericitàDislivelli.Checked
			ConsideraRifrazione = CheckBoxRifrazione.Checked
			DistanzaLivelloMare = RadioButtonLivelloMare.Checked
			RifrazioneAtmosferica = Val(Replace(TextBoxRifrazione.Text, ",", "."))
			QuotaMediaLavoro = Val(Replace(TextBoxQuotaMedia.Text, ",", "."))
			Dim LOt As Double = Val(Replace(TextBoxTolleranzaLO.Text, ",", "."))
			Dim LVt As Double = Val(Replace(TextBoxTolleranzaLV.Text, ",", "."))
			' Worked example: a tolerance of 30 typed in seconds is stored as 30 / 324000 * 100 ≈
			' 0.00926.
			If RappresentazioneAngolare = listRappresentazioneAngolare.Items.Item(1) Then
				'### le tolleranze LO e LV sono espresse in *g
				'### quindi se sono espresse in secondi va moltiplicato per 100/324000
				LOt = LOt / 324000 * 100
				LVt = LVt / 324000 * 100
			End If
			TolleranzaLO = LOt
			TolleranzaLV = LVt
			TolleranzaDT = Val(Replace(TextBoxTolleranzaDT.Text, ",", "."))
			TolleranzaEN = Val(Replace(TextBoxTollCoordinate.Text, ",", "."))
			TolleranzaQt = Val(Replace(TextBoxTollQuota.Text, ",", "."))

			NomeFonteTXT = lbl_font.Text
			DimSimboliTopo = Val(Replace(txtDimSimbolo.Text, ",", "."))
			DimTestiFonte = Val(Replace(txtDimFont.Text, ",", "."))
			LayerPuntiNoti = lstLayerNoti.Text
			LayerPuntiStazione = lstLayerStaz.Text
			LayerPuntiDet = lstLayerDett.Text

			' Each layer name is matched against the list by its text, and the last matching item
			' wins. A name with no match leaves the existing id unchanged.
			For i As Integer = 1 To ListBoxLayer.Items.Count
				Dim PIDLayer As ListBoxItemWithID = ListBoxLayer.Items.Item(i - 1)
				If LayerPuntiNoti = PIDLayer.text Then LayerNoto = PIDLayer.id
				If LayerPuntiStazione = PIDLayer.text Then LayerStazione = PIDLayer.id
				If LayerPuntiDet = PIDLayer.text Then LayerPunto = PIDLayer.id
			Next

			' A negative id means no layer is known, so a layer with the chosen name is added to
			' mDoc and its returned index becomes the id.
			If LayerPunto < 0 Then LayerPunto = mDoc.GetLayers().AddNewLayerAndGetIndex(LayerPuntiDet)
			If LayerNoto < 0 Then LayerNoto = mDoc.GetLayers().AddNewLayerAndGetIndex(LayerPuntiNoti)
			If LayerStazione < 0 Then LayerStazione = mDoc.GetLayers().AddNewLayerAndGetIndex(LayerPuntiStazione)
			' The colour values are read as numbers from the label text, and a label with no
			' number gives 0.
			colorePuntiNoti = Val(lbl_colore_puntinoti.Text)
			colorePuntiStazione = Val(lbl_colore_puntistazione.Text)
			colorePuntiDet = Val(lbl_colore_puntidettaglio.Text)
			coloreTestiFonte = Val(lbl_colore_txt.Text)

			' Settings are written only after every global has been filled above, so a failure
			' earlier in the Try block saves nothing.
			My.Settings.RappresentazioneAngolare = VarGlobal.RappresentazioneAngolare
			My.Settings.NomeEllissoide = VarGlobal.NomeEllissoide
			My.Settings.LatitudineApprossimata = VarGlobal.LatitudineApprossimata

			My.Settings.NomeSimboloNoto = VarGlobal.NumeroSimboloNoto
			My.Settings.NomeSimboloStaz = VarGlobal.NumeroSimboloStaz
			My.Settings.NomeSimboloDet = VarGlobal.NumeroSimboloDet

			My.Settings.Dec_LO = VarGlobal.Dec_LO
			My.Settings.Dec_LV = VarGlobal.Dec_LV
			My.Settings.Dec_DT = VarGlobal.Dec_DT
			My.Settings.Dec_HP = VarGlobal.Dec_HP
			My.Settings.Dec_Ecc = VarGlobal.Dec_ECC
			My.Settings.Dec_TP = VarGlobal.Dec_TP
			My.Settings.Dec_Coord = VarGlobal.Dec_Coord
			My.Settings.Dec_Quota = VarGlobal.Dec_Quota
			My.Settings.Dec_Sec = VarGlobal.Dec_Sec

			My.Settings.ConsideraTempPress = VarGlobal.ConsideraTempPress
			My.Settings.DistanzaSferica = VarGlobal.DistanzaSferica
			My.Settings.DislivelloSferico = VarGlobal.DislivelloSferico
			My.Settings.ConsideraRifrazione = VarGlobal.ConsideraRifrazione
			My.Settings.DistanzaLivelloMare = VarGlobal.DistanzaLivelloMare
			My.Settings.RifrazioneAtmosferica = VarGlobal.RifrazioneAtmosferica
			My.Settings.QuotaMediaLavoro = VarGlobal.QuotaMediaLavoro
			My.Settings.TolleranzaLO = VarGlobal.TolleranzaLO
			My.Settings.TolleranzaLV = VarGlobal.TolleranzaLV
			My.Settings.TolleranzaDT = VarGlobal.TolleranzaDT
			My.Settings.TolleranzaEN = VarGlobal.TolleranzaEN
			My.Settings.TolleranzaQt = VarGlobal.TolleranzaQt

			My.Settings.NomeFonteTXT = VarGlobal.NomeFonteTXT
			My.Settings.DimSimboliTopo = VarGlobal.DimSimboliTopo
			My.Settings.DimTestiFonte = VarGlobal.DimTestiFonte

			My.Settings.LayerPuntiNoti = LayerPuntiNoti
			My.Settings.LayerPuntiStazione = LayerPuntiStazione
			My.Settings.LayerPuntiDet = LayerPuntiDet

			My.Settings.colorePuntiNoti = VarGlobal.colorePuntiNoti
			My.Settings.colorePuntiStazione = VarGlobal.colorePuntiStazione
			My.Settings.colorePuntiDet = VarGlobal.colorePuntiDet
			My.Settings.coloreTestiFonte = VarGlobal.coloreTestiFonte
			My.Settings.Save()

			VarGlobal.ColoreSimbPunto = colorePuntiDet
			NomeFontPunto = NomeFonteTXT
			ColoreTxtPunto = coloreTestiFonte
			DimSimbPunto = DimSimboliTopo
			RotSimbPunto = 0
			HFontPunto = VarGlobal.DimTestiFonte
			SimboloPunto = VarGlobal.NumeroSimboloDet
			' The label offsets scale with the symbol size. A size of 2 gives offDxp = 1.1 and
			' offDyp ≈ 0.667.
			offDxp = DimSimbPunto / 2 * 1.1
			offDyp = DimSimbPunto / 3

			' The station style is derived from the station colour and symbol in the same way as
			' the detail-point style above.
			VarGlobal.ColoreSimbStazioene = VarGlobal.colorePuntiStazione
			VarGlobal.NomeFontStazione = VarGlobal.NomeFonteTXT
			VarGlobal.ColoreTxtStazione = VarGlobal.coloreTestiFonte
			VarGlobal.DimSimbStazione = VarGlobal.DimSimboliTopo
			VarGlobal.RotSimbStazione = 0
			VarGlobal.HFontStazione = VarGlobal.DimTestiFonte
			VarGlobal.SimboloStazione = VarGlobal.NumeroSimboloStaz
			VarGlobal.offDxs = VarGlobal.DimSimbStazione / 2 * 1.1
			VarGlobal.offDys = VarGlobal.DimSimbStazione / 3
		Catch ex As Exception
			MessageBox.Show(MsgLoader.GetMsg(15518), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			Return False
		End Try
		Return True
	End Function


	''' <summary>
	''' On OK the file is read with LeggeLibretto before its path is split.
	''' </summary>
	Public Sub ChiamaLibretto()
		Dim o As New OpenFileDialog()
		o.FileName = ""
		o.Filter = MsgLoader.GetMsg(40070) + " (*.cubefbk)|*.cubefbk"
		o.FilterIndex = 0

		If o.ShowDialog() = Windows.Forms.DialogResult.OK Then
			FileLibretto = o.FileName
			o.Dispose()

			LeggeLibretto(FileLibretto)
			'_________Separa file da path___________
			NomeLibretto = Replace(LCase(FileLibretto), ".cubefbk", "")
			Dim i As Integer
			For i = Len(NomeLibretto) To 1 Step -1
				If Mid(NomeLibretto, i, 1) = "\" Or Mid(NomeLibretto, i, 1) = "/" Or Mid(NomeLibretto, i, 1) = ":" Then
					CartellaLavoroAttuale = Mid(NomeLibretto, 1, i)
					NomeLibretto = Mid(NomeLibretto, i + 1)
					Exit For
				End If
			Next
		Else
			o.Dispose()
			' Cancelling the dialog closes the whole form; the caller's ShowDialog returns and disposes it.
			Me.Close()
		End If
	End Sub

	''' <summary>
	''' Only stations and points whose active flag is above -10 and whose name is not empty get a
	''' row. A point flag of -1 paints the row with coloreErrori and -2 paints it cyan.
	''' </summary>
	Public Sub MetteLibrettoInGriglia()

		Dim riga As Integer = 0
		Dim NumStaz As Integer
		Dim NumPunt As Integer
		Dim i, k As Integer

		Try
			' Reading Length of a FieldBook that is Nothing throws, and the Catch treats that as
			' zero stations. The same pattern guards the point count below.
			NumStaz = FieldBook.Length
		Catch
			NumStaz = 0
		End Try

		Bianco = False

		DataGridViewMisure.Rows.Clear()

		For k = 1 To NumStaz
			If FieldBook(k - 1).AttivoStazione > -10 And Not FieldBook(k - 1).NomeStazione = "" Then
				Try
					NumPunt = FieldBook(k - 1).NomePunto.Length
				Catch
					NumPunt = 0
				End Try

				For i = 1 To NumPunt
					If FieldBook(k - 1).AttivoPunto(i - 1) > -10 And Not FieldBook(k - 1).NomePunto(i - 1) = "" Then
						DataGridViewMisure.Rows.Add()
						riga = riga + 1
						ScriveInGriglia(riga, Bianco, FieldBook(k - 1).NomeStazione, FieldBook(k - 1).HsStazione, _
						FieldBook(k - 1).NomePunto(i - 1), FieldBook(k - 1).HpPunto(i - 1), _
						FieldBook(k - 1).LOmedia(i - 1), FieldBook(k - 1).LVmedia(i - 1), FieldBook(k - 1).DTmedia(i - 1), _
						FieldBook(k - 1).InfoPunto(i - 1))
						If FieldBook(k - 1).AttivoPunto(i - 1) = -1 Then
							DataGridViewMisure.Rows(riga - 1).DefaultCellStyle.BackColor = coloreErrori
						End If
						If FieldBook(k - 1).AttivoPunto(i - 1) = -2 Then
							DataGridViewMisure.Rows(riga - 1).DefaultCellStyle.BackColor = Color.Cyan
						End If
						' IndGriglia grows by one slot per row added, and row r - 1 stores the
						' 1-based station k and point i.
						ReDim Preserve IndGriglia(riga - 1)
						IndGriglia(riga - 1).stazione = k
						IndGriglia(riga - 1).punto = i
					End If
				Next
				' Bianco flips once for each station that passes the filter, even a station whose
				' points add no rows. ScriveInGriglia receives it as the shading state for that
				' station's rows.
				If Bianco Then
					Bianco = False
				Else
					Bianco = True
				End If
			End If
		Next
	End Sub
	''' <summary>
	''' Differs from MetteLibrettoInGriglia only in the point filter. Any point whose flag is not 1
	''' is shown, including flags of -10 or lower, while manually inserted points (flag 1) are
	''' hidden.
	''' </summary>
	Public Sub MetteTuttoLibrettoInGriglia()

		Dim riga As Integer = 0
		Dim NumStaz As Integer
		Dim NumPunt As Integer
		Dim i, k As Integer

		Try
			NumStaz = FieldBook.Length
		Catch
			NumStaz = 0
		End Try

		Bianco = False

		DataGridViewMisure.Rows.Clear()

		For k = 1 To NumStaz
			If FieldBook(k - 1).AttivoStazione > -10 And Not FieldBook(k - 1).NomeStazione = "" Then
				Try
					NumPunt = FieldBook(k - 1).NomePunto.Length
				Catch
					NumPunt = 0
				End Try

				For i = 1 To NumPunt
					If FieldBook(k - 1).AttivoPunto(i - 1) <> 1 AndAlso Not FieldBook(k - 1).NomePunto(i - 1) = "" Then
						DataGridViewMisure.Rows.Add()
						riga = riga + 1
						ScriveInGriglia(riga, Bianco, FieldBook(k - 1).NomeStazione, FieldBook(k - 1).HsStazione, _
						FieldBook(k - 1).NomePunto(i - 1), FieldBook(k - 1).HpPunto(i - 1), _
						FieldBook(k - 1).LOmedia(i - 1), FieldBook(k - 1).LVmedia(i - 1), FieldBook(k - 1).DTmedia(i - 1), _
						FieldBook(k - 1).InfoPunto(i - 1))
						If FieldBook(k - 1).AttivoPunto(i - 1) = -1 Then
							DataGridViewMisure.Rows(riga - 1).DefaultCellStyle.BackColor = coloreErrori
						End If
						If FieldBook(k - 1).AttivoPunto(i - 1) = -2 Then
							DataGridViewMisure.Rows(riga - 1).DefaultCellStyle.BackColor = Color.Cyan
						End If
						ReDim Preserve IndGriglia(riga - 1)
						IndGriglia(riga - 1).stazione = k
						IndGriglia(riga - 1).punto = i
					End If
				Next
				If Bianco Then
					Bianco = False
				Else
					Bianco = True
				End If
			End If
		Next
	End Sub

	Public Sub RicalcolaMedie()

		Dim NumStaz As Integer
		Dim NumPunt As Integer
		Dim i, k As Integer

		Try
			NumStaz = FieldBook.Length
		Catch
			NumStaz = 0
		End Try

		Me.Cursor = Cursors.WaitCursor

		' ScriveReport is forced to True here, so every report branch below always runs.
		ScriveReport = True

		If ScriveReport Then
			myStream = New StreamWriter(ZalvoroTempDir & "\reportlib_2.prt")
		End If

		RigheTab = 3 'le prime tre righe le riserva alle note
		EsistonoMedie = False

		For i = 1 To NumStaz
			If FieldBook(i - 1).AttivoStazione > -10 And Not FieldBook(i - 1).NomeStazione = "" Then

				NomeStazione = FieldBook(i - 1).NomeStazione

				Try
					NumPunt = FieldBook(i - 1).NomePunto.Length
				Catch
					NumPunt = 0
				End Try
				Dim NumPunt0 As Integer = NumPunt
				k = 0
				' When point k is manual (flag 1) and named, SlittaMenoUno shifts entries
				' k+1..NumPunt down one place and the count drops. k is then stepped back so the
				' entry moved into slot k is checked too. For example, with 5 points and point 2
				' manual, j runs 2 to 4 and NumPunt becomes 4.
				Do
					k = k + 1
					If k > NumPunt Then Exit Do
					If FieldBook(i - 1).AttivoPunto(k - 1) = 1 And Not FieldBook(i - 1).NomePunto(k - 1) = "" Then
						'punto inserito manualmente
						For j As Integer = k To NumPunt - 1
							SlittaMenoUno(i, j) 'nella lista delle misure dello stazionamento
						Next j
						NumPunt = NumPunt - 1
						k = k - 1
					End If
				Loop
				' Ridimensiona runs only when at least one point was removed, trimming the
				' station's arrays to the new count.
				If NumPunt < NumPunt0 Then
					Ridimensiona(i, NumPunt) 'ridimensiona tutto
				End If


				' Every remaining point flag, including -1 and -2, is reset to 0 before
				' ComponeMediaMisure runs.
				For k = 1 To NumPunt
					FieldBook(i - 1).AttivoPunto(k - 1) = 0
					'Non si considerano le misure inserite manunalmente
				Next

				ComponeMediaMisure(i, NumPunt)
				If ScriveReport Then
					' AggiungeTabellaPunti runs while myStream is still the reportlib_2.prt
					' writer.
					AggiungeTabellaPunti(i, NumPunt)
				End If
			End If

		Next

		If ScriveReport Then
			Try
				' The table body goes to reportlib_2.prt during the station loop. The header goes
				' to reportlib_1.prt only afterwards, and FormaFileTabella runs once both are
				' closed. Errors in this block are shown in a message.
				myStream.Close()
				myStream.Dispose()
				myStream = New StreamWriter(ZalvoroTempDir & "\reportlib_1.prt")
				TestaTabella()
				myStream.Close()
				myStream.Dispose()
				FormaFileTabella()
			Catch ex As Exception
				MessageBox.Show(ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			End Try
		End If
		Bianco = False

		' The grid is rebuilt because removing points changed the FieldBook indices that the old
		' rows and IndGriglia referred to.
		MetteLibrettoInGriglia()

		Me.Cursor = Cursors.Default
		MessaggiReport()
	End Sub

	''' <summary>
	''' Paints a white band 40 pixels high starting at y = 20 and gives both labels the same white
	''' background, so they blend into it. The icon is drawn inside the band, and the brush is
	''' disposed after use.
	''' </summary>
	Private Sub frm_leggeFileLibretto_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
		Dim mypen As New SolidBrush(Color.White)
		e.Graphics.FillRectangle(mypen, 0, 20, ClientRectangle.Width, 40)
		lbl_istruz.BackColor = mypen.Color
		LabelMessaggio.BackColor = mypen.Color
		e.Graphics.DrawImage(My.Resources.LibrettoEsistente32, 10, 25, 30, 30)
		mypen.Dispose()
	End Sub

End Class
