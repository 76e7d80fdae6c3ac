Imports CubeDoc.Types
Imports CubeDoc.classDoc
Imports System.Drawing.Drawing2D
Imports CubeDoc.files
Imports System.Math
Partial Public Class frm_trasf_coord
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on every selection change, including when the selection is cleared. Risolta must
    ''' already hold at least 16 entries, because the test reads indices 10, 11, 12 and 15.
    ''' </summary>
    Private Sub ListScartiPoli_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListScartiPoli.SelectedIndexChanged

        ' SelectedIndex is zero-based and point numbers start at 1, so row 0 gives point 1. With
        ' no selection, SelectedIndex is -1 and num_rif becomes 0.
        Dim num_rif As Int16 = ListScartiPoli.SelectedIndex + 1
        'Evidenzia i punti relativi alla trasformazione e setta come punto corrente quello selezionato 
        If Risolta(10) = True Or Risolta(11) = True Or Risolta(12) = True Or Risolta(15) = True Then
            ' Or evaluates all four operands, not just the first true one, so every index must
            ' exist even when Risolta(10) is already true. Nothing is highlighted until one of
            ' these transformations is solved.
            EvidenziaPuntoSel(num_rif)
        End If

    End Sub
    ''' <summary>
    ''' Overwrites the caption text set in the designer with localized messages, so it has to run
    ''' after the controls exist. The three tabs share message IDs 2323, 2324, 2327, 2305, 2328 and
    ''' 2329 for their matching controls. Changing one of those IDs changes the caption on all three
    ''' tabs.
    ''' </summary>
    Private Sub ApplicaMessaggi()
        'metto la text label
        LabelTit.Text = MsgLoader.GetMsg(2322)
        '"Lista dei punti omologhi utilizzati"

        'Baricentrica
        '-------------------

        'label su "Baricentrica"
        TabBaric.Text = MsgLoader.GetMsg(2281)
        'OpResiduiBar
        OpResiduiBar.Text = MsgLoader.GetMsg(2323)
        'OpCatastale
        OpCatastale.Text = MsgLoader.GetMsg(2296)
        'BtnRappBaric
        BtnRappBaric.Text = MsgLoader.GetMsg(2324)
        'X:
        Label54.Text = MsgLoader.GetMsg(1429)
        'y:
        Label53.Text = MsgLoader.GetMsg(1428)
        'Delta Y =
        Label52.Text = MsgLoader.GetMsg(2325)
        'Delta X =
        Label51.Text = MsgLoader.GetMsg(2326)
        'OpPondBaric:
        OpPondBaric.Text = MsgLoader.GetMsg(2327)
        'Coefficienti trasformazione:
        Label36.Text = MsgLoader.GetMsg(2305)
        'BtnRisolviGeoBaric
        BtnRisolviGeoBaric.Text = MsgLoader.GetMsg(2328)
        'Scarti trasformazione
        Label38.Text = MsgLoader.GetMsg(2329)
        'Rototraslazione (4 parametri)
        Label40.Text = MsgLoader.GetMsg(2330)

        'Affine
        '-------------------

        'label su "affine"
        TabAffine.Text = MsgLoader.GetMsg(2280)
        'OpResiduiAff
        OpResiduiAff.Text = MsgLoader.GetMsg(2323)
        'BtnRappAffine
        BtnRappAffine.Text = MsgLoader.GetMsg(2324)
        'op_pond_affine:
        op_pond_affine.Text = MsgLoader.GetMsg(2327)
        'Coefficienti trasformazione:
        Label13.Text = MsgLoader.GetMsg(2305)
        'BtnRisolviAffine
        BtnRisolviAffine.Text = MsgLoader.GetMsg(2328)
        'Scarti trasformazione
        Label12.Text = MsgLoader.GetMsg(2329)
        'Trasformazione affine (6 parametri)
        Label11.Text = MsgLoader.GetMsg(2331)

        'Poligonale
        ' -------------------

        'label su Poligonale
        TabPoli.Text = MsgLoader.GetMsg(2283)
        'OpPoli5G
        OpPoli5G.Text = MsgLoader.GetMsg(2332)
        'OpPoli4G
        OpPoli4G.Text = MsgLoader.GetMsg(2333)
        'OpResiduiPoli
        OpResiduiPoli.Text = MsgLoader.GetMsg(2323)
        'OpPoli3G
        OpPoli3G.Text = MsgLoader.GetMsg(2334)
        'OpPoli2G
        OpPoli2G.Text = MsgLoader.GetMsg(2335)
        'BtnRappPoli
        BtnRappPoli.Text = MsgLoader.GetMsg(2324)
        'OpPondPoli
        OpPondPoli.Text = MsgLoader.GetMsg(2327)
        'Coefficienti trasformazione:
        Label59.Text = MsgLoader.GetMsg(2305)
        'BtnCalcPoli
        BtnCalcPoli.Text = MsgLoader.GetMsg(2328)
        'Scarti trasformazione
        Label60.Text = MsgLoader.GetMsg(2329)
        'Trasformazione polinomiale
        Label61.Text = MsgLoader.GetMsg(2336)

        'Georeferenziazione
        ' -------------------

        'label su georeferenziazione
        Label2.Text = MsgLoader.GetMsg(2337)
        'BtnAnnulla
        BtnAnnulla.Text = MsgLoader.GetMsg(1324)
        'BtnGeoref
        BtnGeoref.Text = MsgLoader.GetMsg(2338)
        'Label1
        Label1.Text = MsgLoader.GetMsg(2339)
        '--- toolStrip ---
        'BtnSelRelative
        BtnSelRelative.ToolTipText = MsgLoader.GetMsg(2340)
        'BtnSelAssolute
        BtnSelAssolute.ToolTipText = MsgLoader.GetMsg(2341)
        'BtnAggPti
        BtnAggPti.ToolTipText = MsgLoader.GetMsg(2342)
        'BtnModifPeso
        BtnModifPeso.ToolTipText = MsgLoader.GetMsg(2343)
        'BtnOpenTrasf
        BtnOpenTrasf.ToolTipText = MsgLoader.GetMsg(2344)
        'BtnSaveTrasf
        BtnSaveTrasf.ToolTipText = MsgLoader.GetMsg(2345)
        'BtnCancTrasf
        BtnCancTrasf.ToolTipText = MsgLoader.GetMsg(2346)
        '------sBar-------
        'LblInfo
        LblInfo.Text = MsgLoader.GetMsg(164) + "..."
        'BtnInterrompi
        BtnInterrompi.Text = MsgLoader.GetMsg(2290)

        'metto la titolo
        Me.Text = MsgLoader.GetMsg(2347) 'Trasformazioni di coordinate


    End Sub

    ''' <summary>
    ''' struttura contenente tutte le informazioni relative ad un triangolo di georeferenziazione
    ''' delle carte colorimetriche, fotogrammetriche o della carta di progetto.
    ''' </summary>
    Private Structure TriGeoref
        ''' <summary>vertici delle coordinate relative sulla carta immagine.</summary>
        Public CoRel() As co2d
        ''' <summary>vertici delle coordinate assolute su carta di progetto.</summary>
        Public CoAss() As co2d
        ''' <summary>coeff.trasf. affine passante per i tre vertici.</summary>
        Public CTrasf() As Double
        ''' <summary>lato assoluto/lato relativo lungo direzione di riferimento.</summary>
        Public CoefScalaX As Double
        ''' <summary>lato assoluto/lato relativo lungo direzione perpendicolare.</summary>
        Public CoefScalaY As Double
    End Structure

End Class
