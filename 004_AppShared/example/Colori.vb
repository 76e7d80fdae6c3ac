Imports System.IO

Module Colori
    ' Apre la scelta colore come fa il gestore dei layer e scrive l'indice scelto
    ' (-10 nessuno, -1 da layer, altrimenti l'indice della tabella colori).
    Sub Main()
        ' i testi vengono dal file della lingua del programma, come in MsgLoader.SelectLanguage
        Dim testi As New Dictionary(Of Integer, String)
        For Each riga In File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../001_CubeOffice/Language/Italiano.txt"))
            Dim p As Integer = riga.IndexOf("="c)
            If p > 0 Then testi(CInt(riga.Substring(0, p))) = riga.Substring(p + 1)
        Next
        AppShared.MsgLoader.setExternalGetMsg(Function(id) testi(id))
        AppShared.GlobalColorTable.GlobalColorTable.LoadColorTableFromFile(0)
        Dim indice As Short = New AppShared.frm_colori().IndexColorSel(0)
        Console.WriteLine("colore scelto: " & indice)
    End Sub
End Module
