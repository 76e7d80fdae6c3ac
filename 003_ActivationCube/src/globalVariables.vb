Imports System.Windows.Forms

''' <summary>
''' Derives an activation request code and its matching answer from the serial number of the drive
''' the program starts from, and holds four shared strings that outside code sets by numeric id.
''' ComponeDomanda reads the volume serial through the Win32 GetVolumeInformation call and turns it
''' into an eight-letter request. It then passes that request to ComponiMessaggio, which packs its
''' 7-bit character codes into bytes and folds them into an eight-character answer of digits and
''' uppercase letters. Both results come back through ByRef parameters, and setExternalStrValue
''' plays no part in that path.
''' </summary>
Public Module globalVariables_ActivationCube
    ' ************************************************************************************
    ' ************ Dichiarazione Funzioni numero di serie
    ' ************************************************************************************
    Public Declare Function GetVolumeInformation% Lib "kernel32" Alias "GetVolumeInformationA" (ByVal lpRootPathName$, ByVal pVolumeNameBuffer$, ByVal nVolumeNameSize%, ByRef lpVolumeSerialNumber%, ByRef lpMaximumComponentLength%, ByRef lpFileSystemFlags%, ByVal lpFileSystemNameBuffer$, ByVal nFileSystemNameSize%)

    Public Class globalVariables

        ''' <summary>
        ''' These four are set only through setExternalStrValue ids 0 to 3, and nothing in this
        ''' module reads them.
        ''' </summary>
        Public Shared NomeProdotto As String
        Public Shared fileExtens As String
        Public Shared templateExtens As String
        Public Shared backupExtens As String

        ' setExternalStrValue
        ' Scopo: Assegnare un valore a delle variabili stringa
        '        globali dove non è possibile definirle direttamente
        ' Parametri:
        '            - ValueId - identifica di quale variabile occorre
        '                        modificare il valore
        '            - Value - nuovo valore
        ' Valore di ritorno:
        '            - True - il valore è stato assegnato
        '            - False - il valore non è stato assegnato
        Public Shared Function setExternalStrValue(ByVal ValueId As Integer, ByVal Value As String) As Boolean
            ' Ids 0 to 3 select one of the four shared fields in declaration order; any other id
            ' changes no field and returns False.
            Select Case ValueId
                Case 0
                    NomeProdotto = Value
                Case 1
                    fileExtens = Value
                Case 2
                    templateExtens = Value
                Case 3
                    backupExtens = Value
                Case Else
                    Return False
            End Select
            Return True
        End Function

        ''' <summary>
        ''' Both parameters are outputs: Domanda receives the eight-letter request and Risposta the
        ''' answer computed from it, and their incoming values are ignored.
        ''' </summary>
        Public Shared Sub ComponeDomanda(ByRef Domanda As String, ByRef Risposta As String)
            Dim Current As Integer
            Dim MsgTrasp As String
            Dim nomeDisco As String
            Dim nomeVolume As String
            Dim dimNome As String
            Dim serNumber As Integer
            Dim maxCPLen As Integer
            Dim VolFlags As Integer
            Dim sysNameBuff As String
            Dim X As Integer

            nomeDisco = "C:\"
            MsgTrasp = Application.StartupPath

            ' The drive root is the startup path up to its first colon plus a backslash, so
            ' "D:\App" gives "D:\"; a path with no colon keeps "C:\".
            For Current = 1 To Len(MsgTrasp)
                If Mid(MsgTrasp, Current, 1) = ":" Then
                    nomeDisco = Mid(MsgTrasp, 1, Current) + "\"
                    Exit For

                End If
            Next

            ' stringhe vuote e non Nothing: sotto Mono una stringa ByVal di Declare a Nothing da' errore
            nomeVolume = ""
            sysNameBuff = ""
            X = 0
            dimNome = Nothing
            ' Buffer sizes of zero (dimNome converts from Nothing to 0) request only the serial
            ' number, not the volume or file system names.
            GetVolumeInformation(nomeDisco, nomeVolume, dimNome, serNumber, maxCPLen, VolFlags, sysNameBuff, X)

            serNumber = Math.Abs(serNumber)
            Dim Length = Len(serNumber.ToString)
            Dim restoChar As Char

            Domanda = "00000000"
            ' Long serials keep their first four digits followed by the last four in reverse
            ' order, so 1234567890 gives "12340987"; shorter ones are zero-padded, so 12345 gives
            ' "00012345".
            If Length >= 8 Then
                Domanda = Mid(serNumber.ToString, 1, 4)
                For Current = 1 To 4
                    ' Mid returns the tail from that position and the Char keeps its first
                    ' character, so Current 1 to 4 picks the last, second last, third last and
                    ' fourth last digit.
                    restoChar = Mid(serNumber.ToString, (Length - Current) + 1)
                    Domanda = Domanda + restoChar
                Next
            Else
                Domanda = serNumber.ToString.PadLeft(8, "0")
            End If

            MsgTrasp = ""
            For Current = 1 To 8
                Length = Asc(Mid(Domanda, Current, 1))
                ' Digits 0 to 9 (codes 48 to 57) shift by 17 to the letters A to J, so "12340987"
                ' becomes "BCDEAJIH".
                If Length < 58 And Length > 47 Then
                    Length = Length + 17
                End If
                sysNameBuff = Chr(Length)
                If sysNameBuff = "O" Or sysNameBuff = "o" Then
                    sysNameBuff = "0"
                End If
                If sysNameBuff = "I" Or sysNameBuff = "i" Then
                    sysNameBuff = "1"
                End If
                MsgTrasp = MsgTrasp & Chr(Length)
            Next Current

            Domanda = UCase(MsgTrasp)
            ComponiMessaggio(Domanda, Risposta)
        End Sub

        ''' <summary>
        ''' Testo must have one to eight characters, because the bit table has columns 1 to 8 only;
        ''' the packing also relies on bit 7 of each code being zero.
        ''' </summary>
        Public Shared Sub ComponiMessaggio(ByVal Testo As String, ByRef PDU As String)
            Dim Caratteri(7, 8) As Integer
            Dim Numero As Integer
            Dim Pot2 As Integer
            Dim Bit As Integer
            Dim ShiftedLeft As Integer
            Dim OffSet As Int16
            Dim OpCode As String
            Dim CheckSum As Integer

            PDU = ""
            Testo = UCase(Testo)
            ' Column Numero of Caratteri holds the bits of character Numero, and row Pot2 holds
            ' bit Pot2.
            For Numero = 1 To Len(Testo)
                CheckSum = Convert.ToInt16(Asc(Mid(Testo, Numero, 1)))
                For Pot2 = 7 To 0 Step -1
                    Bit = CheckSum And Math.Pow(2, Pot2)
                    If Bit > 0 Then Bit = 1
                    Caratteri(Pot2, Numero) = Bit
                Next Pot2
            Next Numero

            ShiftedLeft = -1

            ' Packs the characters as 7-bit units: at step s (0 to 6) the low s+1 bits of the next
            ' character fill the top of the current one and its remaining bits move down. A
            ' seventh increment resets s and emits nothing, so eight characters give seven bytes.
            For Numero = 1 To Len(Testo) - 1
                ShiftedLeft = ShiftedLeft + 1
                If ShiftedLeft > 6 Then
                    ShiftedLeft = -1
                Else
                    Bit = -1
                    For Pot2 = 0 To ShiftedLeft
                        Bit = Bit + 1
                        Caratteri(7 - ShiftedLeft + Bit, Numero) = Caratteri(Pot2, Numero + 1)
                    Next
                    Bit = -1
                    For Pot2 = ShiftedLeft + 1 To 7
                        Bit = Bit + 1
                        Caratteri(Bit, Numero + 1) = Caratteri(Pot2, Numero + 1)
                    Next
                    ' Clears the top bits of the last character once its low bits have moved out,
                    ' so its column holds only the leftover bits.
                    If Numero + 1 = Len(Testo) Then
                        For Pot2 = Bit + 1 To 7
                            Caratteri(Pot2, Numero + 1) = 0
                        Next
                    End If
                    OffSet = 0
                    For Pot2 = 7 To 0 Step -1
                        If Caratteri(Pot2, Numero) = 1 Then
                            OffSet = Convert.ToInt16(OffSet + Math.Pow(2, Pot2))
                        End If
                    Next
                    OpCode = Chr(OffSet)
                    PDU = PDU + OpCode
                End If
            Next Numero

            OffSet = 0
            For Pot2 = 7 To 0 Step -1
                If Caratteri(Pot2, Len(Testo)) = 1 Then
                    OffSet = Convert.ToInt16(OffSet + Math.Pow(2, Pot2))
                End If
            Next

            ' The leftover byte is added only when nonzero; for eight characters with codes below
            ' 128 it is zero.
            If OffSet > 0 Then
                OpCode = Chr(OffSet)
                PDU = PDU + OpCode
            End If

            ' Short results are padded to eight with the floor average of their codes plus 10, 20
            ' and so on, so seven bytes averaging 70 gain Chr(80).
            If Len(PDU) < 8 Then
                CheckSum = 0
                For Numero = 1 To Len(PDU)
                    CheckSum = CheckSum + Asc(Mid(PDU, Numero, 1))
                Next

                CheckSum = Convert.ToInt32(Int(CheckSum / Len(PDU)))

                Pot2 = Len(PDU)
                ShiftedLeft = 0
                For Numero = Pot2 + 1 To 8
                    ShiftedLeft = ShiftedLeft + &HA
                    PDU = PDU + Chr(CheckSum + ShiftedLeft)
                Next Numero

            End If

            OpCode = ""
            For Numero = 1 To 8
                CheckSum = Asc(Mid(PDU, Numero, 1))
                ' A first code below 127 is mixed with the second (added, or doubled when the
                ' second is 127 or more), so the answer's first character depends on two bytes.
                If Numero = 1 And CheckSum < 127 Then
                    If Asc(Mid(PDU, 2, 1)) < 127 Then
                        CheckSum = CheckSum + Asc(Mid(PDU, 2, 1))
                    Else
                        CheckSum = CheckSum * 2
                    End If
                End If
                ' These steps fold each code into 48 to 57 or 65 to 90, the digits and uppercase
                ' letters, so 30 gives "N", 100 gives "9" and 60 gives "4".
                If CheckSum > 127 Then CheckSum = CheckSum - 128
                If CheckSum < 48 Then CheckSum = CheckSum + 48
                If CheckSum > 90 Then CheckSum = CheckSum - 43
                If CheckSum > 57 And CheckSum < 65 Then CheckSum = CheckSum - 8
                OpCode = OpCode & Chr(CheckSum)
            Next Numero

            PDU = OpCode

        End Sub

    End Class
End Module
