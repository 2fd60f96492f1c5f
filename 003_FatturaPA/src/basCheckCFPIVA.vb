''' <summary>
''' Validates tax identifiers in three ways: a 16-character code is checked against its trailing
''' check letter, an 11-digit number against its last digit, and codes for other countries only
''' against per-country character patterns. CheckCodFiscale hands any numeric input to
''' CheckPartitaIVA with the flag that skips the first-digit rule. CheckPartitaIVA hands any country
''' other than "IT" (an empty country counts as "IT") to ControlloCodiceIVAEuropeo. The functions
''' share no state, so each result depends only on its arguments.
''' </summary>
Module basCheckCFPIVA

    ''' <summary>
    ''' Returns True when aValue has 16 characters and its last character equals the letter computed
    ''' from the first 15. Numeric input is judged as an 11-digit number instead, so an 11-digit
    ''' string can also pass here.
    ''' </summary>
    Public Function CheckCodFiscale(ByVal aValue As String) As Boolean
        Dim k As Integer
        Dim A As String
        Dim CC As Long
        Dim CD As Long
        Dim CR As Long
        Dim w As String
        ' The result starts True and only a failed check clears it, so reaching the end with no
        ' failure means the code is valid.
        CheckCodFiscale = True

        ' Numeric input goes to the number check with ArrivaControlloCF True, which allows a
        ' leading 8 or 9 there.
        If IsNumeric(aValue) Then CheckCodFiscale = CheckPartitaIVA(aValue, "IT", True) : Exit Function

        ' A wrong length keeps the result False, which skips all the summing below, so no position
        ' past the end of the string is read.
        If Len(aValue) <> 16 Then CheckCodFiscale = False

        If CheckCodFiscale = True Then
            CC = 0
            ' Even positions 2, 4, ..., 14 (seven characters) add a plain value: each digit counts
            ' as itself and the letters A..Z count as 0..25. The 16th character is excluded
            ' because the loop stops at Len - 1 = 15.
            For k = 2 To Len(aValue) - 1 Step 2
                A = Mid(aValue, k, 1)
                Select Case A
                    Case "0" : CC = CC + 0
                    Case "1" : CC = CC + 1
                    Case "2" : CC = CC + 2
                    Case "3" : CC = CC + 3
                    Case "4" : CC = CC + 4
                    Case "5" : CC = CC + 5
                    Case "6" : CC = CC + 6
                    Case "7" : CC = CC + 7
                    Case "8" : CC = CC + 8
                    Case "9" : CC = CC + 9
                    Case "A" : CC = CC + 0
                    Case "B" : CC = CC + 1
                    Case "C" : CC = CC + 2
                    Case "D" : CC = CC + 3
                    Case "E" : CC = CC + 4
                    Case "F" : CC = CC + 5
                    Case "G" : CC = CC + 6
                    Case "H" : CC = CC + 7
                    Case "I" : CC = CC + 8
                    Case "J" : CC = CC + 9
                    Case "K" : CC = CC + 10
                    Case "L" : CC = CC + 11
                    Case "M" : CC = CC + 12
                    Case "N" : CC = CC + 13
                    Case "O" : CC = CC + 14
                    Case "P" : CC = CC + 15
                    Case "Q" : CC = CC + 16
                    Case "R" : CC = CC + 17
                    Case "S" : CC = CC + 18
                    Case "T" : CC = CC + 19
                    Case "U" : CC = CC + 20
                    Case "V" : CC = CC + 21
                    Case "W" : CC = CC + 22
                    Case "X" : CC = CC + 23
                    Case "Y" : CC = CC + 24
                    Case "Z" : CC = CC + 25
                End Select

            Next k

            CD = 0
            ' Odd positions 1, 3, ..., 15 (eight characters) use a different fixed table, in which
            ' a digit and its matching letter (0 and A, 1 and B, up to 9 and J) share a value. A
            ' character that matches no Case adds nothing.
            For k = 1 To Len(aValue) - 1 Step 2
                A = Mid(aValue, k, 1)
                Select Case A
                    Case "0" : CD = CD + 1
                    Case "1" : CD = CD + 0
                    Case "2" : CD = CD + 5
                    Case "3" : CD = CD + 7
                    Case "4" : CD = CD + 9
                    Case "5" : CD = CD + 13
                    Case "6" : CD = CD + 15
                    Case "7" : CD = CD + 17
                    Case "8" : CD = CD + 19
                    Case "9" : CD = CD + 21
                    Case "A" : CD = CD + 1
                    Case "B" : CD = CD + 0
                    Case "C" : CD = CD + 5
                    Case "D" : CD = CD + 7
                    Case "E" : CD = CD + 9
                    Case "F" : CD = CD + 13
                    Case "G" : CD = CD + 15
                    Case "H" : CD = CD + 17
                    Case "I" : CD = CD + 19
                    Case "J" : CD = CD + 21
                    Case "K" : CD = CD + 2
                    Case "L" : CD = CD + 4
                    Case "M" : CD = CD + 18
                    Case "N" : CD = CD + 20
                    Case "O" : CD = CD + 11
                    Case "P" : CD = CD + 3
                    Case "Q" : CD = CD + 6
                    Case "R" : CD = CD + 8
                    Case "S" : CD = CD + 12
                    Case "T" : CD = CD + 14
                    Case "U" : CD = CD + 16
                    Case "V" : CD = CD + 10
                    Case "W" : CD = CD + 22
                    Case "X" : CD = CD + 25
                    Case "Y" : CD = CD + 24
                    Case "Z" : CD = CD + 23
                End Select
            Next k

            ' These four lines compute (CC + CD) mod 26 by subtracting the largest multiple of 26.
            ' For example, CC + CD = 57 gives Int(57/26) = 2, then 2 * 26 = 52, so CR = 5, which
            ' maps to F.
            CR = CC + CD
            CR = Int(CR / 26)
            CR = CR * 26
            CR = CC + CD - CR
            w = ""
            ' CC and CD are never negative, so CR is a remainder in 0..25 and exactly one of these
            ' tests sets w to a letter A..Z.
            If CR = 0 Then w = "A"
            If CR = 1 Then w = "B"
            If CR = 2 Then w = "C"
            If CR = 3 Then w = "D"
            If CR = 4 Then w = "E"
            If CR = 5 Then w = "F"
            If CR = 6 Then w = "G"
            If CR = 7 Then w = "H"
            If CR = 8 Then w = "I"
            If CR = 9 Then w = "J"
            If CR = 10 Then w = "K"
            If CR = 11 Then w = "L"
            If CR = 12 Then w = "M"
            If CR = 13 Then w = "N"
            If CR = 14 Then w = "O"
            If CR = 15 Then w = "P"
            If CR = 16 Then w = "Q"
            If CR = 17 Then w = "R"
            If CR = 18 Then w = "S"
            If CR = 19 Then w = "T"
            If CR = 20 Then w = "U"
            If CR = 21 Then w = "V"
            If CR = 22 Then w = "W"
            If CR = 23 Then w = "X"
            If CR = 24 Then w = "Y"
            If CR = 25 Then w = "Z"

            ' Only the 16th character is compared; it must equal the computed letter.
            If Right(aValue, 1) <> w Then
                CheckCodFiscale = False
            End If
        End If
    End Function

    ''' <summary>
    ''' For "IT" or an empty StatoPiva, returns True when PIVA is an 11-digit number whose last
    ''' digit matches the computed check digit. For any other country it returns the pattern check
    ''' for that country. The result starts True and each failed rule clears it; the check digit is
    ''' computed only when every rule has passed.
    ''' </summary>
    Public Function CheckPartitaIVA(ByVal PIVA As String,
                                    Optional ByVal StatoPiva As String = "IT",
                                    Optional ByVal ArrivaControlloCF As Boolean = False) As Boolean

        ' Pari holds the digits at positions 1, 3, 5, 7 and 9, and Dispari the processed digits at
        ' positions 2, 4, 6, 8 and 10, both indexed 1..5. Somma(1) and Somma(2) hold the two
        ' partial sums and Somma(3) their total. Valore is scratch space for splitting two-digit
        ' numbers.
        Dim Pari(5) As Integer, Dispari(5) As Integer, Val3 As Decimal, Somma(3) As Integer
        Dim x As Integer, y As Integer
        Dim Valore(1) As Integer

        CheckPartitaIVA = True
        ' Under On Error Resume Next, a PIVA that CDec cannot convert leaves Val3 at its default
        ' of 0. The Val3 = 0 test then rejects it, so non-numeric text fails instead of throwing,
        ' and so does "00000000000".
        On Error Resume Next
        Val3 = CDec(PIVA)
        If StatoPiva = "" Then StatoPiva = "IT"
        If StatoPiva = "IT" Then
            If Val3 = 0 Then CheckPartitaIVA = False
            ' Any length other than 11 characters fails here, before any position is read for the
            ' check digit.
            If Len(PIVA) <> 11 Then CheckPartitaIVA = False
            ' A leading 8 or 9 is rejected only when ArrivaControlloCF is False, as on a direct
            ' call. The Len > 0 guards keep Mid from reading an empty string.
            If Not ArrivaControlloCF Then
                If Len(PIVA) > 0 Then
                    If Mid(PIVA, 1, 1) = "8" Then CheckPartitaIVA = False
                End If
                If Len(PIVA) > 0 Then
                    If Mid(PIVA, 1, 1) = "9" Then CheckPartitaIVA = False
                End If
            End If

            y = 1
            x = 1
            ' Checks that the five odd positions are numeric while errors are still trapped. As a
            ' result, the CInt calls on those positions below run only when each of them held a
            ' digit.
            Do While x <= 5
                If Not IsNumeric(Mid(PIVA, y, 1)) Then CheckPartitaIVA = False
                y = y + 2
                x = x + 1
            Loop
            On Error GoTo 0

            If CheckPartitaIVA = True Then

                ' Odd positions contribute their digit value unchanged.
                y = 1
                x = 1
                Do While x <= 5
                    Pari(x) = CInt(Mid(PIVA, y, 1))
                    y = y + 2
                    x = x + 1
                Loop
                Somma(1) = Pari(1) + Pari(2) + Pari(3) + Pari(4) + Pari(5)

                y = 2
                x = 1
                Do While x <= 5
                    Dispari(x) = CInt(Mid(PIVA, y, 1))
                    y = y + 2
                    ' Each even-position digit is doubled, and a result above 9 is replaced by the
                    ' sum of its two digits. For example, 7 becomes 14 and then 1 + 4 = 5, and 9
                    ' becomes 18 and then 9. Doubling one digit gives at most 18, so the While
                    ' body runs at most once.
                    Dispari(x) = Dispari(x) + Dispari(x)
                    While Dispari(x) > 9
                        Valore(0) = CInt(Mid(CStr(Dispari(x)), 1, 1))
                        Valore(1) = CInt(Mid(CStr(Dispari(x)), 2, 1))
                        Dispari(x) = Valore(0) + Valore(1)
                    End While

                    x = x + 1
                Loop
                Somma(2) = Dispari(1) + Dispari(2) + Dispari(3) + Dispari(4) + Dispari(5)
                Somma(3) = Somma(1) + Somma(2)
                ' Each partial sum adds five values of at most 9, so the total is at most 90 and
                ' has one or two digits. Taking the second character keeps the units digit, for
                ' example 47 gives 7.
                If Somma(3) > 9 Then Somma(3) = CInt(Mid(CStr(Somma(3)), 2, 1))
                ' The check digit is 10 minus that units digit, with 10 folded to 0. For example,
                ' a units digit of 7 gives 3, and 0 gives 0.
                Somma(3) = 10 - Somma(3)
                If Somma(3) = 10 Then Somma(3) = 0

                ' The computed value is compared with the 11th character, the only position left
                ' out of the sums.
                Valore(0) = CInt(Mid(PIVA, 11, 1))
                If Somma(3) = Valore(0) Then
                    CheckPartitaIVA = True
                Else
                    CheckPartitaIVA = False
                End If
            End If
        Else
            'nuovi controlli per Piva Europee
            CheckPartitaIVA = ControlloCodiceIVAEuropeo(StatoPiva, PIVA)

        End If


    End Function

    'nuovi controlli per Piva Europee
    Public Function ControlloCodiceIVAEuropeo(ByVal CodiceStato As String,
                                              ByVal CodiceIVA As String) As Boolean

        Dim posizione As Integer

        ' The result starts False, so both the early Exit Function on a bad character and a failed
        ' country pattern return False. CodiceIVA is matched without the two-letter country prefix
        ' shown in the Case comments.
        ControlloCodiceIVAEuropeo = False

        'verifica che la stringa contiene SOLO caratteri alfanumerici
        For posizione = 1 To Len(CodiceIVA)
            ' A character fails only when it is neither a letter A-Z nor a digit, for example "-"
            ' or a space. An empty CodiceIVA skips this loop.
            If Mid(CodiceIVA, posizione, 1) Like "[!A-Z]" Then     'verifica che non è una lettera
                If Not Mid(CodiceIVA, posizione, 1) Like "#" Then     'verifica che non è un numero
                    Exit Function
                End If
            End If
        Next

        ' In a Like pattern, # is one digit, ? is any one character, [A-Z] is one letter and every
        ' other character is literal. A pattern must match the whole string, so each pattern also
        ' fixes the length.
        Select Case CodiceStato
            Case "AT" 'Austria   ATU99999999
                If CodiceIVA Like "U########" Then ControlloCodiceIVAEuropeo = True

            Case "BE" 'Belgio   BE0999999999
                If CodiceIVA Like "0#########" Then ControlloCodiceIVAEuropeo = True

            ' Either nine or ten digits are accepted; each test can only set True, never clear it.
            Case "BG" 'Bulgaria   BG999999999 BG9999999999
                If CodiceIVA Like "#########" Then ControlloCodiceIVAEuropeo = True
                If CodiceIVA Like "##########" Then ControlloCodiceIVAEuropeo = True

            Case "CY" 'Cipro   CY99999999L
                If CodiceIVA Like "########[A-Z]" Then ControlloCodiceIVAEuropeo = True

            Case "DK" 'Danimarca   DK99999999
                If CodiceIVA Like "########" Then ControlloCodiceIVAEuropeo = True

            Case "EE" 'Estonia   EE999999999
                If CodiceIVA Like "#########" Then ControlloCodiceIVAEuropeo = True

            Case "FI" 'Finlandia   FI99999999
                If CodiceIVA Like "########" Then ControlloCodiceIVAEuropeo = True

            Case "FR" 'Francia   FRXX999999999
                ' French codes need 11 characters: any two letters or digits (the loop above
                ' already ensured these) followed by nine digits.
                If Len(CodiceIVA) = 11 Then
                    If Mid(CodiceIVA, 3, 9) Like "#########" Then
                        If Mid(CodiceIVA, 1, 2) Like "??" Then
                            ControlloCodiceIVAEuropeo = True
                        ElseIf Mid(CodiceIVA, 1, 2) Like "##" Then
                            ControlloCodiceIVAEuropeo = True
                        End If
                    End If
                End If

            Case "DE" 'Germania   DE999999999
                If CodiceIVA Like "#########" Then ControlloCodiceIVAEuropeo = True

            Case "GB" 'Gran Bretagna   GB999999999 GB999999999999 GBGD999 GBHA999
                ' Five-character codes must start with the literal GD or HA followed by three
                ' digits.
                Select Case Len(CodiceIVA)
                    Case 9
                        If CodiceIVA Like "#########" Then ControlloCodiceIVAEuropeo = True
                    Case 12
                        If CodiceIVA Like "############" Then ControlloCodiceIVAEuropeo = True
                    Case 5
                        If CodiceIVA Like "GD###" Then ControlloCodiceIVAEuropeo = True
                        If CodiceIVA Like "HA###" Then ControlloCodiceIVAEuropeo = True
                End Select

            Case "HR" 'Croazia  HR99999999999
                If CodiceIVA Like "###########" Then ControlloCodiceIVAEuropeo = True

            Case "EL" 'Grecia   EL999999999
                If CodiceIVA Like "#########" Then ControlloCodiceIVAEuropeo = True

            Case "IE" 'Irlanda   IE9A99999L
                Select Case Len(CodiceIVA)
                    Case 8
                        ' Eight characters must be a digit, any character, five digits and a
                        ' letter. Nine characters must be seven digits and two letters.
                        If CodiceIVA Like "#?#####[A-Z]" Then ControlloCodiceIVAEuropeo = True
                    Case 9
                        If CodiceIVA Like "#######[A-Z][A-Z]" Then ControlloCodiceIVAEuropeo = True
                End Select

            Case "IT" 'Italia	IT99999999999
                If CodiceIVA Like "###########" Then ControlloCodiceIVAEuropeo = True

            Case "LV" 'Lettonia	LV99999999999
                If CodiceIVA Like "###########" Then ControlloCodiceIVAEuropeo = True

            Case "LT" 'Lituania	LT999999999 LT999999999999
                Select Case Len(CodiceIVA)
                    Case 9
                        If CodiceIVA Like "#########" Then ControlloCodiceIVAEuropeo = True
                    Case 12
                        If CodiceIVA Like "############" Then ControlloCodiceIVAEuropeo = True
                End Select

            Case "LU" 'Lussemburgo	LU99999999
                If CodiceIVA Like "########" Then ControlloCodiceIVAEuropeo = True

            Case "MT" 'Malta	MT99999999
                If CodiceIVA Like "########" Then ControlloCodiceIVAEuropeo = True

            Case "NL" 'Olanda	NL999999999B99 
                ' The B in position 10 is a literal letter, not a placeholder.
                If CodiceIVA Like "#########B##" Then ControlloCodiceIVAEuropeo = True

            Case "PL" 'Polonia	PL9999999999
                If CodiceIVA Like "##########" Then ControlloCodiceIVAEuropeo = True

            Case "PT" 'Portogallo	PT999999999
                If CodiceIVA Like "#########" Then ControlloCodiceIVAEuropeo = True

            Case "CZ" 'ECA	CZ99999999 CZ999999999 CZ9999999999
                Select Case Len(CodiceIVA)
                    Case 8
                        If CodiceIVA Like "########" Then ControlloCodiceIVAEuropeo = True
                    Case 9
                        If CodiceIVA Like "#########" Then ControlloCodiceIVAEuropeo = True
                    Case 10
                        If CodiceIVA Like "##########" Then ControlloCodiceIVAEuropeo = True
                End Select

            Case "RO" 'ECA	RO99999999
                ' Accepts any all-digit string of 2 to 10 characters; each Case just matches the
                ' digit count to the length.
                If Len(CodiceIVA) >= 2 And Len(CodiceIVA) <= 10 Then
                    Select Case Len(CodiceIVA)
                        Case 2
                            If CodiceIVA Like "##" Then ControlloCodiceIVAEuropeo = True
                        Case 3
                            If CodiceIVA Like "###" Then ControlloCodiceIVAEuropeo = True
                        Case 4
                            If CodiceIVA Like "####" Then ControlloCodiceIVAEuropeo = True
                        Case 5
                            If CodiceIVA Like "#####" Then ControlloCodiceIVAEuropeo = True
                        Case 6
                            If CodiceIVA Like "######" Then ControlloCodiceIVAEuropeo = True
                        Case 7
                            If CodiceIVA Like "#######" Then ControlloCodiceIVAEuropeo = True
                        Case 8
                            If CodiceIVA Like "########" Then ControlloCodiceIVAEuropeo = True
                        Case 9
                            If CodiceIVA Like "#########" Then ControlloCodiceIVAEuropeo = True
                        Case 10
                            If CodiceIVA Like "##########" Then ControlloCodiceIVAEuropeo = True
                    End Select
                End If

            Case "SK" 'Slovacchia	SK9999999999
                If CodiceIVA Like "##########" Then ControlloCodiceIVAEuropeo = True

            Case "SI" 'Slovenia	SI99999999
                If CodiceIVA Like "########" Then ControlloCodiceIVAEuropeo = True

            Case "ES" 'Spagna	ESX99999999 ES99999999X ESX9999999X
                ' Three nine-character forms are accepted: a letter and eight digits, eight digits
                ' and a letter, or a letter, seven digits and a letter.
                If CodiceIVA Like "[A-Z]########" Then ControlloCodiceIVAEuropeo = True
                If CodiceIVA Like "########[A-Z]" Then ControlloCodiceIVAEuropeo = True
                If CodiceIVA Like "[A-Z]#######[A-Z]" Then ControlloCodiceIVAEuropeo = True

            Case "SE" 'Svezia	SE999999999901
                If CodiceIVA Like "############" Then ControlloCodiceIVAEuropeo = True

            Case "HU" 'Ungheria	HU99999999
                If CodiceIVA Like "########" Then ControlloCodiceIVAEuropeo = True

            Case Else
                ' Country codes not listed here pass once the character check succeeds, and this
                ' includes an empty CodiceIVA.
                ControlloCodiceIVAEuropeo = True
        End Select

    End Function

End Module
