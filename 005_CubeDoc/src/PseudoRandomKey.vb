' Generates pseudo-random numbers and character keys from a 64-bit linear congruential step held
' in a single seed field. Every Random* call advances that shared seed once through MulAddWrap and
' returns a masked slice of it, so results depend on the order of calls across all three widths.
' GenKey draws one Random64 value per key character.
Option Strict On


Public Class PseudoRandomKey
    ' Linear Congruential Method
    ' X = (A * X + C) MOD M
    ' A = 22695477 
    ' C = 1
    ' M = 2^64

    Public Const RNGGENMAX64 As ULong = 9223372036854775807UL
    Public Const RNGGENMAX32 As UInteger = 2147483647UI
    Public Const RNGGENMAX16 As UShort = 32767US
    Public Const MULTIPLIER As ULong = CULng(22695477)
    Public Const INCREMENT As ULong = 1UL


    Private mSeed As ULong

    Public Sub New()
        ' Seeds from whole seconds elapsed since a fixed epoch on the local clock, so instances
        ' created within about the same second produce the same sequence.
        SetSeed(CType((DateTime.Now - New DateTime(1970, 1, 1)).TotalSeconds, ULong))
    End Sub

    Public Sub New(ByVal seed As ULong)
        SetSeed(seed)
    End Sub


    Public Function GetSeed() As ULong
        Return mSeed
    End Function

    Public Sub SetSeed(ByVal seed As ULong)
        ' Keeps only the low 63 bits and advances once, so the first value returned after seeding
        ' is already one step past the seed.
        mSeed = seed And RNGGENMAX64
        Random64()
    End Sub
    Public Function Random16() As UShort
        mSeed = MulAddWrap(MULTIPLIER, mSeed, INCREMENT)
        ' Takes bits 16 to 30 of the new state, giving 0 to 32767.
        Return CUShort((((mSeed >> 16) And CULng(RNGGENMAX16))))

    End Function


    Public Function Random32() As UInteger
        mSeed = MulAddWrap(MULTIPLIER, mSeed, INCREMENT)
        ' Takes the low 31 bits, giving 0 to 2147483647.
        Return CUInt((mSeed And CULng(RNGGENMAX32)))
    End Function

    Public Function Random64() As ULong

        mSeed = MulAddWrap(MULTIPLIER, mSeed, INCREMENT)
        Return mSeed And RNGGENMAX64
    End Function

    ' Computes (a * b + c) MOD 2^64 using 32-bit halves so no step exceeds the ULong range.
    Private Shared Function MulAddWrap(ByVal a As ULong, ByVal b As ULong, ByVal c As ULong) As ULong
        ' Visual Basic checks integer overflow by default, so a direct MULTIPLIER * mSeed could
        ' raise OverflowException instead of wrapping; the product of the two high halves is left
        ' out because it only affects bits 64 and above.
        Dim mask As ULong = &HFFFFFFFFUL
        Dim lo As ULong = (a And mask) * (b And mask) + (c And mask)
        Dim hi As ULong = (lo >> 32) + (((a >> 32) * (b And mask)) And mask) + (((a And mask) * (b >> 32)) And mask) + (c >> 32)
        Return ((hi And mask) << 32) Or (lo And mask)
    End Function

    Public Function GenKey(ByVal alphabet As String, ByVal keyLen As Integer) As String
        Dim ret As String = ""
        Dim alphabetsize As ULong = CULng(alphabet.Length)
        For i As Integer = 1 To keyLen


            ' alphabet must be non-empty, since Mod by zero throws; a keyLen of zero or less
            ' returns an empty string.
            Dim chIdx As Integer = CInt((Random64() Mod alphabetsize))
            ret &= alphabet.Chars(chIdx)
        Next
        Return ret

    End Function
End Class
