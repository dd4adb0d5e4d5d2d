Option Strict On
Option Explicit On
Imports System

''' <summary>
''' Encryption for the InFocus serial numbers
''' </summary>
Friend Class Encryption

#Region "Declarations and Accessors"
    ''' <summary>
    ''' Five fixed phrases, one per license pack size (1, 5, 20, 50, 100); CreateKey and CheckKey
    ''' must use the same mapping.
    ''' </summary>
    Private Const CodeOne As String = "dit is zeker een grap"
    Private Const CodeFive As String = "het PSV stadion is"
    Private Const CodeTwenty As String = "dit heb je niet nodig"
    Private Const CodeFifty As String = "een printer drukt af"
    Private Const CodeHundred As String = "het regent buiten hard"
#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Encrypts s with key p, then writes each character code as decimal digits. A code of 7
    ''' becomes "07" and 65 stays "65", but 200 takes three digits, so the output length per
    ''' character varies.
    ''' </summary>
    Public Shared Function Encode(ByVal p As String, ByVal s As String) As String
        Dim i As Integer
        Dim o As String
        Dim t As String

        s = Encryption.Crypt(p, s)
        o = ""
        For i = 0 To s.Length - 1
            t = CStr(Asc(s.Chars(i)))
            ' Only single-digit codes are padded; codes of 100 and above are left at three digits.
            If t.Length() = 1 Then
                t = "0" & t
            End If
            o = o & t
        Next
        Encode = o
    End Function

    ''' <summary>
    ''' Rebuilds each possible key for the same company and current count and returns the matching
    ''' pack size, or 0 when nothing matches or company is blank.
    ''' </summary>
    Public Shared Function CheckKey(ByVal curCount As Integer, ByVal key As String, ByVal company As String) As Integer
        If company = "" Then Return 0
        Select Case key
            ' Cases are tried in order, so each candidate key is computed until one equals key.
            Case Encode(company, Perturb(Encryption.CodeOne, curCount)) : Return 1
            Case Encode(company, Perturb(Encryption.CodeFive, curCount)) : Return 5
            Case Encode(company, Perturb(Encryption.CodeTwenty, curCount)) : Return 20
            Case Encode(company, Perturb(Encryption.CodeFifty, curCount)) : Return 50
            Case Encode(company, Perturb(Encryption.CodeHundred, curCount)) : Return 100
            Case Else : Return 0
        End Select
    End Function

    ''' <summary>
    ''' Inverse of CheckKey: the same curCount and company must be passed later for the key to
    ''' validate.
    ''' </summary>
    Public Shared Function CreateKey(ByVal curCount As Integer, ByVal addedCount As Integer, ByVal company As String) As String
        Select Case addedCount
            Case 1 : Return Encode(company, Perturb(Encryption.CodeOne, curCount))
            Case 5 : Return Encode(company, Perturb(Encryption.CodeFive, curCount))
            Case 20 : Return Encode(company, Perturb(Encryption.CodeTwenty, curCount))
            Case 50 : Return Encode(company, Perturb(Encryption.CodeFifty, curCount))
            Case 100 : Return Encode(company, Perturb(Encryption.CodeHundred, curCount))
            ' Only the five pack sizes have phrases; any other count throws.
            Case Else
                Throw New ApplicationException("Invalid added license count")
        End Select
    End Function

    ''' <summary>
    ''' Day, month and four-digit year form eight digits, followed by a two-digit sum of those
    ''' digits. Each of the ten digits then maps to a letter, 0 to 'a' through 9 to 'j'.
    ''' </summary>
    Public Shared Function EncodeDate(ByVal d As DateTime) As String
        Dim c As Integer
        Dim strOut As String = ""
        Dim xsum As Integer = 0
        Dim strDate As String

        strDate = d.Day.ToString("d2") & d.Month.ToString("d2") & d.Year.ToString("d4")
        For c = 0 To 7
            xsum = xsum + CInt(strDate.Substring(c, 1))
        Next
        ' The digit sum is at most 8 × 9 = 72, so two digits always hold it.
        strDate = strDate & xsum.ToString("d2")

        For c = 0 To 9
            strOut = strOut & ChrW(97 + Val(strDate.Chars(c)))
        Next

        EncodeDate = strOut
    End Function
    ''' <summary>
    ''' Reverses EncodeDate. Letters map back to digits, and the checksum is recomputed and compared
    ''' before the date is built. Only the first ten characters are read.
    ''' </summary>
    Public Shared Function DecodeDate(ByVal s As String) As DateTime
        Dim c As Integer
        Dim strRawDate As String = ""
        Dim xsum As Integer = 0
        Dim sum As Integer

        For c = 0 To 9
            ' Digits are kept as text so that positions 8 and 9 can be read back together as the
            ' stored checksum.
            strRawDate = strRawDate & CStr(AscW(s.Chars(c)) - 97) 'make it a string here to deal with the checksum
        Next

        For c = 0 To 7
            xsum = xsum + CInt(strRawDate.Substring(c, 1))
        Next

        sum = CInt(strRawDate.Substring(8, 2))
        If sum = xsum Then
            ' Positions 4–7 are the year, 2–3 the month and 0–1 the day, matching the order
            ' EncodeDate wrote them.
            Return New DateTime(CInt(strRawDate.Substring(4, 4)), CInt(strRawDate.Substring(2, 2)), CInt(strRawDate.Substring(0, 2)))
        Else
            Throw New Exception("Invalid date string")
        End If
    End Function
#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Shifts every character code up by n, so 'a' (97) with n = 2 becomes 'c'; this ties each key
    ''' to the current license count.
    ''' </summary>
    Private Shared Function Perturb(ByVal p As String, ByVal n As Integer) As String
        Dim i As Integer
        Dim r, t As String

        For i = 0 To p.Length - 1
            t = t & Chr(Asc(p.Chars(i)) + n)
        Next
        r = t
        Perturb = r
    End Function

    ''' <summary>
    ''' Encrypt the string s using key p
    ''' </summary>
    Private Shared Function Crypt(ByVal p As String, ByVal s As String) As String
        Dim klen, i, k As Integer
        Dim o, t As String

        ' Repeating-key XOR: klen cycles 1..p.Length, so with a two-character key, text characters
        ' 1, 2, 3 use key characters 1, 2, 1.
        If p <> "" And s <> "" Then
            klen = 1

            For i = 0 To s.Length - 1
                k = Asc(p.Chars(klen - 1))
                klen = klen + 1
                ' Wraps back to the first key character once the key is used up.
                If klen > p.Length Then
                    klen = 1
                End If
                ' XOR with the same key character reverses itself, so applying Crypt twice with
                ' one key gives back the input.
                t = t & Chr(Asc(s.Chars(i)) Xor k)
            Next
        End If

        o = t

        Crypt = o
    End Function

#End Region

End Class
