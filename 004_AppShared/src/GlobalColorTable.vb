Imports System.IO

Namespace GlobalColorTable

    ''' <summary>
    ''' Tabella colori indicizzata del programma: 0..255 colori del disegno, 256..261 sfondi della
    ''' grafica. Si legge dal file ColorTable.txt che sta accanto alla libreria (righe
    ''' &lt;indice&gt;=&lt;R&gt;,&lt;G&gt;,&lt;B&gt;), alla prima richiesta o con LoadColorTableFromFile.
    ''' </summary>
    Public Class GlobalColorTable

        Public Const NomeFileTabella As String = "ColorTable.txt"

        Private Shared Tabella() As Color = Nothing

        Public Shared Property ColorTable(ByVal indice As Integer) As Color
            Get
                If Tabella Is Nothing Then LeggiTabella()
                Return Tabella(indice)
            End Get
            Set(ByVal value As Color)
                If Tabella Is Nothing Then LeggiTabella()
                Tabella(indice) = value
            End Set
        End Property

        ''' <summary>
        ''' Rilegge la tabella dal file e imposta il colore 7 secondo lo sfondo: bianco sugli
        ''' sfondi scuri (0, 256, 257, 258), nero sugli altri.
        ''' </summary>
        Public Shared Sub LoadColorTableFromFile(ByVal SfondoGrafica As Short)
            LeggiTabella()
            If SfondoGrafica = 0 Or SfondoGrafica = 256 Or SfondoGrafica = 257 Or SfondoGrafica = 258 Then
                Tabella(7) = Color.White
            Else
                Tabella(7) = Color.Black
            End If
        End Sub

        Private Shared Sub LeggiTabella()
            Dim nomeFile As String = Path.Combine(Path.GetDirectoryName(GetType(GlobalColorTable).Assembly.Location), NomeFileTabella)
            Dim nuova(261) As Color
            Dim indice, r, g, b As Integer
            For Each riga As String In File.ReadAllLines(nomeFile)
                Dim p As Integer = riga.IndexOf("="c)
                If p <= 0 Then Continue For
                Dim rgb() As String = riga.Substring(p + 1).Split(","c)
                ' le righe di commento e quelle non valide vengono saltate
                If rgb.Length = 3 AndAlso Integer.TryParse(riga.Substring(0, p), indice) AndAlso indice >= 0 AndAlso indice <= 261 _
                    AndAlso Integer.TryParse(rgb(0), r) AndAlso Integer.TryParse(rgb(1), g) AndAlso Integer.TryParse(rgb(2), b) Then
                    nuova(indice) = Color.FromArgb(r, g, b)
                End If
            Next
            Tabella = nuova
        End Sub
    End Class

    ''' <summary>
    ''' Rende la tabella raggiungibile come GlobalColorTable.Instance.ColorTable(i) e, dopo Imports
    ''' AppShared o AppShared.GlobalColorTable, come GlobalColorTable.ColorTable(i) o ColorTable(i).
    ''' </summary>
    Public Module TabellaColoriGlobale
        Public ReadOnly Instance As New GlobalColorTable

        Public Property ColorTable(ByVal indice As Integer) As Color
            Get
                Return GlobalColorTable.ColorTable(indice)
            End Get
            Set(ByVal value As Color)
                GlobalColorTable.ColorTable(indice) = value
            End Set
        End Property
    End Module

End Namespace
