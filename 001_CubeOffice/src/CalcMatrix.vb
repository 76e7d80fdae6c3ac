''' <summary>
''' Matrices and vectors are 1-based: index 0 of each dimension is allocated but ignored, and sizes
''' come from UBound. Det is the exception and includes index 0.
''' </summary>
Public Class CalcMatrix

    'Restituisce in uscita il valore dell'inversa della matrice in entrata
    Public Function Inversa(ByRef a As Double(,), ByRef c As Double(,)) As Boolean

        ' a must be square and is overwritten with its LU factors, so pass a copy if the original
        ' is still needed. c is reallocated, and on failure it holds the identity and the result
        ' is False.
        Dim i, j As Integer             'Contatori di riga e colonna
        Dim dimVet As Integer           'Dimensione dei vettori della matrice B

        ' Size 0 is only a placeholder, since ludcmp reallocates the array.
        Dim Indx(0) As Integer 'Ricevono i vettori dei risultati
        Dim d As Double 'Ricevono i valori temporanei

        dimVet = UBound(a, 1)
        Dim col(dimVet) As Double

        'Inizializza le matrici dei vettori risultati
        ReDim c(dimVet, dimVet)
        'Costruisce la matrice identica
        For i = 1 To dimVet
            For j = 1 To dimVet
                c(i, j) = 0
            Next j
            c(i, i) = 1
        Next i

        'Effettua la decomposizione della matrice a
        If ludcmp(a, Indx, d) Then
            'Calcola le colonne della matrice c inversa
            For j = 1 To dimVet
                For i = 1 To dimVet
                    col(i) = c(i, j)
                Next i
                ' Solving against each column of the identity yields the matching column of the
                ' inverse. col is refilled on every pass because lubksb overwrites it.
                lubksb(a, Indx, col)
                For i = 1 To dimVet
                    c(i, j) = col(i)
                Next i
            Next j
            Inversa = True
        Else
            Inversa = False
        End If

    End Function

    'Effettua la decomposizione della matrice ricevuta
    'come parametro, mantenendo i fattori triangolari della
    'matrice di entrata e un vettore di permutazione che registra
    'gli scambi delle file
    Private Function ludcmp(ByRef a As Double(,), ByRef Indx As Integer(), ByRef D As Double) As Boolean

        'a: Matrice di ingresso (e di uscita)
        'Indx, vettore di uscita.Registra i cambiamenti di fila eseguiti con il confronto parziale
        'pivotale, ovvero la riga in cui si trova ogni colonna del vettore soluzione
        'D: Vale +1 o -1 a seconda che gli scambi di riga siano pari o dispari
        'Singolare: Singolare=True se è stato trovato un pivot nullo

        Dim imax As Integer 'Risultato della ricerca a confronto pivotale massimo parziale

        ' Crout LU decomposition with partial pivoting and implicit row scaling, done in place. L
        ' is stored below the diagonal with its unit diagonal implied, and U on and above it. D is
        ' +1 or -1 by the parity of row swaps, so the determinant is D times the product of the
        ' diagonal. Returns False for an all-zero row, after showing a message box, and also when
        ' a zero pivot had to be replaced.
        Dim temp As Double 'Valore temporaneo
        Dim i, j As Integer 'Contatori di righe e colonne
        Dim dimVet As Integer 'Dimensione dei vettori della matrice B

        Dim k As Integer 'Contatore
        Dim somma As Double 'Utilizzata per memorizzare dati temporanei
        Dim Grande_voce As Double
        Dim Singolare As Boolean 'True se è stato trovato un pivot nullo

        dimVet = UBound(a, 1)
        Dim VV(dimVet) As Double

        ReDim Indx(dimVet)

        Singolare = False
        D = 1
        'Logica dell'algoritmo: cerca il massimo pivot di ogni riga e memorizza
        'il reciproco del valore del massimo pivot in VV
        For i = 1 To dimVet
            Grande_voce = 0
            For j = 1 To dimVet
                If Math.Abs(a(i, j)) > Grande_voce Then
                    Grande_voce = Math.Abs(a(i, j))
                End If
            Next j
            'Riga nulla: la matrice è singolare
            If Grande_voce = 0 Then
                MessageBox.Show(MsgLoader.GetMsg(2079) + vbCrLf + MsgLoader.GetMsg(2080) + vbCrLf + MsgLoader.GetMsg(2081), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ludcmp = False
                Exit Function
            Else
                ' Pivots are compared as |value| / largest value in the row, so scaling a row does
                ' not change the pivot choice.
                VV(i) = 1 / Grande_voce
            End If
        Next i
        'Per ogni colonna applica l'algoritmo di Crout
        'I risultati intermedi sono memorizzati nella matrice a di entrata
        For j = 1 To dimVet
            For i = 1 To j - 1
                somma = a(i, j)
                For k = 1 To i - 1
                    somma = somma - a(i, k) * a(k, j)
                Next k
                a(i, j) = somma
            Next i

            'Ricerca massimo parziale (valore pivot massimo colonna j-ma)
            Grande_voce = 0
            For i = j To dimVet
                somma = a(i, j)
                For k = 1 To j - 1
                    somma = somma - a(i, k) * a(k, j)
                Next k
                a(i, j) = somma
                temp = VV(i) * Math.Abs(somma)
                If temp >= Grande_voce Then
                    imax = i
                    Grande_voce = temp
                End If
            Next i

            If j <> imax Then
                For k = 1 To dimVet
                    'Scambia le righe imax e j
                    temp = a(imax, k)
                    a(imax, k) = a(j, k)
                    a(j, k) = temp
                Next k
                'Cambia il segno di D a ogni scambio di righe
                D = -D
                'Scambia gli stessi elementi nella variabile ausiliaria VV
                VV(imax) = VV(j)
            End If

            'Memorizza l'indice dell'elemento massimo nel vettore Indx
            'che contiene il numero di riga della j-ma colonna
            Indx(j) = imax
            'Se il pivot è nullo la matrice è singolare: lo sostituisce con un valore minimo
            If a(j, j) = 0 Then
                ' The tiny pivot lets the factorization finish, but Singolare still makes the
                ' result False.
                a(j, j) = 1.0E-20 'TINY
                Singolare = True
            End If

            If j <> dimVet Then
                ' Dividing by the pivot stores the L multipliers below the diagonal.
                temp = 1 / a(j, j)
                For i = j + 1 To dimVet
                    a(i, j) = a(i, j) * temp
                Next i
            End If
        Next j
        ludcmp = True
        ludcmp = ludcmp And Not Singolare

    End Function

    ''' <summary>
    ''' a and Indx must come from ludcmp. Forward substitution undoes the row swaps as it goes,
    ''' followed by back substitution, and b is overwritten with the solution. ii marks the first
    ''' nonzero entry of b so the leading zero terms are skipped.
    ''' </summary>
    Private Sub lubksb(ByVal a As Double(,), ByVal Indx As Integer(), ByRef b As Double())

        Dim dimVet As Integer 'Dimensione dei vettori della matrice B
        Dim i, j, ll As Integer 'Contatori di righe e colonne
        Dim somma As Double
        Dim ii As Integer

        dimVet = UBound(a, 1)

        ii = 0
        For i = 1 To dimVet
            ll = Indx(i)
            somma = b(ll)
            b(ll) = b(i)

            If ii <> 0 Then
                For j = ii To i - 1
                    somma = somma - a(i, j) * b(j)
                Next j
            ElseIf somma <> 0 Then
                'Memorizza l'indice del primo termine non nullo
                ii = i
            End If
            'Sostituzioni in avanti
            b(i) = somma
        Next i
        'Sostituzioni all'indietro
        For i = dimVet To 1 Step -1
            somma = b(i)
            For j = i + 1 To dimVet
                somma = somma - a(i, j) * b(j)
            Next j
            b(i) = somma / a(i, i)
        Next i

    End Sub

    'Risolve il sistema lineare a * x = b; la soluzione è restituita in b
    Public Function LinEqu(ByRef a As Double(,), ByRef b As Double()) As Boolean

        ' a is overwritten with its LU factors and b with x. If the decomposition fails, b is left
        ' unchanged. Example: a = [[2, 1], [1, 3]] and b = [3, 5] give x = [0.8, 1.4].
        Dim Indx(0) As Integer 'Ricevono i vettori dei risultati
        Dim d As Double 'Ricevono i valori temporanei

        'Esegue la decomposizione
        If ludcmp(a, Indx, d) Then
            lubksb(a, Indx, b)
            LinEqu = True
        Else
            LinEqu = False
        End If

    End Function

    'Restituisce la trasposta di una matrice di doubles
    Public Function Trasposta(ByVal a As Double(,)) As Double(,)

        ' Result dimensions are swapped, so a 2×3 matrix gives a 3×2 AT, with index 0 left at 0.
        Dim AT(UBound(a, 2), UBound(a, 1)) As Double 'Matrice trasposta
        Dim i, j As Integer 'Contatori di righe e colonne

        'Ricopia la matrice originaria incrociando gli indici
        For i = 1 To UBound(a, 1)
            For j = 1 To UBound(a, 2)
                AT(j, i) = a(i, j)
            Next j
        Next i
        Return AT

    End Function

    'Restituisce la moltiplicazione tra due matrici
    Public Function MMol(ByVal a As Double(,), ByVal b As Double(,)) As Double(,)

        ' c starts at zero, which the accumulation below relies on. A 2×3 times a 3×4 gives a 2×4.
        Dim c(UBound(a, 1), UBound(b, 2)) As Double 'Matrice risultato
        Dim i, j, k As Integer 'Contatori di righe e colonne

        'Verifica il numero delle colonne di A e delle righe di B
        If UBound(a, 2) <> UBound(b, 1) Then
            MessageBox.Show(MsgLoader.GetMsg(2082), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' On a size mismatch Annulla is set and Nothing is returned, so callers must check for
            ' Nothing.
            Annulla = True
            Return Nothing
        End If

        'Calcola il prodotto righe per colonne
        For i = 1 To UBound(a, 1)
            For j = 1 To UBound(b, 2)
                For k = 1 To UBound(a, 2)
                    c(i, j) = c(i, j) + a(i, k) * b(k, j)
                Next k
            Next j
        Next i
        Return c

    End Function

    'Determina il valore determinante di una matrice
    Public Function Det(ByVal Mat As Double(,)) As Double

        '-------------------------------------------
        'METODO
        'Il metodo usato è quello della triangolazione con l'algoritmo di Gauss
        '-------------------------------------------

        Dim i, j, k As Integer  'Variabili cicliche, ordine della matrice
        'e di annullamento temporaneo
        Dim temp As Double      'Variabile temporanea utilizzata come swap
        ' Gaussian elimination on a copy, looping from index 0 to the upper bound, so a matrix
        ' with bound n is treated as n+1 rows and columns. A zero on the diagonal is replaced by
        ' swapping in the first later column with a nonzero entry in that row, which flips the
        ' sign. Example: [[0, 2], [3, 4]] becomes [[2, 0], [4, 3]], giving -1 × 2 × 3 = -6.
        ' Non-square input or any exception yields 0 with a message box.
        Dim a As Double         'Valore temporaneo
        Dim p, o As Integer     'Righe e colonne della matrice

        Try

            'Trova il numero delle righe e delle colonne
            Find_R_C(Mat, p, o)
            'Verifica che la matrice sia quadrata
            If p <> o Then
                MessageBox.Show(MsgLoader.GetMsg(2083), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Det = 0
                Exit Function
            End If

            'Applica la riduzione della matrice in forma triangolare
            'scambiando le colonne quando l'elemento della diagonale principale è zero
            Dim orTri As Integer = p
            'Inizializza il Det considerato come prodotto degli elementi
            'della diagonale principale
            Det = 1
            ' Mat is passed ByVal, but an array is a reference, so the clone is what keeps the
            ' caller's matrix unchanged.
            Dim Mat1(,) As Double = CType(Mat.Clone, Double(,))
            For i = 0 To orTri
                If Mat1(i, i) = 0 Then
                    j = i
                    'Cerca la prima colonna non zero
                    While j < orTri And Mat1(i, j) = 0
                        j += 1
                    End While
                    'Verifica se la colonna trovata è zero
                    If Mat1(i, j) = 0 Then
                        Det = 0
                        Exit Function
                    End If
                    'Scambia le colonne j-ma e i-ma
                    For k = i To orTri
                        temp = Mat1(k, j)
                        Mat1(k, j) = Mat1(k, i)
                        Mat1(k, i) = temp
                    Next k
                    'Lo scambio tra due colonne cambia il segno del determinante
                    Det = -Det
                End If
                'Moltiplica l'elemento della diagonale principale
                a = Mat1(i, i)
                Det = Det * a
                'Riduce tutti gli elementi sotto la diagonale principale
                If i < orTri Then
                    k = i + 1
                    For j = k To orTri
                        ' p is reused as the column counter from here on, so the order must be
                        ' read from orTri, not p.
                        For p = k To orTri
                            ' Because p starts after column i, Mat1(j, i) does not change inside
                            ' this loop and serves as the multiplier for the whole row.
                            Mat1(j, p) = Mat1(j, p) - Mat1(j, i) * (Mat1(i, p) / a)
                        Next
                    Next
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(MsgLoader.GetMsg(2084) + vbCrLf + ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Det = 0
        End Try

    End Function

    'Determina numero di righe e colonne di una matrice
    Private Sub Find_R_C(ByVal Mat As Double(,), ByRef Row As Integer, ByRef Col As Integer)

        ' These are upper bounds, not counts.
        Row = Mat.GetUpperBound(0)
        Col = Mat.GetUpperBound(1)

    End Sub

End Class
