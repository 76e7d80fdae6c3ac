' Converts a line-based text dump of a sectioned document into a pipe-delimited record file,
' written back over the same path. PdfToDat reads the lines as a small state machine: section
' headings and page markers set the current section, and IniziaPer decides which lines are
' records, meaning they start with a digit and a pipe. Measurement records are rejoined when a
' line wrap cut them, geometric records are collected under a map-extract header, and
' technical-report text is padded into fixed-width records. StringaConLettere and EstraiBaseline
' are separate text helpers that classify a token and split a comma-separated triple.
Imports System.IO


Partial Public Class InOutData

    ''' <summary>
    ''' Returns True when the text cannot be read as a plain number. That covers empty text, a lone
    ''' sign, a multi-digit value with a leading zero and no decimal point (so "007" is True while
    ''' "0.5" passes), and any text containing a listed letter or symbol. Because "e" is in the
    ''' list, "1e5" also counts as text. The input is lowercased first, so uppercase letters match
    ''' too.
    ''' </summary>
    Private Function StringaConLettere(Stri As String) As Boolean
        Stri = LCase(Stri)
        If Stri = "" Then
            StringaConLettere = True
        ElseIf Stri = "-" Or Stri = "+" Then
            StringaConLettere = True
        ElseIf Stri.StartsWith("0") And InStr(Stri, ".") = 0 And Stri.Length > 1 Then
            StringaConLettere = True
        ElseIf InStr(Stri, "a") <> 0 Or
                    InStr(Stri, "b") <> 0 Or
                    InStr(Stri, "c") <> 0 Or
                    InStr(Stri, "d") <> 0 Or
                    InStr(Stri, "e") <> 0 Or
                    InStr(Stri, "f") <> 0 Or
                    InStr(Stri, "g") <> 0 Or
                    InStr(Stri, "h") <> 0 Or
                    InStr(Stri, "i") <> 0 Or
                    InStr(Stri, "j") <> 0 Or
                    InStr(Stri, "k") <> 0 Or
                    InStr(Stri, "y") <> 0 Or
                    InStr(Stri, "l") <> 0 Or
                    InStr(Stri, "m") <> 0 Or
                    InStr(Stri, "n") <> 0 Or
                    InStr(Stri, "o") <> 0 Or
                    InStr(Stri, "p") <> 0 Or
                    InStr(Stri, "q") <> 0 Or
                    InStr(Stri, "r") <> 0 Or
                    InStr(Stri, "s") <> 0 Or
                    InStr(Stri, "t") <> 0 Or
                    InStr(Stri, "u") <> 0 Or
                    InStr(Stri, "v") <> 0 Or
                    InStr(Stri, "z") <> 0 Or
                    InStr(Stri, "x") <> 0 Or
                    InStr(Stri, "w") <> 0 Or
                    InStr(Stri, "*") <> 0 Or
                    InStr(Stri, "/") <> 0 Or
                    InStr(Stri, "\") <> 0 Or
                    InStr(Stri, "#") <> 0 Or
                    InStr(Stri, ";") <> 0 Or
                    InStr(Stri, ":") <> 0 Or
                    InStr(Stri, "=") <> 0 Or
                    InStr(Stri, "(") <> 0 Or
                    InStr(Stri, ")") <> 0 Or
                    InStr(Stri, "&") <> 0 Or
                    InStr(Stri, "$") <> 0 Or
                    InStr(Stri, "?") <> 0 Or
                    InStr(Stri, "!") <> 0 Or
                    InStr(Stri, "'") <> 0 Or
                    InStr(Stri, "%") <> 0 Or
                    InStr(Stri, "°") <> 0 Or
                    InStr(Stri, "ç") <> 0 Or
                    InStr(Stri, "à") <> 0 Or
                    InStr(Stri, "ù") <> 0 Or
                    InStr(Stri, "è") <> 0 Or
                    InStr(Stri, "ò") <> 0 Or
                    InStr(Stri, "ì") <> 0 Or
                    InStr(Stri, "^") <> 0 Or
                    InStr(Stri, "<") <> 0 Or
                    InStr(Stri, ">") <> 0 Or
                    InStr(Stri, "é") <> 0 Or
                    InStr(Stri, "[") <> 0 Or
                    InStr(Stri, "]") <> 0 Or
                    InStr(Stri, "@") <> 0 Then
            StringaConLettere = True
        Else
            StringaConLettere = False
        End If
    End Function


    ''' <summary>
    ''' Splits "x,y,z" into three doubles with Val, which reads the leading numeric part and gives 0
    ''' for non-numeric text. A comma is appended so the last field ends like the others. With
    ''' "1.5,2,3" the outputs are 1.5, 2 and 3. With "4" only Bdx is set, and Bdy and Bdz keep
    ''' whatever values the caller passed in.
    ''' </summary>
    Private Sub EstraiBaseline(Stri As String, ByRef Bdx As Double, ByRef Bdy As Double, ByRef Bdz As Double)
        Dim Posiz As Integer
        Stri = Stri & ","
        Posiz = InStr(1, Stri, ",", CompareMethod.Text)
        Bdx = Val(Left(Stri, Posiz - 1))
        ' Drops the parsed field and its comma. Once only the appended comma remains, the rest is
        ' empty and parsing stops.
        Stri = Right(Stri, Len(Stri) - Posiz)
        If Stri <> "" Then
            Posiz = InStr(1, Stri, ",", CompareMethod.Text)
            Bdy = Val(Left(Stri, Posiz - 1))
            Stri = Right(Stri, Len(Stri) - Posiz)
            If Stri <> "" Then
                Posiz = InStr(1, Stri, ",", CompareMethod.Text)
                Bdz = Val(Left(Stri, Posiz - 1))
            End If
        End If
    End Sub



    ''' <summary>
    ''' Rewrites FileDAT in place. Capitolo holds the current section: 1 for measurement records, 2
    ''' for geometric records, 3 for the technical report before its start label, 5 for the report
    ''' body, and 0 for lines to ignore. It starts at 0, so lines before the first known heading are
    ''' skipped.
    ''' </summary>
    Public Sub PdfToDat(FileDAT As String)
        Dim RiqLibMis As String
        Dim Riga As String
        Dim RigaLibMis As String
        Dim RigaRelTec As String

        'Carico le informazioni geometriche elaborate e le aggiorno
        RiqLibMis = "6|ESTRATTO DI MAPPA|" & vbCrLf
        RigaLibMis = ""
        RigaRelTec = ""
        Dim Capitolo As Int16
        Dim StreamI As StreamReader

        StreamI = New StreamReader(FileDAT, System.Text.Encoding.Default)
        While Not StreamI.EndOfStream
            Riga = StreamI.ReadLine
            If Riga = "Libretto delle misure" Then
                Capitolo = 1
            End If
            If Riga = "Informazioni geometriche" Then
                Capitolo = 2
            End If
            If Riga = "Relazione Tecnica" Then
                Capitolo = 3
            End If
            If Riga = "Schema del rilievo" Then
                Capitolo = 0
            End If
            If Riga = "Sviluppo" Then
                Capitolo = 0
            End If
            If Riga = "Informazioni censuarie" Then
                Capitolo = 0
            End If
            If Riga = "Informazioni Generali" Then
                Capitolo = 0
            End If
            ' A short line starting with "Pag." is taken as a page marker and ends the current
            ' section. Records resume only after the next recognised heading.
            If Riga.Length < 20 Then
                If Riga.StartsWith("Pag.") Then
                    Capitolo = 0
                End If
            End If

            Select Case Capitolo
                Case 1
                    ' A new record starts a new output line only if the accumulated text ends in a
                    ' pipe. Otherwise the previous record was cut by a line wrap, and this line is
                    ' appended to it directly.
                    If IniziaPer(Riga) Then
                        If RigaLibMis = "" Then
                            RigaLibMis = Riga
                        ElseIf (Right(RigaLibMis, 1)) = "|" Then
                            RigaLibMis = RigaLibMis & vbCrLf & Riga
                        Else
                            RigaLibMis = RigaLibMis & Riga
                        End If
                    Else
                        ' A line that does not start like a record but contains a pipe is treated
                        ' as the continuation of a wrapped record.
                        If InStr(Riga, "|") > 0 Then
                            RigaLibMis = RigaLibMis & Riga
                        End If
                    End If

                Case 2
                    If IniziaPer(Riga) Then
                        ' Makes sure each geometric record ends with a pipe before it is stored.
                        If Right(Riga, 1) <> "|" Then
                            Riga = Riga & "|"
                        End If
                        RiqLibMis = RiqLibMis & Riga & vbCrLf
                    Else
                        If Riga = "Estratto di mappa aggiornato" Then
                            Riga = "6|ESTRATTO DI MAPPA AGGIORNATO|"
                            RiqLibMis = RiqLibMis & Riga & vbCrLf

                        End If
                    End If
                Case 3
                    If Len(Riga) > 14 Then
                        ' The line with this label switches the state to 5 but is not copied
                        ' itself. Copying starts with the next line.
                        If Left(Riga, 14) = "N. iscrizione:" Then
                            Capitolo = 5
                        End If
                    End If


                Case 5
                    ' Catches page markers of 20 or more characters, which the earlier length
                    ' check lets through.
                    If Len(Riga) > 4 AndAlso Left(Riga, 4) = "Pag." Then
                        Capitolo = 0
                    ElseIf Len(Riga) <= 71 Then
                        Riga = "6|" & Riga & Space(71 - Len(Riga)) & "|"
                        RigaRelTec = RigaRelTec & Riga & vbCrLf
                    End If
            End Select

        End While
        StreamI.Close()
        StreamI.Dispose()
        ' The source file is deleted before anything is written. If no measurement record was
        ' found, nothing is written and the file no longer exists afterwards.
        IO.File.Delete(FileDAT)

        If RigaLibMis <> "" Then
            Using sw As New StreamWriter(FileDAT, False, System.Text.Encoding.Default)
                sw.WriteLine(RigaLibMis)
                If RiqLibMis <> "" Then
                    sw.WriteLine(RiqLibMis)
                End If
                If RigaRelTec <> "" Then
                    sw.WriteLine("6|                     ***** Relazione  Tecnica *****                    |")
                    sw.WriteLine(RigaRelTec)
                    sw.WriteLine("6|                     *****   Fine   Relazione *****                    |")
                End If
                sw.Close()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' True for lines longer than two characters whose first two characters are a digit and a pipe,
    ''' such as "3|abc". "3|" on its own is False.
    ''' </summary>
    Private Function IniziaPer(Stri As String) As Boolean
        If Len(Stri) > 2 Then
            If Left(Stri, 2) = "0|" Or Left(Stri, 2) = "1|" Or Left(Stri, 2) = "2|" Or Left(Stri, 2) = "3|" Or Left(Stri, 2) = "4|" Or Left(Stri, 2) = "5|" Or Left(Stri, 2) = "6|" Or Left(Stri, 2) = "7|" Or Left(Stri, 2) = "8|" Or Left(Stri, 2) = "9|" Then
                IniziaPer = True
            Else
                IniziaPer = False
            End If
        Else
            IniziaPer = False
        End If
    End Function




End Class
