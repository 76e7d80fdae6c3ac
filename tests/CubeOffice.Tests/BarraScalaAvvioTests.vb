Imports Xunit

' La barra della scala (tbLayout) all'avvio: rito_Load (GetLayout) la mette nel pannello in alto, dove la
' casella della scala si deve vedere intera con "1:200". Il controllo di attivazione qui non parte: lo
' avvia rito_Activated (un secondo dopo, dal timer), che lo crede già avviato; se il timer scattasse
' durante DoEvents (un disegno lento), il suo dialogo modale lascerebbe il test appeso.
Public Class BarraScalaAvvioTests

    <Fact>
    Public Sub Avvio_LaCasellaDellaScalaSiVedeNelPannelloInAlto()
        ConRito(Sub(f)
                    ' la finestra larga 1400 px come sullo schermo delle prove (rito_Load le dà la larghezza dello
                    ' schermo, 1280 sotto xvfb-run)
                    AddHandler f.SizeChanged, Sub() If f.Width <> 1400 Then f.Width = 1400
                    GetType(CubeOffice.rito).GetField("AttivazioneForm", Privato).SetValue(f, True)
                    f.Show()
                    Application.DoEvents()
                    Dim barra As ToolStrip = CType(f.Controls.Find("tbLayout", True)(0), ToolStrip)
                    Dim pannello As ToolStripPanel = CType(barra.Parent, ToolStripPanel)
                    Assert.Equal("sopra", pannello.AccessibleName)
                    Dim scala As ToolStripItem = barra.Items("ListScale")
                    Assert.Equal("1:200", scala.Text)
                    Dim casella As New Rectangle(barra.Left + scala.Bounds.Left, barra.Top + scala.Bounds.Top, scala.Width, scala.Height)
                    Assert.True(pannello.ClientRectangle.Contains(casella), casella.ToString() & " fuori da " & pannello.ClientRectangle.ToString())
                End Sub)
    End Sub

End Class
