' Stores a point name as trimmed text plus a case-insensitive hash, and treats it as structured
' text: Split reads it from the end as prefix, optional separator, trailing number with its digit
' count, and an optional "(n)" duplicate suffix. Comparisons either order those parsed parts or
' compare the raw text. MakeNext, MakePrev, MakeDuplicate and ResetDuplicateNumber edit the parsed
' parts and rebuild the text through SetValue with a PointStdNameSplittedData. The data object is
' created lazily, and a name with no data or with hash -1 counts as empty, so setters that write
' the text call CalcHash afterwards to keep the hash matching it.
Option Strict On

Public Class PointStdName
    ''' <summary>
    ''' Upper bound for the numeric part; MakeNext wraps to 1 and advances the prefix instead of
    ''' going past it.
    ''' </summary>
    Public Const __MAXNUMBERPART As Long = Long.MaxValue
    Public Const __MAXDUPNUMBERPART As Long = Integer.MaxValue
    Public Const __MAXHASH As Long = Integer.MaxValue

    ''' <summary>
    ''' Stays Nothing until a setter calls AllocData; both Nothing and a reset instance read as
    ''' empty, and public methods test for Nothing, directly or through IsEmpty, before using it.
    ''' </summary>
    Private m_Data As PointStdNameData = Nothing

    ''' <summary>
    ''' Holds the text and its hash together so Clone copies both in one step; a hash of -1 marks
    ''' empty text.
    ''' </summary>
    Private Class PointStdNameData
        Public hash As Integer
        Public code As String

        Public Sub New()
            Me.Reset()
        End Sub

        Public Sub New(ByVal other As PointStdNameData)
            hash = other.hash
            code = other.code
        End Sub

        Public Sub Reset()
            hash = -1
            code = ""
        End Sub

        Public Function Clone() As PointStdNameData
            Return New PointStdNameData(Me)
        End Function
    End Class

    ''' <summary>
    ''' Parsed parts of a name; the defaults (Chr(0) separator, number and dupNumber -1, zero
    ''' digits) mean the part is absent, and SetValue(sc) omits absent parts when rebuilding.
    ''' </summary>
    Public Class PointStdNameSplittedData
        Public prefix As String = ""
        Public separator As Char = Chr(0)
        Public numberNumDigits As Integer = 0
        Public number As Long = -1
        Public dupNumber As Integer = -1
        Public Sub New()
        End Sub
    End Class
    ''' <summary>
    ''' Creates the data only when missing, so existing text survives; callers reset it afterwards
    ''' when they mean to overwrite.
    ''' </summary>
    Public Sub AllocData()
        If IsNothing(m_Data) Then
            m_Data = New PointStdNameData
        End If
    End Sub
    ''' <summary>
    ''' freeData True drops the data object; False keeps it but resets it to empty text and hash -1.
    ''' Either way the name then reads as empty.
    ''' </summary>
    Private Sub ClearData(ByVal freeData As Boolean)
        If Not IsNothing(m_Data) Then
            If freeData Then
                m_Data = Nothing
            Else
                m_Data.Reset()
            End If
        End If
    End Sub
    Public Sub New()
        m_Data = Nothing
    End Sub

    Public Sub New(ByVal other As PointStdName)

        m_Data = Nothing
        SetValue(other)
    End Sub

    Public Sub New(ByVal str As String)

        m_Data = Nothing
        SetValue(str)
    End Sub

    Public Sub New(ByVal val As Long)

        m_Data = Nothing
        SetValue(val)
    End Sub

    ''' <summary>
    ''' Copies other's data through Clone so later edits to one name do not show in the other; when
    ''' other has no data this name becomes empty. other itself must not be Nothing.
    ''' </summary>
    Public Function SetValue(ByVal other As PointStdName) As PointStdName
        If Not IsNothing(other.m_Data) Then
            m_Data = other.m_Data.Clone
        Else
            ClearData(False)
        End If

        Return Me
    End Function


    Public Function SetValue(ByVal str As String) As PointStdName
        Return Parse(str)
    End Function


    ''' <summary>
    ''' Stores the decimal text of val, so 42 becomes "42", which Split later reads as number 42
    ''' with no prefix.
    ''' </summary>
    Public Function SetValue(ByVal val As Long) As PointStdName
        AllocData()
        m_Data.Reset()
        m_Data.code = CStr(val)
        CalcHash()
        Return Me
    End Function
    ''' <summary>
    ''' Rebuilds the text from parts: prefix, separator if not Chr(0), number if not negative, then
    ''' "(dupNumber)" if not negative. Prefix "P", separator "-", number 12, numberNumDigits 3 and
    ''' dupNumber 3 give "P-012(3)".
    ''' </summary>
    Public Function SetValue(ByVal sc As PointStdNameSplittedData) As PointStdName
        AllocData()
        m_Data.Reset()
        m_Data.code = sc.prefix
        If sc.separator <> Chr(0) Then
            m_Data.code &= sc.separator
        End If
        If sc.number >= 0 Then
            If sc.numberNumDigits = 0 Then
                m_Data.code &= sc.number
            Else
                ' numberNumDigits is a minimum width: 7 with width 3 gives "007", while 1000 with
                ' width 3 keeps all four digits.
                Dim num_digits As Integer = sc.number.ToString("D").Length
                If num_digits < sc.numberNumDigits Then
                    num_digits = sc.numberNumDigits
                End If
                m_Data.code &= sc.number.ToString("D" & num_digits.ToString)
            End If
        End If
        If sc.dupNumber >= 0 Then
            m_Data.code &= String.Format("({0})", sc.dupNumber)
        End If
        CalcHash()
        Return Me
    End Function

    Public Overrides Function ToString() As String
        If Not IsNothing(m_Data) Then
            Return m_Data.code
        End If
        Return ""
    End Function

    Public Function IsPrefixEmpty() As Boolean
        Return (GetPrefix.Length = 0)
    End Function

    ''' <summary>
    ''' Each part getter re-parses the text through Split and, for an empty name, returns the absent
    ''' value without parsing; IsPrefixEmpty is therefore also True for empty names.
    ''' </summary>
    Public Function GetPrefix() As String
        If IsEmpty() Then
            Return ""
        End If
        Return Split().prefix
    End Function

    Public Function GetNumber() As Long
        If IsEmpty() Then
            Return -1
        End If
        Return Split().number
    End Function

    Public Function GetSeparator() As Char
        If IsEmpty() Then
            Return Chr(0)
        End If
        Return Split().separator
    End Function

    Public Function GetDuplicateNumber() As Integer
        If IsEmpty() Then
            Return -1
        End If
        Return Split().dupNumber
    End Function

    ''' <summary>
    ''' Returns -1 both for a name with no data and for empty text.
    ''' </summary>
    Public Function GetHash() As Integer
        If IsNothing(m_Data) Then
            Return -1
        End If
        Return m_Data.hash
    End Function

    ''' <summary>
    ''' Case-insensitive equality of the whole text. No data on one side equals an empty or missing
    ''' name on the other. The hash is built from the lower-cased text, so differing hashes reject
    ''' early before the full string comparison. other must not be Nothing.
    ''' </summary>
    Public Function IsSameCode(ByVal other As PointStdName) As Boolean
        If Me Is other Then
            Return True
        End If
        Dim lhs As PointStdNameData = Me.m_Data
        Dim rhs As PointStdNameData = other.m_Data
        If IsNothing(lhs) Then
            Return IsNothing(rhs) Or other.IsEmpty()
        End If
        If IsNothing(rhs) Then
            Return IsEmpty()
        End If
        If lhs.hash <> rhs.hash Then
            Return False
        End If
        Return (0 = String.Compare(lhs.code, rhs.code, True))
    End Function


    ''' <summary>
    ''' Same as IsSameCode but the final comparison is case-sensitive; the hash reject still holds
    ''' because equal text gives equal hashes.
    ''' </summary>
    Public Function IsSameCodeCS(ByVal other As PointStdName) As Boolean
        If Me Is other Then
            Return True
        End If
        Dim lhs As PointStdNameData = Me.m_Data
        Dim rhs As PointStdNameData = other.m_Data
        If IsNothing(lhs) Then
            Return IsNothing(rhs) Or other.IsEmpty()
        End If
        If IsNothing(rhs) Then
            Return IsEmpty()
        End If
        If lhs.hash <> rhs.hash Then
            Return False
        End If
        Return (0 = String.Compare(lhs.code, rhs.code, False))
    End Function


    ''' <summary>
    ''' Unlike the PointStdName overload, this compares parsed parts through Compare, so "P1(0)"
    ''' matches "P1" here, since a zero duplicate number parses as absent, but not through
    ''' IsSameCode(PointStdName).
    ''' </summary>
    Public Function IsSameCode(ByVal other As String) As Boolean
        Return (0 = Me.Compare(other))
    End Function


    Public Function IsSameCodeCS(ByVal other As String) As Boolean
        Return (0 = Me.CompareCS(other))
    End Function


    ''' <summary>
    ''' Orders parsed parts: prefix ignoring case, then separator character code, then digit count,
    ''' then number value, then duplicate number. Because digit count comes before value, "P9" &lt;
    ''' "P10" but also "P10" &lt; "P009". Missing data sorts first and equals an empty name. Only
    ''' the prefix step can return values other than -1, 0 or 1, so callers should test the sign.
    ''' </summary>
    Public Function Compare(ByVal other As PointStdName) As Integer
        If Me Is other Then
            Return 0
        End If
        Dim lhs As PointStdNameData = Me.m_Data
        Dim rhs As PointStdNameData = other.m_Data
        If IsNothing(lhs) Then
            If IsNothing(rhs) Or other.IsEmpty() Then
                Return 0
            End If
            Return -1
        End If
        If IsNothing(rhs) Then
            If IsEmpty() Then
                Return 0
            End If
            Return 1
        End If
        Dim codeLhs As PointStdNameSplittedData = Split()
        Dim codeRhs As PointStdNameSplittedData = other.Split()
        Dim ret As Integer = String.Compare(codeLhs.prefix, codeRhs.prefix, True)
        If (ret = 0) Then
            If codeLhs.separator <> codeRhs.separator Then
                If codeLhs.separator < codeRhs.separator Then
                    ret = -1
                Else
                    ret = 1
                End If
            ElseIf codeLhs.numberNumDigits <> codeRhs.numberNumDigits Then
                If codeLhs.numberNumDigits < codeRhs.numberNumDigits Then
                    ret = -1
                Else
                    ret = 1
                End If
            ElseIf codeLhs.number <> codeRhs.number Then
                If codeLhs.number < codeRhs.number Then
                    ret = -1
                Else
                    ret = 1
                End If
            ElseIf codeLhs.dupNumber <> codeRhs.dupNumber Then
                If codeLhs.dupNumber < codeRhs.dupNumber Then
                    ret = -1
                Else
                    ret = 1
                End If

            End If
        End If
        Return ret

    End Function
    ''' <summary>
    ''' Same ordering as Compare except that prefixes are compared case-sensitively.
    ''' </summary>
    Public Function CompareCS(ByVal other As PointStdName) As Integer
        If Me Is other Then
            Return 0
        End If
        Dim lhs As PointStdNameData = Me.m_Data
        Dim rhs As PointStdNameData = other.m_Data
        If IsNothing(lhs) Then
            If IsNothing(rhs) Or other.IsEmpty() Then
                Return 0
            End If
            Return -1
        End If
        If IsNothing(rhs) Then
            If IsEmpty() Then
                Return 0
            End If
            Return 1
        End If

        Dim codeLhs As PointStdNameSplittedData = Split()
        Dim codeRhs As PointStdNameSplittedData = other.Split()
        Dim ret As Integer = String.Compare(codeLhs.prefix, codeRhs.prefix, False)
        If (ret = 0) Then
            If codeLhs.separator <> codeRhs.separator Then
                If codeLhs.separator < codeRhs.separator Then
                    ret = -1
                Else
                    ret = 1
                End If
            ElseIf codeLhs.numberNumDigits <> codeRhs.numberNumDigits Then
                If codeLhs.numberNumDigits < codeRhs.numberNumDigits Then
                    ret = -1
                Else
                    ret = 1
                End If
            ElseIf codeLhs.number <> codeRhs.number Then
                If codeLhs.number < codeRhs.number Then
                    ret = -1
                Else
                    ret = 1
                End If
            ElseIf codeLhs.dupNumber <> codeRhs.dupNumber Then
                If codeLhs.dupNumber < codeRhs.dupNumber Then
                    ret = -1
                Else
                    ret = 1
                End If

            End If
        End If
        Return ret
    End Function


    ''' <summary>
    ''' Parses other into a temporary name, which trims it; Nothing becomes an empty name.
    ''' </summary>
    Public Function Compare(ByVal other As String) As Integer
        Dim otherPS As New PointStdName(other)
        Return Compare(otherPS)
    End Function


    Public Function CompareCS(ByVal other As String) As Integer
        Dim otherPS As New PointStdName(other)
        Return CompareCS(otherPS)
    End Function


    ''' <summary>
    ''' Compares the whole text without splitting, so "P10" sorts before "P9" here, unlike Compare;
    ''' missing data is handled as in Compare.
    ''' </summary>
    Public Function StringCompare(ByVal other As PointStdName) As Integer
        If Me Is other Then
            Return 0
        End If
        Dim lhs As PointStdNameData = Me.m_Data
        Dim rhs As PointStdNameData = other.m_Data
        If IsNothing(lhs) Then
            If IsNothing(rhs) Or other.IsEmpty() Then
                Return 0
            End If
            Return -1
        End If
        If IsNothing(rhs) Then
            If IsEmpty() Then
                Return 0
            End If
            Return 1
        End If
        Return (String.Compare(lhs.code, rhs.code, True))
    End Function

    ''' <summary>
    ''' Case-sensitive form of StringCompare.
    ''' </summary>
    Public Function StringCompareCS(ByVal other As PointStdName) As Integer
        If Me Is other Then
            Return 0
        End If
        Dim lhs As PointStdNameData = Me.m_Data
        Dim rhs As PointStdNameData = other.m_Data
        If IsNothing(lhs) Then
            If IsNothing(rhs) Or other.IsEmpty() Then
                Return 0
            End If
            Return -1
        End If
        If IsNothing(rhs) Then
            If IsEmpty() Then
                Return 0
            End If
            Return 1
        End If
        Return (String.Compare(lhs.code, rhs.code, False))
    End Function


    Public Function StringCompare(ByVal other As String) As Integer
        Dim otherPS As New PointStdName(other)
        Return StringCompare(otherPS)
    End Function


    Public Function StringCompareCS(ByVal other As String) As Integer
        Dim otherPS As New PointStdName(other)
        Return StringCompareCS(otherPS)
    End Function


    ''' <summary>
    ''' Trims surrounding white space before storing; Nothing or all-space input leaves empty text
    ''' with hash -1, which IsEmpty reports as empty.
    ''' </summary>
    Public Function Parse(ByVal str As String) As PointStdName
        AllocData()
        m_Data.Reset()
        If Not IsNothing(str) Then
            m_Data.code = str.Trim
        End If
        CalcHash()
        Return Me
    End Function

    ''' <summary>
    ''' Tests the hash, not the text, so it relies on CalcHash having run after the last write to
    ''' the code.
    ''' </summary>
    Public Function IsEmpty() As Boolean
        If IsNothing(m_Data) OrElse m_Data.hash < 0 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Empty text keeps -1. Otherwise, starting from 1, each lower-cased character updates hash =
    ''' (hash * 17 + Asc(c) * 19) Mod 2^31, which keeps the running Long below 2^31 so CInt cannot
    ''' overflow. For "a": 1 * 17 + 97 * 19 = 1860.
    ''' </summary>
    Private Sub CalcHash()
        If Not IsNothing(m_Data) Then
            Dim hash As Long = -1
            If m_Data.code.Length > 0 Then
                hash = 1
                Dim lowerStr As String = m_Data.code.ToLower()
                For Each c As Char In lowerStr
                    hash = (hash * 17 + Asc(c) * 19) Mod &H80000000L
                Next
                hash = hash Mod &H80000000L
            End If
            m_Data.hash = CInt(hash)
        End If
    End Sub

    ''' <summary>
    ''' Any character that is not an ASCII letter or digit counts, including spaces and non-ASCII
    ''' letters.
    ''' </summary>
    Public Shared Function IsSeparatorChar(ByVal c As Char) As Boolean
        If (c >= "A" And c <= "Z") Then
            Return False
        End If
        If (c >= "a" And c <= "z") Then
            Return False
        End If
        If (c >= "0" And c <= "9") Then
            Return False
        End If
        Return True
    End Function


    ''' <summary>
    ''' Parses from the end in three stages: a trailing "(n)" of digits and spaces, then the
    ''' trailing run of digits, then one separator character; what remains is the prefix. Callers
    ''' ensure the data exists first. Tracing "P-012 (3)": dupNumber 3, the space before "(" is
    ''' skipped, digits "012" give number 12 with numberNumDigits 3, "-" becomes the separator, and
    ''' the prefix is "P".
    ''' </summary>
    Private Function Split() As PointStdNameSplittedData
        Dim ret As New PointStdNameSplittedData()
        Dim charPos, startPos, endPos, dupPosStart, dupPosEnd, idx As Integer
        Dim c As Char

        If Not IsNothing(m_Data) And m_Data.code.Length > 0 Then
            startPos = 0
            endPos = m_Data.code.Length - 1
            dupPosStart = -1
            dupPosEnd = -1

            ' Scans leftwards: the last character must be ")", then only digits or spaces may
            ' appear until "(" closes the suffix; anything else, or a second ")", leaves dupPosEnd
            ' at -1 so no suffix is taken.
            For charPos = endPos + 1 To startPos + 1 Step -1
                c = m_Data.code.Chars(charPos - 1)
                If c = ")" Then
                    If dupPosStart >= 0 Then
                        Exit For
                    End If
                    dupPosStart = charPos - 1
                Else
                    If dupPosStart < 0 Then
                        Exit For
                    End If
                    If c = "(" Then
                        If dupPosStart < 0 Then
                            Exit For
                        End If
                        dupPosEnd = charPos - 1
                        Exit For
                    Else
                        If (c < "0" Or c > "9") And c <> " " Then
                            Exit For
                        End If
                    End If
                End If
            Next
            If dupPosStart >= 0 And dupPosEnd >= 0 Then
                Try
                    ' A value that fails to convert becomes 0, and 0 is then stored as -1, so
                    ' "(0)" is cut off before the number is parsed but reads as no duplicate
                    ' number.
                    ret.dupNumber = CInt(m_Data.code.Substring(dupPosEnd + 1, dupPosStart - dupPosEnd - 1))
                Catch
                    ret.dupNumber = 0
                End Try
                If ret.dupNumber = 0 Then
                    ret.dupNumber = -1
                End If
                endPos = dupPosEnd - 1
                ' Skips spaces and control characters between the rest of the name and "(", so
                ' they are not kept when the parts are rebuilt.
                While endPos >= startPos
                    c = m_Data.code.Chars(endPos)
                    If c > " " Then
                        Exit While
                    End If
                    endPos -= 1
                End While
            End If

            charPos = endPos + 1
            ' Counts the trailing digits; c is left holding the character that stopped the count,
            ' which the separator test below reuses.
            While charPos > startPos
                c = m_Data.code.Chars(charPos - 1)
                If (c < "0" Or c > "9") Then
                    Exit While
                End If
                charPos -= 1
                ret.numberNumDigits += 1
            End While
            If charPos <= endPos Then
                Try
                    ' A digit run too long for a Long falls back to number 1 while keeping its
                    ' digit count.
                    ret.number = CLng(m_Data.code.Substring(charPos, ret.numberNumDigits))
                Catch
                    ret.number = 1
                End Try
                endPos = charPos - 1
            End If
            ' Only one non-alphanumeric character directly before the number, or the last
            ' remaining character when there is no number, becomes the separator; any others stay
            ' in the prefix.
            If endPos >= startPos AndAlso IsSeparatorChar(c) Then
                ret.separator = c
                endPos -= 1
            End If
            idx = endPos + 1 - startPos
            If idx > 0 Then
                ret.prefix = m_Data.code.Substring(startPos, idx)
            End If
        End If
        Return ret
    End Function


    ''' <summary>
    ''' A name with no data becomes "A(2)". Otherwise an absent duplicate number starts at 2 and an
    ''' existing one rises by one: "P12" gives "P12(2)", then "P12(3)". An allocated but empty name
    ''' becomes "(2)". Rebuilding through SetValue also drops spaces before "(".
    ''' </summary>
    Public Function MakeDuplicate() As PointStdName
        If IsNothing(m_Data) Then
            AllocData()
            m_Data.Reset()
            m_Data.code = "A(2)"
            CalcHash()
        Else
            Dim sc As PointStdNameSplittedData = Split()
            If sc.dupNumber <= 0 Then
                sc.dupNumber = 2
            Else
                sc.dupNumber += 1
            End If
            SetValue(sc)
        End If
        Return Me
    End Function


    ''' <summary>
    ''' Removes the suffix only when Split found a non-zero duplicate number; "P1(0)" keeps its
    ''' "(0)" because it parses as absent.
    ''' </summary>
    Public Function ResetDuplicateNumber() As PointStdName
        If Not IsEmpty() Then
            Dim sc As PointStdNameSplittedData = Split()
            If sc.dupNumber >= 0 Then
                sc.dupNumber = -1
                SetValue(sc)
            End If
        End If
        Return Me
    End Function


    ''' <summary>
    ''' Leaves empty names unchanged. Otherwise it drops any duplicate suffix, then increments the
    ''' number; if there is none, or it is already __MAXNUMBERPART (which wraps to 1), it advances
    ''' the prefix like an odometer. Padding width is kept, so "P-009" gives "P-010".
    ''' </summary>
    Public Function MakeNext() As PointStdName
        If Not IsEmpty() Then
            Dim sc As PointStdNameSplittedData = Split()
            If sc.dupNumber >= 0 Then
                sc.dupNumber = -1
                SetValue(sc)
                If IsEmpty() Then
                    m_Data.code = "Z"
                End If
            End If
            Dim changePrefix As Boolean = True
            If sc.number >= 0 Then

                If (sc.number < __MAXNUMBERPART) Then
                    sc.number += 1
                    changePrefix = False
                Else
                    sc.number = CLng(1)
                End If
            End If
            If changePrefix Then

                ' A name with neither prefix nor number, such as "-", becomes "P-".
                If (sc.prefix.Length = 0) Then
                    sc.prefix = "P"
                Else
                    Dim lastIdx As Integer = sc.prefix.Length - 1
                    Dim idx As Integer = lastIdx
                    ' Walks right to left: digits, lower-case and upper-case letters each roll
                    ' over within their own range and carry left, while separator characters are
                    ' skipped unchanged, so "AZ" gives "BA".
                    While (idx >= 0)
                        Dim c As Char = sc.prefix.Chars(idx)
                        If Not IsSeparatorChar(c) Then
                            If (c >= "0"c And c <= "9"c) Then
                                If (c < "9"c) Then
                                    c = Chr(Asc(c) + 1)
                                    sc.prefix = ChangeCharacter(sc.prefix, c, idx)
                                    Exit While
                                End If
                                c = "0"c
                                sc.prefix = ChangeCharacter(sc.prefix, c, idx)
                            ElseIf (c >= "a"c And c <= "z"c) Then
                                If (c < "z"c) Then
                                    c = Chr(Asc(c) + 1)
                                    sc.prefix = ChangeCharacter(sc.prefix, c, idx)
                                    Exit While
                                End If
                                c = "a"c
                                sc.prefix = ChangeCharacter(sc.prefix, c, idx)
                            ElseIf (c >= "A"c And c <= "Z"c) Then
                                If (c < "Z"c) Then
                                    c = Chr(Asc(c) + 1)
                                    sc.prefix = ChangeCharacter(sc.prefix, c, idx)
                                    Exit While
                                End If
                                c = "A"c
                                sc.prefix = ChangeCharacter(sc.prefix, c, idx)
                            End If
                        End If
                        idx -= 1
                    End While
                    ' Reached when the carry runs past the first character or the prefix holds no
                    ' letter or digit: the prefix grows by one and becomes all "a" or all "A",
                    ' lower-case when the first character sorts at or after "a". "zz" gives "aaa",
                    ' and "9Z" gives "AAA" because its first character is "0" after the carry.
                    If (idx < 0) Then

                        If (sc.prefix.Chars(0) >= "a"c) Then
                            sc.prefix = New String("a"c, sc.prefix.Length + 1)
                        Else
                            sc.prefix = New String("A"c, sc.prefix.Length + 1)
                        End If
                    End If

                End If

            End If

            SetValue(sc)
        End If
        Return Me
    End Function

    ''' <summary>
    ''' Mirror of MakeNext: drops any duplicate suffix, decrements a positive number, and when the
    ''' number is 0 sets it to 99 and steps the prefix back with borrow; "B0" gives "A99" and
    ''' "P-000" gives "O-099".
    ''' </summary>
    Public Function MakePrev() As PointStdName
        If Not IsEmpty() Then

            Dim sc As PointStdNameSplittedData = Split()
            If sc.dupNumber >= 0 Then
                sc.dupNumber = -1
                SetValue(sc)
                If IsEmpty() Then
                    m_Data.code = "AB"
                End If
            End If
            Dim changePrefix As Boolean = True
            If sc.number >= 0 Then
                If sc.number > 0 Then
                    sc.number -= 1
                    changePrefix = False
                Else
                    sc.number = 99
                End If
            End If
            If changePrefix Then
                If (sc.prefix.Length = 0) Then
                    sc.prefix = "P"
                Else
                    Dim lastIdx As Integer = sc.prefix.Length - 1
                    Dim idx As Integer = lastIdx
                    While (idx >= 0)
                        Dim c As Char = sc.prefix.Chars(idx)
                        If Not IsSeparatorChar(c) Then
                            If (c >= "0"c And c <= "9"c) Then
                                If (c > "0"c) Then
                                    c = Chr(Asc(c) - 1)
                                    sc.prefix = ChangeCharacter(sc.prefix, c, idx)
                                    Exit While
                                End If
                                c = "9"c
                                sc.prefix = ChangeCharacter(sc.prefix, c, idx)
                            ElseIf (c >= "a"c And c <= "z"c) Then
                                If (c > "a"c) Then
                                    c = Chr(Asc(c) - 1)
                                    sc.prefix = ChangeCharacter(sc.prefix, c, idx)
                                    Exit While
                                End If
                                c = "z"c
                                sc.prefix = ChangeCharacter(sc.prefix, c, idx)
                            ElseIf (c >= "A"c And c <= "Z"c) Then
                                If (c > "A"c) Then
                                    c = Chr(Asc(c) - 1)
                                    sc.prefix = ChangeCharacter(sc.prefix, c, idx)
                                    Exit While
                                End If
                                c = "Z"c
                                sc.prefix = ChangeCharacter(sc.prefix, c, idx)
                            End If
                        End If
                        idx -= 1
                    End While
                    ' A borrow past the first character makes the prefix one longer and all "z" or
                    ' all "Z", so "AA" gives "ZZZ".
                    If (idx < 0) Then

                        If (sc.prefix.Chars(0) >= "a"c) Then
                            sc.prefix = New String("z"c, sc.prefix.Length + 1)
                        Else
                            sc.prefix = New String("Z"c, sc.prefix.Length + 1)
                        End If
                    End If

                End If

            End If

            SetValue(sc)
        End If
        Return Me
    End Function


    ''' <summary>
    ''' Adds increment (0 or less counts as 1) to the number, dropping any duplicate suffix and
    ''' treating a missing number as 0: "P" with 3 gives "P3", and an empty name with 5 gives "A5".
    ''' </summary>
    Public Function MakeNext(ByVal increment As Integer) As PointStdName
        If (increment <= 0) Then
            increment = 1
        End If
        Dim sc As PointStdNameSplittedData
        If IsEmpty() Then
            sc = New PointStdNameSplittedData
            sc.prefix = "A"
            sc.number = CLng(increment)
        Else
            sc = Split()
            If sc.dupNumber >= 0 Then
                sc.dupNumber = -1
            End If
            If sc.number < 0 Then
                sc.number = 0
            End If
            Dim val As Long = sc.number
            ' Tested this way so val + increment cannot overflow a Long; near the limit the number
            ' is set to __MAXNUMBERPART, MakeNext wraps it to 1 and advances the prefix, and the
            ' remaining increment - 1 is added recursively.
            If (val > __MAXNUMBERPART - increment) Then
                sc.number = __MAXNUMBERPART
                SetValue(sc)
                MakeNext()
                If (increment > 1) Then
                    MakeNext((increment - 1))
                End If
                Return Me
            End If
            sc.number = val + increment
        End If
        Me.SetValue(sc)
        Return Me
    End Function

    ''' <summary>
    ''' A Nothing or empty str matches every name, even an empty one; otherwise the raw text, not
    ''' the parsed prefix, is tested with a culture-aware case-insensitive comparison.
    ''' </summary>
    Public Function StartsWithIC(ByVal str As String) As Boolean
        If IsNothing(str) OrElse str.Length = 0 Then
            Return True
        End If
        If IsEmpty() Then
            Return False
        End If
        Return m_Data.code.StartsWith(str, StringComparison.CurrentCultureIgnoreCase)
    End Function

    ''' <summary>
    ''' Case-sensitive culture-aware counterpart of StartsWithIC, with the same handling of Nothing,
    ''' empty str and empty names.
    ''' </summary>
    Public Function StartsWith(ByVal str As String) As Boolean
        If IsNothing(str) OrElse str.Length = 0 Then
            Return True
        End If
        If IsEmpty() Then
            Return False
        End If
        Return m_Data.code.StartsWith(str, StringComparison.CurrentCulture)
    End Function


    ''' <summary>
    ''' The copy owns its own data object, so editing it leaves this name unchanged.
    ''' </summary>
    Public Function Clone() As PointStdName
        Return New PointStdName(Me)
    End Function


    ''' <summary>
    ''' Strings are immutable, so the character at idx is replaced in a copy and the copy is
    ''' returned; idx must lie inside s.
    ''' </summary>
    Private Function ChangeCharacter(ByVal s As String, ByVal replaceWith As Char, ByVal idx As Integer) As String
        Dim sb As New System.Text.StringBuilder(s)
        sb(idx) = replaceWith
        Return sb.ToString()
    End Function


End Class
