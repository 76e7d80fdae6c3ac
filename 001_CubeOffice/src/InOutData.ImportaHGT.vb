' Reads an SRTM3 HGT tile of 1201 by 1201 signed 16-bit heights into a temporary grid while
' tracking the lowest and highest valid height. It then appends a new entry to ThpDEM and copies
' the grid into it with columns shifted by one and rows reversed. Samples equal to -32768 are left
' out of the range and replaced by the minimum.
Imports System.IO
Imports System.Text
Imports CubeDoc.Types

Partial Public Class InOutData

#Region "Importazione DEM SRTM3 (file HGT)"
    Public Function ImportaDEM_SRTM3(ByVal FileHGT As String, ByVal OrigineX As Double, ByVal OrigineY As Double, ByVal PassoMagliaX As Single, ByVal PassoMagliaY As Single, ByVal NomeDEM As String, ByRef idN As Short) As Boolean
        Dim ctRiga As Integer
        Dim ctCol As Integer
        Dim QuoteHGT(,) As Integer
        Dim Campione(1) As Byte
        Dim QuotaMax As Single
        Dim QuotaMin As Single
        Dim ixDEM As Short
        Dim Codifica As New UnicodeEncoding(True, True)
        ' The file is opened before the Try, so a failed open throws without reaching the Finally.
        ' Once open, the reader is closed even if a read throws. The exception still leaves the
        ' function, which otherwise always returns True.
        Dim LettoreHGT As New BinaryReader(File.Open(FileHGT, FileMode.Open, FileAccess.Read, FileShare.Read), Codifica)
        Try

        ReDim QuoteHGT(1200, 1200)
        Dim Inizio As Integer = 0
        ' Start values lie outside any 16-bit height. If every sample is -32768 they stay as the
        ' DEM range, and every cell receives 9e30.
        QuotaMax = -9.0E+30F
        QuotaMin = 9.0E+30F
        For ctRiga = 0 To 1200
            For ctCol = 0 To 1200
                Campione = LettoreHGT.ReadBytes(2)
                ' HGT samples are big-endian, so the pair is reversed before BitConverter.ToInt16
                ' to put the first file byte in the high position on a little-endian machine. A
                ' short read at end of file makes ToInt16 throw.
                QuoteHGT(ctRiga, ctCol) = BitConverter.ToInt16(Campione.Reverse().ToArray(), Inizio)
                If QuoteHGT(ctRiga, ctCol) <> -32768 Then
                    If QuoteHGT(ctRiga, ctCol) > QuotaMax Then QuotaMax = QuoteHGT(ctRiga, ctCol)
                    If QuoteHGT(ctRiga, ctCol) < QuotaMin Then QuotaMin = QuoteHGT(ctRiga, ctCol)
                End If
            Next
        Next
        Finally
            LettoreHGT.Close()
            LettoreHGT.Dispose()
        End Try

        ' Appends one slot after the current upper bound, so ThpDEM must already be allocated. idN
        ' returns the new index.
        ixDEM = CShort(ThpDEM.GetUpperBound(0))
        ixDEM = CShort(ixDEM + 1)
        ReDim Preserve ThpDEM(ixDEM)
        ThpDEM(ixDEM).NColonne = 1201
        ThpDEM(ixDEM).NRighe = 1201
        ThpDEM(ixDEM).quotaM = New Single(1201, 1201) {}
        ThpDEM(ixDEM).magliaX = PassoMagliaX
        ThpDEM(ixDEM).magliaY = PassoMagliaY
        ThpDEM(ixDEM).Origine.x = OrigineX
        ThpDEM(ixDEM).Origine.y = OrigineY
        ThpDEM(ixDEM).Layer = LayerActive
        ThpDEM(ixDEM).Nome = NomeDEM
        ThpDEM(ixDEM).quotaMAX = QuotaMax
        ThpDEM(ixDEM).quotaMIN = QuotaMin
        ThpDEM(ixDEM).Trasp = 255

        For ctRiga = 0 To 1200
            For ctCol = 0 To 1200
                If QuoteHGT(ctRiga, ctCol) <> -32768 Then
                    ' quotaM has bounds 0..1201, and only 1..1201 are filled, leaving index 0 at
                    ' zero. Example: file row 0, column 0 lands in quotaM(1, 1201), and file row
                    ' 1200 lands at second index 1.
                    ThpDEM(ixDEM).quotaM(ctCol + 1, 1201 - ctRiga) = QuoteHGT(ctRiga, ctCol)
                Else
                    ThpDEM(ixDEM).quotaM(ctCol + 1, 1201 - ctRiga) = QuotaMin
                End If
            Next
        Next
        ThpDEM(ixDEM).Caricato = True
        idN = ixDEM
        QuoteHGT = Nothing
        Return True
    End Function
#End Region

    Private Structure DXFElem
        Public tipo As Short
        Public flag As Short
        Public layer As String
        Public Vert() As co3d
        Public Nvrt As Integer
        Public Color As Short
        Public Text As String
        Public angle As Single
        Public TextHeight As Single
        Public Block As String
        Public TextAttrib As String
        Public ang2 As Single
        Public TipoLinea As Integer
        Public TextFont As String
        Public BlkScale As co3d
        Public AttName() As String
        Public AttValue() As String
        Public AttNum As Short
    End Structure

    Public Enum RisultatoCancellaLavoro As Integer
        annullato = 0
        eseguito = 1
    End Enum

    Private Structure rkLayer
        Public nome As String
        Public Visible As Boolean
        Public Color As Integer
        Public TipoLinea As Short
        Public NoPrint As Boolean
    End Structure

    Private Structure sup_part
        Public particella As String
        Public superficie As Single
    End Structure

End Class
