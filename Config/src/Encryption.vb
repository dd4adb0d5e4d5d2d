''' <summary>
''' Derives license keys from a company name and turns dates into short letter codes. To make a key,
''' a fixed phrase for each license tier is shifted by the current count, XORed with the company
''' name as a repeating key, and written out as decimal character codes. CreateKey builds one such
''' key, and CheckKey rebuilds all five and matches against them, so both must get the same curCount
''' and company. EncodeDate and DecodeDate are inverses that add a digit-sum checksum.
''' </summary>
Class Encryption

    ' end users can use one of five keys, 1, 5, 20, 50 and 100
    ' multi-user versions use one of five keys for the variable
    ' number of users, these apply for all versions. The five keys are
    ' arbitrary.
    Private Const CodeOne As String = "dit is zeker een grap"
    Private Const CodeFive As String = "het PSV stadion is"
    Private Const CodeTwenty As String = "dit heb je niet nodig"
    Private Const CodeFifty As String = "een printer drukt af"
    Private Const CodeHundred As String = "het regent buiten hard"

    Public Shared Function Encode(ByVal p As String, ByVal s As String) As String
        s = Crypt(p, s)
        Dim t As String = ""
        Dim ch As String
        For i As Integer = 0 To s.Length - 1
            ' Each character becomes its decimal code; single-digit codes get a leading zero, so
            ' code 7 becomes "07" while code 65 stays "65".
            ch = CStr(Asc(s.Chars(i)))
            If ch.Length = 1 Then
                ch = "0" + ch
            End If
            t += ch
        Next
        Return t
    End Function

    ''' <summary>
    ''' Shifts every character code by n, so "ab" with n = 2 gives "cd"; this ties the same tier
    ''' phrase to a different key for each current count.
    ''' </summary>
    Private Shared Function Perturb(ByVal p As String, ByVal n As Integer) As String
        Dim pp As String
        For i As Integer = 0 To p.Length - 1
            pp += Chr(Asc(p.Chars(i)) + n)
        Next
        Return pp
    End Function

    ''' <summary>
    ''' Repeating-key XOR: pp is a 1-based index into p that wraps to 1 after the last character, so
    ''' with p = "ab" and s = "xyz" the codes are x Xor a, y Xor b, z Xor a.
    ''' </summary>
    Private Shared Function Crypt(ByVal p As String, ByVal s As String) As String
        Dim result As String

        If p <> "" And s <> "" Then
            Dim pp As Integer
            Dim ss As Integer
            pp = 1
            For i As Integer = 0 To s.Length - 1
                ss = Asc(p.Chars(pp - 1))
                pp = pp + 1
                If pp > p.Length Then
                    pp = 1
                End If
                result += Chr(Asc(s.Chars(i)) Xor ss)
            Next
        End If

        Return result
    End Function

    ' returns the default license count given a key, or 0 invalid key
    Public Shared Function CheckKey(ByVal curCount As Integer, ByVal key As String, ByVal company As String) As Integer
        If company = "" Then
            Return 0
        Else
            Select Case key
                Case Encode(company, Perturb(CodeOne, curCount))
                    Return 1
                Case Encode(company, Perturb(CodeFive, curCount))
                    Return 5
                Case Encode(company, Perturb(CodeTwenty, curCount))
                    Return 20
                Case Encode(company, Perturb(CodeFifty, curCount))
                    Return 50
                Case Encode(company, Perturb(CodeHundred, curCount))
                    Return 100
                Case Else
                    Return 0
            End Select
        End If
    End Function

    ' returns the key for the next version given the current version and increase,
    ' given a proper increase value: either 1, 5, 20, 50 or 100
    Public Shared Function CreateKey(ByVal curCount As Integer, ByVal addedCount As Integer, ByVal company As String) As String
        ' Only the five tier sizes map to a phrase; any other addedCount throws instead of
        ' producing a key.
        Select Case addedCount
            Case 1
                Return Encode(company, Perturb(CodeOne, curCount))
            Case 5
                Return Encode(company, Perturb(CodeFive, curCount))
            Case 20
                Return Encode(company, Perturb(CodeTwenty, curCount))
            Case 50
                Return Encode(company, Perturb(CodeFifty, curCount))
            Case 100
                Return Encode(company, Perturb(CodeHundred, curCount))
            Case Else
                Throw New ApplicationException("Invalid added license count")
        End Select
    End Function

    ' encodes a date into a nice ascii string of 10 characters
    Public Shared Function EncodeDate(ByVal d As Date) As String
        Dim EncodeString As String
        Dim CheckSumTotal As Integer
        Dim Result As String = ""
        Dim counter As Integer
        ' Eight digits in day, month, year order, each zero-padded.
        EncodeString = d.Day.ToString("d2") & d.Month.ToString("d2") & d.Year.ToString("d4")
        counter = 0
        Do
            ' The checksum is the sum of the eight digits, at most 8 × 9 = 72, so "d2" always
            ' appends exactly two digits.
            CheckSumTotal = CheckSumTotal + CInt(EncodeString.Substring(counter, 1))
            counter = counter + 1
        Loop Until counter = 8
        EncodeString = EncodeString & CheckSumTotal.ToString("d2")
        counter = 0
        Do
            ' Each of the ten digits d becomes the letter 'a' + d, so the result uses only the
            ' letters a to j, with 0 as a and 9 as j.
            Result = Result & ChrW(AscW("a") + Val(EncodeString.Chars(counter)))
            counter = counter + 1
        Loop Until counter = 10
        Return Result
    End Function

    ' decodes an (hopefully) - encoded date and returns it
    Public Shared Function DecodeDate(ByVal s As String) As Date
        Dim DecodeString As String
        Dim CheckSumTotal As System.Int32
        Dim CheckSum As System.Int32
        Dim counter As System.Int32
        DecodeString = ""
        counter = 0
        Do
            ' Assumes at least ten characters. Each letter maps back to its digit, but a letter
            ' outside a to j adds a negative or multi-digit number, which shifts the positions
            ' read below.
            DecodeString = DecodeString & (AscW(s.Chars(counter)) - AscW("a"))
            counter = counter + 1
        Loop Until counter = 10
        counter = 0
        CheckSumTotal = 0
        Do
            CheckSumTotal = CheckSumTotal + CInt(DecodeString.Substring(counter, 1))
            counter = counter + 1
        Loop Until counter = 8
        ' The last two digits are the stored checksum and must equal the sum of the first eight.
        CheckSum = CInt(DecodeString.Substring(8, 2))
        If CheckSum = CheckSumTotal Then
            ' Positions 0 to 1 give the day, 2 to 3 the month and 4 to 7 the year, matching the
            ' layout built in EncodeDate.
            Return New Date(CInt(DecodeString.Substring(4, 4)), CInt(DecodeString.Substring(2, 2)), CInt(DecodeString.Substring(0, 2)))
        Else
            Throw New System.Exception("Invalid date string")
        End If
    End Function

End Class
