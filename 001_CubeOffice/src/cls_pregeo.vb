''' <summary>
''' Builds a pipe-separated text block from the active document: first the named type-1 contours
''' with their point names and colour codes, then topographic points whose type falls in the vertex
''' or direction ranges. Each item starts with a '6|' name line followed by one or more '7|' lines,
''' and the result replaces the caller's string. ColTlPregeo turns numeric colour codes into
''' two-letter tags. Two private lookups search LibrettiMisure for point names starting with 'PF'.
''' </summary>
Public Class cls_pregeo

    Public Sub New()
    End Sub
    Public Sub CreaContorniPregeo(ByRef TotStriCont As String)
        Dim idp As Integer
        Dim kk As Short
        Dim j As Short
        Dim ColIniz, ColPtoCor As Short
        Dim NumVertTot As Integer

        With getActiveDocument()

            .GetLayers()
            Dim PuntiTopo As CubeDoc.CubePuntiTopo = .GetPuntiTopo()
            Dim Contorni As CubeDoc.CubeContorni = .GetContorni()

            Dim StriPto As String = ""
            TotStriCont = ""

            Dim c As CubeDoc.Contorno
            Dim NumV As Integer
            NumVertTot = Contorni.GetCount

            For idp = 1 To NumVertTot

                ' Contours, and later points, are read from index 1 up to GetCount inclusive.
                c = Contorni.ContornoByIndex(idp)
                If c.Tipo = 1 Then
                    ' NumV is the result of splitting StriPunti on '|', minus one, and the names
                    ' are then read from var_global.StrEstr. A contour whose count disagrees with
                    ' c.NumV is reported and left out of the output.
                    NumV = (var_global.estrai("|", c.StriPunti) - 1)

                    If NumV <> c.NumV Then
                        MessageBox.Show("Nel contorno " & c.Nome & " è stato rilevato un errore ed è stato escluso.", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Else
                        If NumV > 0 Then

                            If c.Nome <> "" Then
                                TotStriCont = TotStriCont & "6|" & c.Nome & "|" & vbCrLf
                            Else
                                TotStriCont = TotStriCont & "6|CONTORNO GENERICO|" & vbCrLf
                            End If
                            ' The first '7|' line carries the point total and the first name;
                            ' continuation lines start with '7|0|'.
                            StriPto = "7|" & NumV.ToString.Trim & "|" & var_global.StrEstr(0) & "|"
                            ColIniz = c.ColTl(1)
                            ' j counts the names on the current line. When j would reach 11, the
                            ' line is closed after 10 names and a new one begins. A change of
                            ' colour code also closes the line, tagged with the previous code.
                            j = 1
                            If NumV <> 1 Then
                                For kk = 1 To (NumV - 1)
                                    j = j + 1
                                    If j = 11 Then
                                        StriPto = StriPto & ColTlPregeo(ColIniz) & "|"
                                        TotStriCont = TotStriCont & StriPto & ControlChars.NewLine
                                        StriPto = "7|0|"
                                        j = 1
                                    End If

                                    If c.ColTl(kk) <> ColIniz Then
                                        StriPto = StriPto & ColTlPregeo(ColIniz) & "|"
                                        TotStriCont = TotStriCont & StriPto & ControlChars.NewLine
                                        StriPto = "7|0|"
                                        j = 1
                                        ColIniz = c.ColTl(kk)
                                    End If
                                    StriPto = StriPto & var_global.StrEstr(kk) & "|"
                                Next
                                ' After the loop kk equals NumV, so for NumV 4 the colour of entry
                                ' 3 is used together with StrEstr(4).
                                ColPtoCor = c.ColTl(kk - 1)
                                StriPto = StriPto & var_global.StrEstr(kk) & ColTlPregeo(ColPtoCor) & "|"
                                TotStriCont = TotStriCont & StriPto & ControlChars.NewLine
                            End If

                        End If
                    End If
                End If

            Next

            Dim p As CubeDoc.CubePuntoTopo
            NumVertTot = PuntiTopo.GetCount
            For idp = 1 To NumVertTot

                p = PuntiTopo.PointByIndex(idp)
                If p.Nome <> "" Then
                    ' Only named points are written: types above 100 up to 200 become PV, types
                    ' above 200 up to 300 become PD, and all others are skipped. For example, 150
                    ' gives PV and 100 gives nothing.
                    If p.Tipo > 100 And p.Tipo <= 200 Then
                        StriPto = "6|PUNTO VERTICE|"
                        TotStriCont = TotStriCont & StriPto & ControlChars.NewLine
                        StriPto = "7|1|" & p.Nome & "|PV|"
                        TotStriCont = TotStriCont & StriPto & ControlChars.NewLine
                    ElseIf p.Tipo > 200 And p.Tipo <= 300 Then
                        StriPto = "6|PUNTO DIREZIONE|"
                        TotStriCont = TotStriCont & StriPto & ControlChars.NewLine
                        StriPto = "7|1|" & p.Nome & "|PD|"
                        TotStriCont = TotStriCont & StriPto & ControlChars.NewLine
                    End If
                End If
            Next

            ' Drops the final two characters, the CR LF left by the last line; a result of 3
            ' characters or fewer becomes empty.
            If TotStriCont.Length > 3 Then
                TotStriCont = TotStriCont.Substring(0, TotStriCont.Length - 2)
            Else
                TotStriCont = ""
            End If
        End With
    End Sub

    Private Function PF_Presenti(ByVal idxLib As Short) As Boolean
        Dim h As Short

        ' Index 0 of Inquadramenti is skipped; the function returns true on the first non-empty
        ' name starting with 'PF'.
        For h = 1 To var_global.LibrettiMisure(idxLib).Inquadramenti.GetUpperBound(0)
            If var_global.LibrettiMisure(idxLib).Inquadramenti(h).NomePto <> "" Then
                If var_global.LibrettiMisure(idxLib).Inquadramenti(h).NomePto.StartsWith("PF") Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Codes 1 to 9 map to their two-letter tags; any other code, 0 included, falls back to 'VC'.
    ''' </summary>
    Private Function ColTlPregeo(ByVal CodeThopos As Short) As String
        Select Case CodeThopos
            Case 1 'NC
                Return "NC"
            Case 2 'RC
                Return "RC"
            Case 3 'VC
                Return "VC"
            Case 4 'NT
                Return "NT"
            Case 5 'RT
                Return "RT"
            Case 6 'VT
                Return "VT"
            Case 7 'NP
                Return "NP"
            Case 8 'RP
                Return "RP"
            Case 9 'VP
                Return "VP"
            Case Else
                Return "VC"
        End Select
    End Function

    Private Function PFRilDaStazione(ByVal idLib As Short, ByVal NomeStaz As String) As String
        Dim i, j, k As Short
        'Scorro le stazioni X vedere se la stazione i esiste come mis ed eventualmente vedere se PF presente
        'solo se trovo almeno un PF presente per quelle misure restituisco il suo nome
        For i = 1 To LibrettiMisure(idLib).LibStaz.GetUpperBound(0)
            If LibrettiMisure(idLib).LibStaz(i).NomeStaz = NomeStaz Then
                For j = 1 To LibrettiMisure(idLib).LibStaz(i).NomePtoRil.GetUpperBound(0)
                    If LibrettiMisure(idLib).LibStaz(i).NomePtoRil(j).StartsWith("PF") Then
                        Return LibrettiMisure(idLib).LibStaz(i).NomePtoRil(j)
                    End If
                Next
                For j = 1 To LibrettiMisure(idLib).LibStaz(i).NomePtoRil.GetUpperBound(0)
                    For k = 1 To LibrettiMisure(idLib).Inquadramenti.GetUpperBound(0)
                        If LibrettiMisure(idLib).LibStaz(i).NomePtoRil(j) = LibrettiMisure(idLib).Inquadramenti(k).NomePto Then
                            Return LibrettiMisure(idLib).LibStaz(i).NomePtoRil(j)
                        End If
                    Next
                Next
            End If
        Next
        ' Sentinel returned when no station gives a match, including when no station has that
        ' name.
        Return "PF_NON_TROVATO"
    End Function

End Class
