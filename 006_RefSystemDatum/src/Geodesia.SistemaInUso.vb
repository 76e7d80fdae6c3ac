''' <summary>
''' Sistema di riferimento in uso nel programma: la finestra Frm_refDatum lo imposta alla conferma
''' e il programma principale ne legge datum, proiezione, assi ed origini catastali.
''' </summary>
Partial Public Class Geodesia

    Public Shared DatumR As SistemaDatum
    Public Shared ProiezioneR As SistemaProiezione
    Public Shared ProiezioneRL As SistemaProiezione_1
    Public Shared CatastoItaliano() As Catasto
    Public Shared AsseMaggiore As Double = AsseMaggioreWGS
    Public Shared AsseMinore As Double = AsseMinoreWGS
    ''' <summary>Eccentricità al quadrato dell'ellissoide in uso.</summary>
    Public Shared eNinCorso As Double = eWGS

    Partial Public Structure SistemaDatum
        ''' <summary>Rotazioni in secondi d'arco e scala in ppm, con i nomi usati dal programma.</summary>
        Public ReadOnly Property Rx As Double
            Get
                Return Rx_arcsec
            End Get
        End Property
        Public ReadOnly Property Ry As Double
            Get
                Return Ry_arcsec
            End Get
        End Property
        Public ReadOnly Property Rz As Double
            Get
                Return Rz_arcsec
            End Get
        End Property
        Public ReadOnly Property Fs As Double
            Get
                Return Fs_ppm
            End Get
        End Property
    End Structure

    Partial Public Structure VariabiliSistemaLocaleGPS
        ''' <summary>Altitudine del punto di riferimento del sistema locale.</summary>
        Dim AltPt As Double
    End Structure

    ''' <summary>
    ''' Rende il sistema rsParams quello in uso (campi condivisi sopra).
    ''' </summary>
    Public Shared Sub ImpostaSistemaInUso(ByVal rsParams As ReferenceSystem)
        DatumR = rsParams.DatumR
        ProiezioneR = rsParams.ProiezioneR
        ProiezioneRL = rsParams.ProiezioneRL
        CatastoItaliano = rsParams.CatastoItaliano
        AsseMaggiore = rsParams.DatumR.Active_AsseMaggiore
        AsseMinore = rsParams.DatumR.Active_AsseMinore
        eNinCorso = rsParams.DatumR.eNinCorso
    End Sub

    ''' <summary>
    ''' Controlla il sistema di riferimento rispetto alla posizione del punto (gradi). Un sistema
    ''' non definito, o il sistema mondiale WGS 84 / UTM predefinito, passa al fuso UTM del punto;
    ''' un sistema scelto dall'utente resta com'è.
    ''' </summary>
    Public Shared Sub VerificaSistemaRiferimento(ByRef rsParams As ReferenceSystem, ByVal Latitudine As Double, ByVal Longitudine As Double)
        Dim Mondiale As Boolean = rsParams.NomePaese = "World" AndAlso rsParams.Datum = "WGS 84" AndAlso
            rsParams.Proiezione IsNot Nothing AndAlso rsParams.Proiezione.StartsWith("UTM zone")
        If Not (Mondiale Or String.IsNullOrEmpty(rsParams.NomePaese) Or String.IsNullOrEmpty(rsParams.Proiezione) Or String.IsNullOrEmpty(rsParams.Datum)) Then Exit Sub

        ' con una posizione non valida si usa il fuso 31, quello di Greenwich
        Dim Fuso As Integer = 31
        If Not (Double.IsNaN(Latitudine) Or Double.IsNaN(Longitudine) Or Math.Abs(Latitudine) > 90 Or Math.Abs(Longitudine) > 180) Then
            Fuso = Math.Min(60, Int(Longitudine / 6) + 31)
        Else
            Latitudine = 0
        End If

        rsParams.Reset()
        rsParams.NomePaese = "World"
        rsParams.Datum = "WGS 84"
        rsParams.Ellissoide = "WGS 84"
        rsParams.Proiezione = "UTM zone " & Fuso.ToString & If(Latitudine >= 0, "N", "S")
        rsParams.ProiezioneR.NomeTrasformazione = "TransversalMercator"
        rsParams.ProiezioneR.Meridiano = "Greenwich"
        rsParams.ProiezioneR.NumeroProiezione = 9807
        rsParams.ProiezioneR.FattoreScala = 0.9996
        rsParams.ProiezioneR.Est0 = 500000
        rsParams.ProiezioneR.Nord0 = If(Latitudine >= 0, 0, 10000000)
        rsParams.ProiezioneR.Long0 = (Fuso - 31) * 6 + 3
        rsParams.ProiezioneR.TipoMisura = 9001
        rsParams.ProiezioneRL.Long0 = rsParams.ProiezioneR.Long0 * Math.PI / 180.0#
        SceltaProiezione(rsParams)
    End Sub

End Class
