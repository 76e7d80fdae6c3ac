Imports System.IO
Imports System.Globalization

Namespace Global.ArchPunti

    ''' <summary>
    ''' Punto dell'archivio: nome (es. "PF07/0452/X000"), comune, coordinate e descrizione.
    ''' </summary>
    Public Class PuntoArchivio
        Public Comune As String = ""
        Public Nome As String = ""
        Public X As Double
        Public Y As Double
        Public Z As Double
        Public Descrizione As String = ""
    End Class

    ''' <summary>
    ''' Archivio dei punti topografici (TAF): nella cartella ThpResDir\ArchPunti un file di testo
    ''' per comune, chiamato con il codice del comune (es. "X000.txt"), una riga per punto:
    ''' Nome;X;Y;Z;Descrizione, numeri con il punto decimale.
    ''' </summary>
    Public Class GestArch

        Public ThpResDir As String = ""

        Public Const CartellaArch As String = "ArchPunti"
        Public Const EstensioneArch As String = ".txt"

        Public Function CartellaArchivio() As String
            Return Path.Combine(ThpResDir, CartellaArch)
        End Function

        ''' <summary>
        ''' Legge i punti di un file dell'archivio; le righe senza nome si saltano.
        ''' </summary>
        Public Function LeggiFileComune(ByVal NomeFile As String) As List(Of PuntoArchivio)
            Dim Punti As New List(Of PuntoArchivio)
            If Not File.Exists(NomeFile) Then Return Punti
            Dim Comune As String = Path.GetFileNameWithoutExtension(NomeFile)
            For Each Riga As String In File.ReadAllLines(NomeFile, System.Text.Encoding.Default)
                Dim Campi() As String = Riga.Split(";"c)
                If Campi(0).Trim = "" Then Continue For
                Dim p As New PuntoArchivio
                p.Comune = Comune
                p.Nome = Campi(0).Trim
                If Campi.Length > 1 Then p.X = Val(Campi(1))
                If Campi.Length > 2 Then p.Y = Val(Campi(2))
                If Campi.Length > 3 Then p.Z = Val(Campi(3))
                If Campi.Length > 4 Then p.Descrizione = Campi(4).Trim
                Punti.Add(p)
            Next
            Return Punti
        End Function

        ''' <summary>
        ''' Tutti i punti dell'archivio, comune per comune.
        ''' </summary>
        Public Function LeggiArchivio() As List(Of PuntoArchivio)
            Dim Punti As New List(Of PuntoArchivio)
            If Not Directory.Exists(CartellaArchivio()) Then Return Punti
            Dim Files() As String = Directory.GetFiles(CartellaArchivio(), "*" & EstensioneArch)
            Array.Sort(Files)
            For Each f As String In Files
                Punti.AddRange(LeggiFileComune(f))
            Next
            Return Punti
        End Function

        ''' <summary>
        ''' Cerca NomePunto (senza badare alle maiuscole) nel file del comune CodiceComune, o se
        ''' quel file non c'è in tutto l'archivio, e ne restituisce coordinate e descrizione.
        ''' False se il punto non è in archivio.
        ''' </summary>
        Public Function RicavaCoordPunto(ByVal NomePunto As String, ByVal CodiceComune As String, ByRef X As Double, ByRef Y As Double, ByRef Z As Double, ByRef Descrizione As String) As Boolean
            Dim Punti As List(Of PuntoArchivio)
            Dim FileComune As String = Path.Combine(CartellaArchivio(), CodiceComune & EstensioneArch)
            If CodiceComune <> "" AndAlso File.Exists(FileComune) Then
                Punti = LeggiFileComune(FileComune)
            Else
                Punti = LeggiArchivio()
            End If
            For Each p As PuntoArchivio In Punti
                If String.Compare(p.Nome, NomePunto.Trim, True) = 0 Then
                    X = p.X
                    Y = p.Y
                    Z = p.Z
                    Descrizione = p.Descrizione
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Numero scritto con il punto decimale, come lo rilegge Val.
        ''' </summary>
        Public Shared Function NumeroTesto(ByVal Valore As Double) As String
            Return Valore.ToString("0.000####", CultureInfo.InvariantCulture)
        End Function

    End Class

End Namespace
