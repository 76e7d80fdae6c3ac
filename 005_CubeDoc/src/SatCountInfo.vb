''' <summary>
''' Holds three Short counts labelled minimum, average and maximum; both setters narrow Integer
''' arguments with CShort, which throws OverflowException outside -32768 to 32767.
''' </summary>
<Serializable()> _
   Public Structure SatCountInfo
    Public minCount As Short
    Public avgCount As Short
    Public maxCount As Short

    Public Sub setAllTo(ByVal count As Integer)
        minCount = CShort(count)
        avgCount = CShort(count)
        maxCount = CShort(count)
    End Sub
    Public Sub setCounts(ByVal cMin As Integer, ByVal cAvg As Integer, ByVal cMax As Integer)
        minCount = CShort(cMin)
        avgCount = CShort(cAvg)
        maxCount = CShort(cMax)
    End Sub

End Structure
