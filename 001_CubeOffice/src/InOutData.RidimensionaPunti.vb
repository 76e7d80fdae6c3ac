' Resizes every per-point array of one field book, inside one measurement book of the shared
' var_global store, to a single common upper bound. The routine returns nothing and writes
' straight into global state, so any point data held in that field book before the call is lost.
Imports CubeDoc.Types
Imports CubeOffice.TypeCube
Imports CubeDoc
Imports CubeADriver
Partial Public Class InOutData

#Region "PREMI IL TASTO INCOGNITO PER RIDIMENSIONARE"

    ''' <summary>
    ''' totlib picks the book in LibrettiMisure, contas picks the field book inside it, and conta is
    ''' an upper bound, not a count. With conta = 4, every array gets five slots, indices 0 to 4,
    ''' and conta = -1 gives empty arrays. totlib and contas must already index existing elements.
    ''' </summary>
    Public Shared Sub RidimensionaPuntoLib(ByVal totlib As Integer, ByVal contas As Integer, ByVal conta As Integer)
        ' Without Preserve, each array is replaced by a fresh one whose slots hold the element
        ' type's default value (Nothing, 0 or False).
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).NomePunto(conta)
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).HpPunto(conta)
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).InfoPunto(conta)
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).CodicePunto(conta)
        ' The five LO, five LV and six DT arrays take the same bound as the name arrays, so a
        ' point index valid in one is valid in all.
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).LOdiritta(conta)
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).LOrovescia(conta)
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).LOmedia(conta)
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).LOcorretta(conta)
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).LOcalcolo(conta)
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).LVdiritta(conta)
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).LVrovescia(conta)
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).LVmedia(conta)
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).LVcorretta(conta)
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).LVcalcolo(conta)
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).DTdiritta(conta)
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).DTrovescia(conta)
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).DTmedia(conta)
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).DTcorretta(conta)
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).DTcalcolo(conta)
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).DTorizzontale(conta)
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).Dislivello(conta)
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).Temperatura(conta)
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).Pressione(conta)
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).ECCtrasversale(conta)
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).ECCorizzontale(conta)
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).CostantePrisma(conta)
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).TipoPunto(conta)
        ' Slots of a reference type start as Nothing, so their members cannot be read until the
        ' slot is filled.
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).CoordinatePunto(conta)
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).GeografichePunto(conta)
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).SchedaPunto(conta)
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).PhotoPunto(conta)
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).StratoPunto(conta)
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).AttivoPunto(conta)
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).LayerPunto(conta)
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).ColoreSimbPunto(conta)
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).ColoreTxtPunto(conta)
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).DimSimbPunto(conta)
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).RotSimbPunto(conta)
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).HFontPunto(conta)
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).NomeFontPunto(conta)
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).OffsetPunto(conta)
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).SimboloPunto(conta)
        ' Any further per-point array in the field book needs its own ReDim here, or its length
        ' will drift from the others after a resize.
        ReDim var_global.LibrettiMisure(totlib).FieldBook(contas).TempoMisura(conta)
    End Sub

#End Region


End Class
