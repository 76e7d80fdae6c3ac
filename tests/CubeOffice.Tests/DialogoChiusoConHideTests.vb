Imports System.IO
Imports System.Linq
Imports Xunit

' Un dialogo che si chiude con Me.Hide() (frm_colori, come lo apre il gestore dei layer, modale a sua
' volta): sotto Mono la finestra sotto restava disabilitata; con rito in vita riprende l'input quando
' il programma torna in attesa. rito non si mostra: il controllo di attivazione non parte.
Public Class DialogoChiusoConHideTests

    <Fact>
    Public Sub ColoreScelto_FinestraSottoRiprendeInput()
        DatiInstallati("initfile.lst")
        Dim scelto As Short = 0
        Dim abilitata As Boolean = False
        Using f As New CubeOffice.rito, sotto As New Form, t As New Timer With {.Interval = 100}
            Dim colori As New AppShared.frm_colori
            Dim passi As Integer = 0, chiuso As Integer = 0
            ' appena si mostra, "sotto" apre la scelta del colore (fuori dall'evento, come un clic)
            AddHandler sotto.Shown, Sub() sotto.BeginInvoke(Sub()
                                                                 scelto = colori.IndexColorSel(0)
                                                                 chiuso = passi
                                                             End Sub)
            AddHandler t.Tick, Sub()
                                   passi += 1
                                   If colori.Visible Then
                                       ' il colore 1, poi Ok (Me.Hide)
                                       colori.Controls.Find("btn_1", True).Cast(Of Button).First.PerformClick()
                                       colori.Controls.Find("BtnOk", True).Cast(Of Button).First.PerformClick()
                                   ElseIf chiuso > 0 AndAlso passi > chiuso + 2 Then
                                       abilitata = sotto.Enabled
                                       ' DialogResult chiude anche una finestra disabilitata (Close no)
                                       sotto.DialogResult = DialogResult.Cancel
                                   End If
                                   ' in ogni caso, dopo 5 s si chiude tutto
                                   If passi > 50 Then
                                       For Each d As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).Reverse().ToList()
                                           d.DialogResult = DialogResult.Cancel
                                       Next
                                   End If
                               End Sub
            t.Start()
            sotto.ShowDialog()
            t.Stop()
        End Using
        Assert.Equal(1S, scelto)
        Assert.True(abilitata, "la finestra sotto il dialogo resta disabilitata")
    End Sub

End Class
