Imports System.Drawing
Imports System.Windows.Forms
Imports AppShared
Imports Xunit

' Il selettore colori aperto come fanno i chiamanti (frm_layer, frmImpostazioni): New frm_colori,
' IndexColorSel(modo) modale; la scelta si simula con i gestori del form quando si e' aperto.
Public Class ColorPickerTests

    Shared Sub New()
        ' il programma registra qui il suo GetMsg (MsgLoader.SelectLanguage)
        MsgLoader.setExternalGetMsg(Function(id) If(id = 1325, "Nessuno", If(id = 10327, "Da layer", "msg" & id)))
    End Sub

    Private Shared Function Scegli(ByVal modo As Short, ByVal scelta As Action(Of frm_colori)) As Short
        Dim frm As New frm_colori()
        AddHandler frm.Shown, Sub() scelta(frm)
        Return frm.IndexColorSel(modo)
    End Function

    Private Shared Sub Clicca(ByVal frm As frm_colori, ByVal nomeBottone As String)
        CType(frm.Controls.Find(nomeBottone, True)(0), Button).PerformClick()
    End Sub

    <Fact>
    Public Sub ColoreScelto_TornaAlChiamante()
        GlobalColorTable.GlobalColorTable.LoadColorTableFromFile(0)
        ' clic sulla tavolozza a (70, 40): riga che parte da 15, quarta colonna -> 45, poi OK
        Dim indice As Short = Scegli(0, Sub(f)
                                            f.PicColor_MouseClick(f, New MouseEventArgs(MouseButtons.Left, 1, 70, 40, 0))
                                            Clicca(f, "BtnOk")
                                        End Sub)
        Assert.Equal(45S, indice)
        ' il chiamante colora con la tabella, come frmImpostazioni con lbl_colore
        Assert.Equal(Color.FromArgb(153, 133, 76).ToArgb(), GlobalColorTable.GlobalColorTable.ColorTable(indice).ToArgb())
    End Sub

    <Fact>
    Public Sub Annulla_DaLayer_ESenzaScelta()
        Assert.Equal(-10S, Scegli(0, Sub(f)
                                         f.btn_5_Click(f, EventArgs.Empty)
                                         Clicca(f, "BtnAnnulla")
                                     End Sub))
        Assert.Equal(-1S, Scegli(0, Sub(f)
                                        f.btn_da_layer_Click(f, EventArgs.Empty)
                                        Clicca(f, "BtnOk")
                                    End Sub))
        ' OK senza aver scelto: "nessuno"
        Assert.Equal(-10S, Scegli(2, Sub(f) Clicca(f, "BtnOk")))
        ' i colori di sfondo si scelgono nel modo 2 (frmImpostazioni)
        Assert.Equal(257S, Scegli(2, Sub(f)
                                         f.btn_257_Click(f, EventArgs.Empty)
                                         Clicca(f, "BtnOk")
                                     End Sub))
    End Sub

    <Fact>
    Public Sub Tabella_ColoreSetteSegueLoSfondo()
        GlobalColorTable.GlobalColorTable.LoadColorTableFromFile(0)
        Assert.Equal(Color.White.ToArgb(), GlobalColorTable.GlobalColorTable.ColorTable(7).ToArgb())
        GlobalColorTable.GlobalColorTable.LoadColorTableFromFile(259)
        Assert.Equal(Color.Black.ToArgb(), GlobalColorTable.GlobalColorTable.ColorTable(7).ToArgb())
        ' gli altri indici vengono dal file della tabella
        Assert.Equal(Color.Red.ToArgb(), GlobalColorTable.Instance.ColorTable(1).ToArgb())
        Assert.Equal(Color.White.ToArgb(), GlobalColorTable.Instance.ColorTable(255).ToArgb())
    End Sub
End Class
