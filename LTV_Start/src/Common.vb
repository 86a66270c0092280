''' <summary>
''' Holds two public strings and builds fixed strings and an encoded password. Getmpw and Getmpw2
''' assemble constant strings from literals, Mid$ picks and character-code arithmetic. EncPassWd
''' reads hex digits from a serial to derive sixteen index values. It then picks one of three
''' concatenation layouts and joins characters of the serial and the password, each taken and
''' shifted by ShiftChar.
''' </summary>
Module Common
    Public g_varCrSerialNum As String


    Public gPW As String
    ''' <summary>
    ''' Depends only on literals, so every call returns the same string; with no declared return
    ''' type the result is an Object.
    ''' </summary>
    Public Function Getmpw()

        Dim i As Integer
        Dim j As String
        Dim S As String
        Dim Mpwa
        Dim w

        w = "l2snuydpf0sa098d7fas"
        S = ":okjk3i90fdsall?.,ck][@ww@s]dl!#UH$LS)()"

        j = "yY0K"

        Mpwa = "A"
        ' i is a character code, and Chr(i + 10) on the next line turns an offset of it back into
        ' a character.
        i = Asc(Mpwa) + 10

        w = "12Dl" + Mpwa
        w = w + Chr(i + 10) + "P"c + "X" + Mid$(S, 12, 1) + Chr((Asc(Mid$(j, 3, 1))) + 7)
        w = "q" + w + Mid$(j, 3, 1) + "N"
        Getmpw = w
    End Function
    Public Function Getmpw2()
        Dim i As Integer
        Dim j As String
        Dim S As String
        Dim Mpwa
        Dim w

        w = "l2snuydpf0sa098d7fas"
        S = ":okjk3i90fdsall?.,ck][@ww@s]dl!#UH$LS)()"
        j = "yY0K"

        w = Mid$(S, 3, 1)
        ' From here S holds the four characters of j, so later Mid$ picks on S read j, and a start
        ' past its end gives an empty string.
        S = j
        w = Mid$(S, 3, 1)

        Mpwa = "Q"
        i = Asc(Mpwa) + 10

        w = "Z" + w + "5"c + "D"c + "b" + Mpwa
        w = "Q"c + w + Chr(i + 8) + "x" + Mid$(S, 12, 1) + Chr((Asc(Mid$(j, 3, 1))) + 4)
        w = "q" + w + "T" + Mid$(j, 3, 1) + "N" + Mid$(S, 1, 1) + "N"c + "t"

        Getmpw2 = w
    End Function
    ''' <summary>
    ''' Positions 1-6, 9-12 and 17-20 of strSer must be hex digits, or CInt raises an error that
    ''' this function does not handle.
    ''' </summary>
    Public Function EncPassWd(strPassWd As String, strSer As String) As String
        Dim Index1(3) As Integer, Lock1(3) As Integer, Lock2(3) As Integer, Key1(3) As Integer
        Dim strEncode As String

        ' Twenty is the highest serial position read below.
        If Len(strSer) < 20 Then
            EncPassWd = ""
            Exit Function
        End If

        For n = 0 To 3
            Index1(n) = CInt("&H" & Mid$(strSer, 17 + n, 1)) + 1
            ' Lock1 always lies in 1 to 3, while Index1, Lock2 and Key1 lie in 1 to 16. For
            ' example, "F" at position 17 gives Index1(0) = 16.
            Lock1(n) = Index1(n) Mod 2 + CInt("&H" & Mid$(strSer, 1 + n, 1)) Mod 2 + 1
            Lock2(n) = CInt("&H" & Mid$(strSer, 3 + n, 1)) + 1
            Key1(n) = CInt("&H" & Mid$(strSer, 9 + n, 1)) + 1
        Next

        ' Index1 is positive, so this is 0, 1 or 2. For example, "4" at position 18 gives
        ' Index1(1) = 5 and Case 2.
        Select Case Index1(1) Mod 3
            Case 0
                ' Cases 0, 1 and 2 join 14, 13 and 12 ShiftChar results. Lock1 values of 1 to 3
                ' select early password characters, and larger indexes past the password's end
                ' become "l".
                strEncode = ShiftChar(strSer, Index1(1), Lock2(0)) + ShiftChar(strPassWd, Lock1(0), Lock1(2)) + ShiftChar(strPassWd, Lock1(3), Lock1(3)) + ShiftChar(strSer, Index1(3), Index1(2))
                EncPassWd = ShiftChar(strSer, Key1(0), Index1(0)) + strEncode + ShiftChar(strPassWd, Lock2(3), Key1(0)) + ShiftChar(strSer, Lock1(2), Lock1(3)) + ShiftChar(strSer, Index1(1), Lock1(1)) + ShiftChar(strPassWd, Lock1(3), Lock2(2)) + ShiftChar(strPassWd, Lock1(2), Index1(0)) + ShiftChar(strPassWd, Index1(2), Lock2(3)) + ShiftChar(strSer, Index1(3), Lock2(3)) + ShiftChar(strSer, Lock2(2), Index1(1)) + ShiftChar(strSer, Key1(1), Key1(3))
            Case 1
                strEncode = ShiftChar(strSer, Index1(2), Lock2(0)) + ShiftChar(strPassWd, Index1(0), Lock1(2)) + ShiftChar(strPassWd, Lock1(3), Lock1(3)) + ShiftChar(strSer, Index1(3), Index1(2))
                EncPassWd = ShiftChar(strSer, Key1(0), Index1(0)) + ShiftChar(strPassWd, Lock1(3), Key1(0)) + ShiftChar(strSer, Lock1(2), Lock1(1)) + strEncode + ShiftChar(strSer, Index1(1), Lock1(1)) + ShiftChar(strPassWd, Lock1(2), Lock2(3)) + ShiftChar(strSer, Index1(3), Lock2(3)) + ShiftChar(strSer, Lock2(2), Index1(1)) + ShiftChar(strPassWd, Lock1(3), Lock2(2)) + ShiftChar(strPassWd, Lock1(1), Index1(0))
            Case 2
                strEncode = ShiftChar(strSer, Index1(1), Lock2(0)) + ShiftChar(strPassWd, Index1(0), Lock1(2)) + ShiftChar(strPassWd, Lock2(3), Lock1(3)) + ShiftChar(strSer, Index1(3), Index1(2))
                EncPassWd = ShiftChar(strPassWd, Index1(3), Key1(0)) + ShiftChar(strSer, Key1(3), Index1(3)) + ShiftChar(strSer, Key1(2), Lock1(3)) + ShiftChar(strSer, Index1(1), Lock1(1)) + ShiftChar(strPassWd, Lock1(3), Index1(3)) + ShiftChar(strPassWd, Index1(1), Index1(2)) + strEncode + ShiftChar(strPassWd, Lock1(2), Lock2(3)) + ShiftChar(strSer, Index1(3), Lock2(0))
            Case Else
                EncPassWd = ""
                Exit Function
        End Select
    End Function
    ''' <summary>
    ''' Shifts the character at 1-based position nPos up by nShift. If that leaves 0-9 and A-z, it
    ''' shifts down instead. For example, "z" with nShift 3 gives "w". A position past the end, or a
    ''' result among [ \ ] ^ _ `, yields "l".
    ''' </summary>
    Function ShiftChar(strCode As String, nPos As Integer, nShift As Integer) As String
        On Error GoTo retShiftChar
        Dim a As Integer, b As Integer
        Dim NewStr As String

        ' Mid$ past the end returns an empty string and Asc of it raises an error, which is how
        ' such positions reach retShiftChar.
        a = Asc(Mid$(strCode, nPos, 1))

        b = a + nShift
        ' 65 to 122 spans "A" through "z", including the punctuation between them, which the check
        ' below then rejects.
        If (b >= 48 And b <= 57) Or (b >= 65 And b <= 122) Then
            NewStr = Chr(b)
        Else
            b = a - nShift
            If (b >= 48 And b <= 57) Or (b >= 65 And b <= 122) Then
                NewStr = Chr(b)
            Else
                ' Assigning an Integer to a String stores its decimal digits. For example, "!"
                ' (33) with nShift 30 fails both shifts, since 63 and 3 are outside the ranges,
                ' and gives "36".
                NewStr = a + 3

            End If

        End If
        ' These are string comparisons, so a multi-digit NewStr such as "36" sorts between "0" and
        ' "9" and is returned as is.
        If (NewStr >= "0" And NewStr <= "9") Or (NewStr >= "A" And NewStr <= "Z") Or (NewStr >= "a" And NewStr <= "z") Then
            ShiftChar = NewStr
            Exit Function
        End If
' Reached both from the error handler and by falling through when NewStr fails the check above.
retShiftChar:
        ShiftChar = "l"
    End Function
End Module
