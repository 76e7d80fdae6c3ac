Imports System.IO

''' <summary>
''' Finestra di scelta del sistema di riferimento (Frm_RifDatum con il nome usato dai chiamanti).
''' Elenca paesi e sistemi di ReferenceSystemsData.db3 e i geoidi della cartella Geoids; alla
''' conferma legge il sistema scelto in Params.SistemaRiferimento e lo rende quello in uso.
''' Annulla resta True se la finestra si chiude senza conferma.
''' </summary>
Public Class Frm_refDatum
    Inherits Frm_RifDatum

    Public Class RefDatumDlgParams
        ''' <summary>
        ''' Input and output of the dialog: it is read in Load to preselect the combos and replaced
        ''' with the chosen system on OK.
        ''' </summary>
        Public SistemaRiferimento As Geodesia.ReferenceSystem
    End Class

    ''' <summary>
    ''' Starts True, so closing the window with its close box counts as a cancel. Only BtnOk_Click
    ''' sets it to False.
    ''' </summary>
    Public Annulla As Boolean = True
    Public DaDoveViene As String = ""

    Private Params As RefDatumDlgParams
    Private ListaSistemi As List(Of RefSysDatumDB.CountryRefSystemData)
    ''' <summary>
    ''' First item of the geoid combo (index 0). It is also the fallback when the current geoid name
    ''' is not among the files.
    ''' </summary>
    Private Const NessunGeoide As String = "Null"

    Public Sub New(ByVal DlgParams As RefDatumDlgParams)
        MyBase.New()
        Params = DlgParams
    End Sub

    Private Sub Frm_refDatum_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' GetMsg calls the delegate registered with MsgLoader.setExternalGetMsg, so that delegate
        ' must be set before this form loads.
        Text = AppShared.MsgLoader.GetMsg(2521)
        LblPaese.Text = AppShared.MsgLoader.GetMsg(10113)
        LblSistema.Text = AppShared.MsgLoader.GetMsg(10114)
        LblGeoide.Text = AppShared.MsgLoader.GetMsg(10115)
        BtnAnnulla.Text = AppShared.MsgLoader.GetMsg(1324)
        ' The database opened here is shut down in FormClosed, which runs on both the OK path and
        ' the cancel path.
        RefSysDatumDB.InitRefSysDatumDB()
        RefSysDatumDB.CountryList_LoadComboBox(ComboBoxPaese)

        ComboBoxGeoide.Items.Add(NessunGeoide)
        Dim Cartella As String = AppSharedCS.AppParameterSet.GetDataFolder() & "Geoids"
        If Directory.Exists(Cartella) Then
            For Each f As String In Directory.GetFiles(Cartella)
                ComboBoxGeoide.Items.Add(Path.GetFileName(f))
            Next
        End If

        Dim rs As Geodesia.ReferenceSystem = Params.SistemaRiferimento
        ' Selecting the country fires SelectedIndexChanged, which fills ComboBoxSistema. That is
        ' why the system can be searched only after this line.
        ComboBoxPaese.SelectedIndex = ComboBoxPaese.FindStringExact(rs.NomePaese)
        ComboBoxSistema.SelectedIndex = ComboBoxSistema.FindStringExact(rs.Proiezione & " / " & rs.Datum)
        ' A geoid name of Nothing is searched as an empty string. A name with no matching file
        ' gives -1, so the "Null" entry is selected.
        Dim g As Integer = ComboBoxGeoide.FindStringExact(If(rs.NomeGeoide, ""))
        ComboBoxGeoide.SelectedIndex = If(g < 0, 0, g)
    End Sub

    Private Sub ComboBoxPaese_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxPaese.SelectedIndexChanged
        Dim IdPaese As String = RefSysDatumDB.CountryList_CountryIDFromCountryName(ComboBoxPaese.Text)
        ' Each country change rebuilds ListaSistemi and the system combo from the database.
        ListaSistemi = RefSysDatumDB.GetCountryRefSystemDataListByCountryID(IdPaese)
        RefSysDatumDB.RefSysList_LoadComboBox(ComboBoxSistema, ListaSistemi)
    End Sub

    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles BtnOk.Click
        Dim rec As RefSysDatumDB.CountryRefSystemData = TryCast(ComboBoxSistema.SelectedItem, RefSysDatumDB.CountryRefSystemData)
        ' With no system selected the click does nothing and the dialog stays open.
        If rec Is Nothing Then Exit Sub

        Dim rs As Geodesia.ReferenceSystem = Params.SistemaRiferimento
        ' Fills rs from the database using the country, projection and datum names. The geoid is
        ' set afterwards from the combo text, so "Null" is stored when no geoid is chosen.
        Geodesia.LeggeDatumProiezioni(ComboBoxPaese.Text, rec.ProjectionName, rec.DatumName, rs)
        rs.NomeGeoide = ComboBoxGeoide.Text
        Params.SistemaRiferimento = rs
        ' The chosen system is written back to Params and made the one in use before the form
        ' closes.
        Geodesia.ImpostaSistemaInUso(rs)

        Annulla = False
        Me.Close()
    End Sub

    Private Sub BtnAnnulla_Click(sender As Object, e As EventArgs) Handles BtnAnnulla.Click
        Annulla = True
        Me.Close()
    End Sub

    Private Sub Frm_refDatum_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        RefSysDatumDB.ShutDownRefSysDatumDB()
    End Sub

End Class
