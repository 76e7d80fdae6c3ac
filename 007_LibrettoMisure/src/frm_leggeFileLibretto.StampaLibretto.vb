' Builds a printable field-book report as a text script of table commands (PAGESIZE, ADDTABLE,
' ROWFORMAT, CELLTEXT, ROWMERGE) and opens it in the ThEditor viewer, and also fills the
' measurement grid one station at a time. StampaLibretto writes the station and point table to
' printFieldBook_2.prt first, because the table's total row count in RigheTab is known only after
' that pass. It then writes printFieldBook_1.prt with the page setup, the ADDTABLE line and the
' heading rows, and joins the two files, heading first, into printFieldBook.prt. Printing and
' ScriveTabellaStazione both read the shared VarGlobal.FieldBook array, and both treat an activity
' flag above -10 as a station or point to show. ScriveTabellaStazione adds points to
' DataGridViewMisure and records in IndGriglia the station and point behind each grid row.
Option Strict Off
Option Explicit On

Imports System.IO


Partial Public Class frm_leggeFileLibretto
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Print date typed in txt_dataStampa. Unlike the other heading values it lives on this form,
	''' and it is printed only when it is not empty.
	''' </summary>
	Dim DataStampa As String         'DATA DI DI STAMPA
	''' <summary>
	''' Maps each grid row to its source. Element Righe-1 holds the 1-based station and point
	''' numbers of the data shown in that row, and ScriveTabellaStazione fills it.
	''' </summary>
	Dim IndGriglia() As IndGriD

	''' <summary>
	''' The heading counted into RigheTab must match, field by field, the heading rows written later
	''' to printFieldBook_1.prt, because the body rows are numbered to follow them directly. Any
	''' field added to one list must be added to the other.
	''' </summary>
	Public Sub StampaLibretto()


		Dim pageSize As String
		Dim con As Integer


		' Only the final line of this method restores the cursor, so an exception raised before
		' that point leaves the wait cursor showing.
		Cursor = Cursors.WaitCursor
		' Written into every ROWFORMAT command directly after the font name, so every row of the
		' report gets the same value.
		pageSize = "200"

		'EVENTUALMENTE IL UTENTE HA MODIFIATO UNA VARIABILE
		NomeLibretto = txt_NomeLibretto.Text.Trim
		' Each heading value is trimmed, so a box that holds only spaces counts as empty and
		' yields no heading row.
		DataStampa = txt_dataStampa.Text.Trim
		Località = txt_località.Text.Trim
		Operatore = txt_operatore.Text.Trim
		Strumento = txt_strumento.Text.Trim
		SerialNumber = txt_serialnumber.Text.Trim
		Descrizione = txt_descrizione.Text.Trim
		Nota1 = txt_Nota1.Text.Trim
		Nota2 = txt_nota2.Text.Trim
		Nota3 = txt_nota3.Text.Trim
		Nota4 = txt_nota4.Text.Trim
		Nota5 = txt_nota5.Text.Trim
		Nota6 = txt_nota6.Text.Trim
		Nota7 = txt_nota7.Text.Trim


		' Heading rows reserved ahead of the table body: one per non-empty field plus one. For
		' example, with only NomeLibretto and Località filled in, RigheTab is 3. The heading then
		' uses rows 1 and 2 for the two fields and row 3 for the closing blank row, and the first
		' station row is row 4.
		RigheTab = 1 'intestazione con stazione e quota stazione
		If NomeLibretto <> "" Then RigheTab += 1
		If DataStampa <> "" Then RigheTab += 1
		If Località <> "" Then RigheTab += 1
		If Operatore <> "" Then RigheTab += 1
		If Strumento <> "" Then RigheTab += 1
		If SerialNumber <> "" Then RigheTab += 1
		If Descrizione <> "" Then RigheTab += 1
		If Nota1 <> "" Then RigheTab += 1
		If Nota2 <> "" Then RigheTab += 1
		If Nota3 <> "" Then RigheTab += 1
		If Nota4 <> "" Then RigheTab += 1
		If Nota5 <> "" Then RigheTab += 1
		If Nota6 <> "" Then RigheTab += 1
		If Nota7 <> "" Then RigheTab += 1

		' The body is written first to its own file because ADDTABLE, which opens the final
		' script, needs the total row count that this pass produces.
		myStream = New StreamWriter(ThpTempDir & "\printFieldBook_2.prt")
		Dim msg As String = ""
		Dim TotStaz As Integer
		Dim indF As Integer
		Try

			' A FieldBook that is Nothing raises an exception on .Length, so an empty or unloaded
			' field book yields zero stations and a body of just the final blank row.
			TotStaz = VarGlobal.FieldBook.Length
		Catch ex As Exception
			TotStaz = 0
		End Try
		For indF = 1 To TotStaz
			' Stations flagged at -10 or below are left out of the printout entirely, and none of
			' their rows are counted.
			If VarGlobal.FieldBook(indF - 1).AttivoStazione > -10 Then
				RigheTab += 1
				' Each printed station takes 5 rows plus one per active point: a label row, the
				' station name and height row, a blank row, the six column captions, the points,
				' and a trailing blank row. A station with 2 active points therefore adds 7 rows.
				myStream.WriteLine("ROWFORMAT")
				myStream.WriteLine(RigheTab.ToString) 'riga
				myStream.WriteLine("Verdana")
				myStream.WriteLine(pageSize)
				myStream.WriteLine("&HFF0000FF")
				myStream.WriteLine("0")  'bold
				myStream.WriteLine("0")  'italic
				myStream.WriteLine("0")  'sottolineato
				myStream.WriteLine("sx")  'a sx  cx  dx
				myStream.WriteLine("CELLTEXT")
				myStream.WriteLine(RigheTab.ToString) 'riga
				myStream.WriteLine("1")   'colonna
				myStream.WriteLine(AppShared.MsgLoader.GetMsg(40000))
				myStream.WriteLine("CELLTEXT")
				myStream.WriteLine(RigheTab.ToString) 'riga
				myStream.WriteLine("2")   'colonna
				myStream.WriteLine(AppShared.MsgLoader.GetMsg(40088))
				RigheTab += 1
				myStream.WriteLine("ROWFORMAT")
				myStream.WriteLine(RigheTab.ToString) 'riga
				myStream.WriteLine("Verdana")
				myStream.WriteLine(pageSize)
				myStream.WriteLine("&HFF000000")
				myStream.WriteLine("0")  'bold
				myStream.WriteLine("0")  'italic
				myStream.WriteLine("0")  'sottolineato
				myStream.WriteLine("sx")  'a sx  cx  dx
				myStream.WriteLine("CELLTEXT")
				myStream.WriteLine(RigheTab.ToString) 'riga
				myStream.WriteLine("1")   'colonna
				myStream.WriteLine(VarGlobal.FieldBook(indF - 1).NomeStazione)
				myStream.WriteLine("CELLTEXT")
				myStream.WriteLine(RigheTab.ToString) 'riga
				myStream.WriteLine("2")   'colonna
				myStream.WriteLine(MyOutFormat(VarGlobal.FieldBook(indF - 1).HsStazione, Dec_HP, 0))
				' This blank row gets no ROWFORMAT of its own. It takes whatever formatting the
				' script reader applies to unformatted rows.
				RigheTab += 1
				myStream.WriteLine("CELLTEXT")
				myStream.WriteLine(RigheTab.ToString) 'riga
				myStream.WriteLine("1")   'colonna
				myStream.WriteLine("")   'vuota, tanto per fare una riga dovuta ai disegni

				' Column caption row. Its six captions line up with the six point cells written
				' below and with the 6 columns declared in ADDTABLE.
				RigheTab += 1
				myStream.WriteLine("ROWFORMAT")
				myStream.WriteLine(RigheTab.ToString) 'riga
				myStream.WriteLine("Verdana")
				myStream.WriteLine(pageSize)
				myStream.WriteLine("&HFF0000FF")
				myStream.WriteLine("0")  'bold
				myStream.WriteLine("0")  'italic
				myStream.WriteLine("0")  'sottolineato
				myStream.WriteLine("sx")  'a sx  cx  dx
				myStream.WriteLine("CELLTEXT")
				myStream.WriteLine(RigheTab.ToString) 'riga
				myStream.WriteLine("1")   'colonna
				myStream.WriteLine(AppShared.MsgLoader.GetMsg(10549))
				myStream.WriteLine("CELLTEXT")
				myStream.WriteLine(RigheTab.ToString) 'riga
				myStream.WriteLine("2")   'colonna
				myStream.WriteLine(AppShared.MsgLoader.GetMsg(40079))
				myStream.WriteLine("CELLTEXT")
				myStream.WriteLine(RigheTab.ToString) 'riga
				myStream.WriteLine("3")   'colonna
				myStream.WriteLine(AppShared.MsgLoader.GetMsg(40080))
				myStream.WriteLine("CELLTEXT")
				myStream.WriteLine(RigheTab.ToString) 'riga
				myStream.WriteLine("4")   'colonna
				myStream.WriteLine(AppShared.MsgLoader.GetMsg(40081))
				myStream.WriteLine("CELLTEXT")
				myStream.WriteLine(RigheTab.ToString) 'riga
				myStream.WriteLine("5")   'colonna
				myStream.WriteLine(AppShared.MsgLoader.GetMsg(40006))
				myStream.WriteLine("CELLTEXT")
				myStream.WriteLine(RigheTab.ToString) 'riga
				myStream.WriteLine("6")   'colonna
				myStream.WriteLine(AppShared.MsgLoader.GetMsg(40007))

				Dim NumPunti As Integer
				Dim Indice As Integer
				Try
					' Same guard as for the stations: a station whose point array is Nothing
					' prints its captions with no point rows.
					NumPunti = VarGlobal.FieldBook(indF - 1).NomePunto.Length
				Catch ex As Exception
					NumPunti = 0
				End Try
				For Indice = 1 To NumPunti
					' Points use the same threshold as stations, so points flagged -1 or -2
					' (tinted in the grid) are printed like any other point, with no marking.
					If VarGlobal.FieldBook(indF - 1).AttivoPunto(Indice - 1) > -10 Then
						RigheTab += 1
						myStream.WriteLine("ROWFORMAT")
						myStream.WriteLine(RigheTab.ToString) 'riga
						myStream.WriteLine("Verdana")
						myStream.WriteLine(pageSize)
						myStream.WriteLine("&HFF000000")
						myStream.WriteLine("0")  'bold
						myStream.WriteLine("0")  'italic
						myStream.WriteLine("0")  'sottolineato
						myStream.WriteLine("sx")  'a sx  cx  dx
						myStream.WriteLine("CELLTEXT")
						myStream.WriteLine(RigheTab.ToString) 'riga
						myStream.WriteLine("1")   'colonna
						myStream.WriteLine(VarGlobal.FieldBook(indF - 1).NomePunto(Indice - 1))

						myStream.WriteLine("CELLTEXT")
						myStream.WriteLine(RigheTab.ToString) 'riga
						myStream.WriteLine("2")   'colonna
						myStream.WriteLine(MyOutFormat(VarGlobal.FieldBook(indF - 1).HpPunto(Indice - 1), Dec_HP, 0))

						myStream.WriteLine("CELLTEXT")
						myStream.WriteLine(RigheTab.ToString) 'riga
						myStream.WriteLine("3")   'colonna
						' ComeRappresento selects the angle format for both the LOmedia and
						' LVmedia columns. Zero formats them as decimals with Dec_LO. Any other
						' value passes them through ConverteInSessagesimale with Dec_Sec, and the
						' cell then receives whatever msg holds after that call.
						If ComeRappresento = 0 Then
							msg = MyOutFormat(VarGlobal.FieldBook(indF - 1).LOmedia(Indice - 1), Dec_LO, 0)
						Else
							VarGlobal.ConverteInSessagesimale(VarGlobal.FieldBook(indF - 1).LOmedia(Indice - 1), VarGlobal.Dec_Sec, msg)
						End If
						myStream.WriteLine(msg)

						myStream.WriteLine("CELLTEXT")
						myStream.WriteLine(RigheTab.ToString) 'riga
						myStream.WriteLine("4")   'colonna
						If ComeRappresento = 0 Then
							msg = MyOutFormat(VarGlobal.FieldBook(indF - 1).LVmedia(Indice - 1), Dec_LO, 0)
						Else
							VarGlobal.ConverteInSessagesimale(VarGlobal.FieldBook(indF - 1).LVmedia(Indice - 1), VarGlobal.Dec_Sec, msg)
						End If
						myStream.WriteLine(msg)

						myStream.WriteLine("CELLTEXT")
						myStream.WriteLine(RigheTab.ToString) 'riga
						myStream.WriteLine("5")   'colonna
						myStream.WriteLine(MyOutFormat(VarGlobal.FieldBook(indF - 1).DTmedia(Indice - 1), Dec_DT, 0))
						myStream.WriteLine("CELLTEXT")
						myStream.WriteLine(RigheTab.ToString) 'riga
						myStream.WriteLine("6")   'colonna
						' Only the first 10 characters of the point info are printed. Mid copes
						' with shorter or empty text without failing.
						myStream.WriteLine(Mid(VarGlobal.FieldBook(indF - 1).InfoPunto(Indice - 1), 1, 10))

					End If

				Next

				' Blank separator row closing this station, counted in RigheTab like every other
				' row so that the ADDTABLE total stays exact.
				RigheTab += 1
				myStream.WriteLine("CELLTEXT")
				myStream.WriteLine(RigheTab.ToString) 'riga
				myStream.WriteLine("1")   'colonna
				myStream.WriteLine("")   'vuota, tanto per fare una riga dovuta ai disegni

			End If

		Next indF
		' After this line RigheTab is the table's total row count: heading rows plus all station
		' rows plus this final blank row. ADDTABLE declares it below.
		RigheTab += 1
		myStream.WriteLine("CELLTEXT")
		myStream.WriteLine(RigheTab.ToString) 'riga
		myStream.WriteLine("1")   'colonna
		myStream.WriteLine("")   'vuota, tanto per fare una riga dovuta ai disegni

		' The body file must be closed before it is reopened for reading during the merge below.
		myStream.Close()
		myStream.Dispose()


		' Heading file. It is written second, but it comes first in the merged script because it
		' carries the table declaration.
		myStream = New StreamWriter(ThpTempDir & "\printFieldBook_1.prt")
		' Page width and height, followed by the four margin values.
		myStream.WriteLine("PAGESIZE")
		myStream.WriteLine("210")
		myStream.WriteLine("297")
		myStream.WriteLine("PAGEMARGIN")
		myStream.WriteLine("15")
		myStream.WriteLine("15")
		myStream.WriteLine("10")
		myStream.WriteLine("15")
		' Declares the table: the total row count, 6 columns, then NumTab plus 10.
		myStream.WriteLine("ADDTABLE")
		myStream.WriteLine(RigheTab.ToString.Trim)
		myStream.WriteLine("6")
		myStream.WriteLine(((NumTab + 10).ToString.Trim))


		' Heading row counter. Its final value, after the closing blank row, equals the starting
		' value of RigheTab computed above, so the body rows continue with no gap or overlap.
		con = 0


		If NomeLibretto <> "" Then
			con += 1
			' Each heading row is merged across the table's columns, so a long label and value
			' such as the name or description is not cut to the width of the first column.
			myStream.WriteLine("ROWMERGE")
			myStream.WriteLine(con.ToString)
			myStream.WriteLine("ROWFORMAT")
			myStream.WriteLine(con.ToString) 'riga
			myStream.WriteLine("Verdana")
			myStream.WriteLine(pageSize)
			myStream.WriteLine("&HFF0000FF")
			myStream.WriteLine("1")  'bold
			myStream.WriteLine("0")  'italic
			myStream.WriteLine("0")  'sottolineato
			myStream.WriteLine("sx")  'a sx  cx  dx
			myStream.WriteLine("CELLTEXT")
			myStream.WriteLine(con.ToString) 'riga
			myStream.WriteLine("1")   'colonna
			myStream.WriteLine(AppShared.MsgLoader.GetMsg(1395) & ": " & NomeLibretto)

		End If


		If DataStampa <> "" Then

			con += 1
			myStream.WriteLine("ROWMERGE")
			myStream.WriteLine(con.ToString)
			myStream.WriteLine("ROWFORMAT")
			myStream.WriteLine(con.ToString) 'riga
			myStream.WriteLine("Verdana")
			myStream.WriteLine(pageSize)
			myStream.WriteLine("&HFF0000FF")
			myStream.WriteLine("1")  'bold
			myStream.WriteLine("0")  'italic
			myStream.WriteLine("0")  'sottolineato
			myStream.WriteLine("sx")  'a sx  cx  dx
			myStream.WriteLine("CELLTEXT")
			myStream.WriteLine(con.ToString) 'riga
			myStream.WriteLine("1")   'colonna
			myStream.WriteLine(AppShared.MsgLoader.GetMsg(40089) & " " & DataStampa)

		End If

		If Località <> "" Then

			con += 1
			myStream.WriteLine("ROWMERGE")
			myStream.WriteLine(con.ToString)
			myStream.WriteLine("ROWFORMAT")
			myStream.WriteLine(con.ToString) 'riga
			myStream.WriteLine("Verdana")
			myStream.WriteLine(pageSize)
			myStream.WriteLine("&HFF0000FF")
			myStream.WriteLine("1")  'bold
			myStream.WriteLine("0")  'italic
			myStream.WriteLine("0")  'sottolineato
			myStream.WriteLine("sx")  'a sx  cx  dx
			myStream.WriteLine("CELLTEXT")
			myStream.WriteLine(con.ToString) 'riga
			myStream.WriteLine("1")   'colonna
			myStream.WriteLine(AppShared.MsgLoader.GetMsg(40059) & ": " & Località)

		End If

		If Operatore <> "" Then

			con += 1
			myStream.WriteLine("ROWMERGE")
			myStream.WriteLine(con.ToString)
			myStream.WriteLine("ROWFORMAT")
			myStream.WriteLine(con.ToString) 'riga
			myStream.WriteLine("Verdana")
			myStream.WriteLine(pageSize)
			myStream.WriteLine("&HFF0000FF")
			myStream.WriteLine("1")  'bold
			myStream.WriteLine("0")  'italic
			myStream.WriteLine("0")  'sottolineato
			myStream.WriteLine("sx")  'a sx  cx  dx
			myStream.WriteLine("CELLTEXT")
			myStream.WriteLine(con.ToString) 'riga
			myStream.WriteLine("1")   'colonna
			myStream.WriteLine(AppShared.MsgLoader.GetMsg(40058) & ": " & Operatore)

		End If


		If Strumento <> "" Then

			con += 1
			myStream.WriteLine("ROWMERGE")
			myStream.WriteLine(con.ToString)
			myStream.WriteLine("ROWFORMAT")
			myStream.WriteLine(con.ToString) 'riga
			myStream.WriteLine("Verdana")
			myStream.WriteLine(pageSize)
			myStream.WriteLine("&HFF0000FF")
			myStream.WriteLine("1")  'bold
			myStream.WriteLine("0")  'italic
			myStream.WriteLine("0")  'sottolineato
			myStream.WriteLine("sx")  'a sx  cx  dx
			myStream.WriteLine("CELLTEXT")
			myStream.WriteLine(con.ToString) 'riga
			myStream.WriteLine("1")   'colonna
			myStream.WriteLine(AppShared.MsgLoader.GetMsg(40057) & ": " & Strumento)

		End If

		If SerialNumber <> "" Then

			con += 1
			myStream.WriteLine("ROWMERGE")
			myStream.WriteLine(con.ToString)
			myStream.WriteLine("ROWFORMAT")
			myStream.WriteLine(con.ToString) 'riga
			myStream.WriteLine("Verdana")
			myStream.WriteLine(pageSize)
			myStream.WriteLine("&HFF0000FF")
			myStream.WriteLine("1")  'bold
			myStream.WriteLine("0")  'italic
			myStream.WriteLine("0")  'sottolineato
			myStream.WriteLine("sx")  'a sx  cx  dx
			myStream.WriteLine("CELLTEXT")
			myStream.WriteLine(con.ToString) 'riga
			myStream.WriteLine("1")   'colonna
			myStream.WriteLine(AppShared.MsgLoader.GetMsg(40323) & " : " & SerialNumber)

		End If
		If Descrizione <> "" Then

			con += 1
			myStream.WriteLine("ROWMERGE")
			myStream.WriteLine(con.ToString)
			myStream.WriteLine("ROWFORMAT")
			myStream.WriteLine(con.ToString) 'riga
			myStream.WriteLine("Verdana")
			myStream.WriteLine(pageSize)
			myStream.WriteLine("&HFF0000FF")
			myStream.WriteLine("1")  'bold
			myStream.WriteLine("0")  'italic
			myStream.WriteLine("0")  'sottolineato
			myStream.WriteLine("sx")  'a sx  cx  dx
			myStream.WriteLine("CELLTEXT")
			myStream.WriteLine(con.ToString) 'riga
			myStream.WriteLine("1")   'colonna
			myStream.WriteLine(AppShared.MsgLoader.GetMsg(40056) & ": " & Descrizione)

		End If


		' The note rows print the note text alone, with no caption, unlike the fields above.
		If Nota1 <> "" Then

			con += 1
			myStream.WriteLine("ROWMERGE")
			myStream.WriteLine(con.ToString)
			myStream.WriteLine("ROWFORMAT")
			myStream.WriteLine(con.ToString) 'riga
			myStream.WriteLine("Verdana")
			myStream.WriteLine(pageSize)
			myStream.WriteLine("&HFF0000FF")
			myStream.WriteLine("1")  'bold
			myStream.WriteLine("0")  'italic
			myStream.WriteLine("0")  'sottolineato
			myStream.WriteLine("sx")  'a sx  cx  dx
			myStream.WriteLine("CELLTEXT")
			myStream.WriteLine(con.ToString) 'riga
			myStream.WriteLine("1")   'colonna
			myStream.WriteLine(Nota1)
		End If

		If Nota2 <> "" Then

			con += 1
			myStream.WriteLine("ROWMERGE")
			myStream.WriteLine(con.ToString)
			myStream.WriteLine("ROWFORMAT")
			myStream.WriteLine(con.ToString) 'riga
			myStream.WriteLine("Verdana")
			myStream.WriteLine(pageSize)
			myStream.WriteLine("&HFF0000FF")
			myStream.WriteLine("1")  'bold
			myStream.WriteLine("0")  'italic
			myStream.WriteLine("0")  'sottolineato
			myStream.WriteLine("sx")  'a sx  cx  dx
			myStream.WriteLine("CELLTEXT")
			myStream.WriteLine(con.ToString) 'riga
			myStream.WriteLine("1")   'colonna
			myStream.WriteLine(Nota2)
		End If

		If Nota3 <> "" Then

			con += 1
			myStream.WriteLine("ROWMERGE")
			myStream.WriteLine(con.ToString)
			myStream.WriteLine("ROWFORMAT")
			myStream.WriteLine(con.ToString) 'riga
			myStream.WriteLine("Verdana")
			myStream.WriteLine(pageSize)
			myStream.WriteLine("&HFF0000FF")
			myStream.WriteLine("1")  'bold
			myStream.WriteLine("0")  'italic
			myStream.WriteLine("0")  'sottolineato
			myStream.WriteLine("sx")  'a sx  cx  dx
			myStream.WriteLine("CELLTEXT")
			myStream.WriteLine(con.ToString) 'riga
			myStream.WriteLine("1")   'colonna
			myStream.WriteLine(Nota3)
		End If

		If Nota4 <> "" Then

			con += 1
			myStream.WriteLine("ROWMERGE")
			myStream.WriteLine(con.ToString)
			myStream.WriteLine("ROWFORMAT")
			myStream.WriteLine(con.ToString) 'riga
			myStream.WriteLine("Verdana")
			myStream.WriteLine(pageSize)
			myStream.WriteLine("&HFF0000FF")
			myStream.WriteLine("1")  'bold
			myStream.WriteLine("0")  'italic
			myStream.WriteLine("0")  'sottolineato
			myStream.WriteLine("sx")  'a sx  cx  dx
			myStream.WriteLine("CELLTEXT")
			myStream.WriteLine(con.ToString) 'riga
			myStream.WriteLine("1")   'colonna
			myStream.WriteLine(Nota4)
		End If

		If Nota5 <> "" Then

			con += 1
			myStream.WriteLine("ROWMERGE")
			myStream.WriteLine(con.ToString)
			myStream.WriteLine("ROWFORMAT")
			myStream.WriteLine(con.ToString) 'riga
			myStream.WriteLine("Verdana")
			myStream.WriteLine(pageSize)
			myStream.WriteLine("&HFF0000FF")
			myStream.WriteLine("1")  'bold
			myStream.WriteLine("0")  'italic
			myStream.WriteLine("0")  'sottolineato
			myStream.WriteLine("sx")  'a sx  cx  dx
			myStream.WriteLine("CELLTEXT")
			myStream.WriteLine(con.ToString) 'riga
			myStream.WriteLine("1")   'colonna
			myStream.WriteLine(Nota5)
		End If

		If Nota6 <> "" Then

			con += 1
			myStream.WriteLine("ROWMERGE")
			myStream.WriteLine(con.ToString)
			myStream.WriteLine("ROWFORMAT")
			myStream.WriteLine(con.ToString) 'riga
			myStream.WriteLine("Verdana")
			myStream.WriteLine(pageSize)
			myStream.WriteLine("&HFF0000FF")
			myStream.WriteLine("1")  'bold
			myStream.WriteLine("0")  'italic
			myStream.WriteLine("0")  'sottolineato
			myStream.WriteLine("sx")  'a sx  cx  dx
			myStream.WriteLine("CELLTEXT")
			myStream.WriteLine(con.ToString) 'riga
			myStream.WriteLine("1")   'colonna
			myStream.WriteLine(Nota6)
		End If

		If Nota7 <> "" Then

			con += 1
			myStream.WriteLine("ROWMERGE")
			myStream.WriteLine(con.ToString)
			myStream.WriteLine("ROWFORMAT")
			myStream.WriteLine(con.ToString) 'riga
			myStream.WriteLine("Verdana")
			myStream.WriteLine(pageSize)
			myStream.WriteLine("&HFF0000FF")
			myStream.WriteLine("1")  'bold
			myStream.WriteLine("0")  'italic
			myStream.WriteLine("0")  'sottolineato
			myStream.WriteLine("sx")  'a sx  cx  dx
			myStream.WriteLine("CELLTEXT")
			myStream.WriteLine(con.ToString) 'riga
			myStream.WriteLine("1")   'colonna
			myStream.WriteLine(Nota7)
		End If

		' Closing blank heading row. It is the extra row counted by RigheTab's starting value of
		' 1.
		con += 1
		myStream.WriteLine("ROWFORMAT")
		myStream.WriteLine(con.ToString) 'riga
		myStream.WriteLine("Verdana")
		myStream.WriteLine(pageSize)
		myStream.WriteLine("&HFF000000")
		myStream.WriteLine("0")  'bold
		myStream.WriteLine("0")  'italic
		myStream.WriteLine("0")  'sottolineato
		myStream.WriteLine("sx")  'a sx  cx  dx
		myStream.WriteLine("CELLTEXT")
		myStream.WriteLine(con.ToString) 'riga
		myStream.WriteLine("1")   'colonna
		myStream.WriteLine("")

		myStream.Close()
		myStream.Dispose()

		' The final script is the heading file followed by the body file, copied line by line. Row
		' numbers already run continuously across the two, so nothing is renumbered.
		myStream = New StreamWriter(ThpTempDir & "\printFieldBook.prt")


		Dim myStreamR As New StreamReader(ThpTempDir & "\printFieldBook_1.prt")
		Do While myStreamR.EndOfStream = False
			myStream.WriteLine(myStreamR.ReadLine)
		Loop
		myStreamR.Close()
		myStreamR.Dispose()
		myStreamR = New StreamReader(ThpTempDir & "\printFieldBook_2.prt")
		Do While myStreamR.EndOfStream = False
			myStream.WriteLine(myStreamR.ReadLine)
		Loop
		myStreamR.Close()
		myStreamR.Dispose()

		' The writer is closed once here. The two calls after it act on the same already-closed
		' writer.
		myStream.Close()
		myStream.Dispose()

		myStream.Close()
		myStream.Dispose()

        ' The merged script goes to the editor, which is given the file path, the value 2, an
        ' empty point and two zeros. After that the report name it exposes is read back.
        Dim oThEditor As New ThEditor.ShowEditor()
        oThEditor.VisualizzaEditor(ThpTempDir & "\printFieldBook.prt", 2, New System.Drawing.Point, 0, 0)
        Try
            ' Any exception from here to the end of the Try is swallowed, so a failure while
            ' registering the report leaves the report lists unchanged and is not reported.
            Dim NomeRep As String = oThEditor.Nomereport
            oThEditor = Nothing
            If NomeRep <> "" And System.IO.File.Exists(NomeRep) Then
                ' A report saved anywhere under the system temp folder is not registered. InStr
                ' returns a nonzero position when the path contains the temp folder, and Option
                ' Strict Off lets that position act as True.
                If InStr(NomeRep.ToLower, IO.Path.GetTempPath.ToLower) Then NomeRep = ""
                If NomeRep <> "" Then
                    ContaReport += 1

                    ReDim Preserve ListaReport(ContaReport - 1)
                    ' The stored name is lowercased and has the working folder removed,
                    ' case-insensitively. For example, C:\Lavoro\Rep1.rtf with working folder
                    ' C:\Lavoro\ is stored as rep1.rtf. AllReport collects the same names, each
                    ' followed by a vertical bar.
                    ListaReport(ContaReport - 1) = Replace(NomeRep.ToLower, CartellaLavoroAttuale.ToLower, "")
                    AllReport += ListaReport(ContaReport - 1) & "|"
                End If
            End If

        Catch ex As Exception

        End Try

        oThEditor = Nothing
		Me.Cursor = Cursors.Default

	End Sub
	''' <summary>
	''' Adds to DataGridViewMisure the active points of station Contas, where Contas and ContaP are
	''' 1-based and ContaP is the number of points to scan. Righe is the 1-based number of the last
	''' grid row written, and the caller gets back the advanced value. Bianco is passed to
	''' ScriveInGriglia for every row of this station, then flipped so that the next station gets
	''' the opposite value.
	''' </summary>
	Public Sub ScriveTabellaStazione(ByVal NuovaScrittura As Boolean, ByRef Bianco As Boolean, ByVal Contas As Integer, ByVal ContaP As Integer, ByRef Righe As Integer)
		'SCIVER PRIMA LA STAZIONE
		'POI I PUNTI

		If ContaP < 1 Then Exit Sub
		Dim Indice As Integer
		' Contas and Indice are 1-based, so the arrays are indexed with minus one.
		For Indice = 1 To ContaP
			If VarGlobal.FieldBook(Contas - 1).AttivoPunto(Indice - 1) > -10 Then
				' A row is added and Righe advanced only when NuovaScrittura is True. Otherwise
				' the row already at Righe is written, so the caller must have it in place.
				If NuovaScrittura = True Then
					DataGridViewMisure.Rows.Add()
					Righe += 1
				End If
				ScriveInGriglia(Righe, Bianco, VarGlobal.FieldBook(Contas - 1).NomeStazione, VarGlobal.FieldBook(Contas - 1).HsStazione, VarGlobal.FieldBook(Contas - 1).NomePunto(Indice - 1), VarGlobal.FieldBook(Contas - 1).HpPunto(Indice - 1), VarGlobal.FieldBook(Contas - 1).LOmedia(Indice - 1), VarGlobal.FieldBook(Contas - 1).LVmedia(Indice - 1), VarGlobal.FieldBook(Contas - 1).DTmedia(Indice - 1), VarGlobal.FieldBook(Contas - 1).InfoPunto(Indice - 1))
				' A flag of -1 tints the row with the shared error colour, and -2 tints it cyan.
				' Other flags above -10 keep the grid's default background.
				If VarGlobal.FieldBook(Contas - 1).AttivoPunto(Indice - 1) = -1 Then DataGridViewMisure.Rows(Righe - 1).DefaultCellStyle.BackColor = VarGlobal.coloreErrori
				If VarGlobal.FieldBook(Contas - 1).AttivoPunto(Indice - 1) = -2 Then DataGridViewMisure.Rows(Righe - 1).DefaultCellStyle.BackColor = Color.Cyan
				' Resizes the map to exactly Righe entries, keeping the existing ones. If Righe is
				' below the current size, as can happen when NuovaScrittura is False, later
				' entries are dropped.
				ReDim Preserve IndGriglia(Righe - 1)
				IndGriglia(Righe - 1).stazione = Contas
				IndGriglia(Righe - 1).punto = Indice
			End If
		Next Indice
		' The flip happens even when no point was active, so a station with only inactive points
		' still switches the value. A call with ContaP below 1 returns early and does not flip it.
		If Bianco = True Then Bianco = False Else Bianco = True
		DeselezionaGridMisure()

	End Sub


End Class
