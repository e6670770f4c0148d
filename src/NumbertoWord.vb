''' <summary>
''' Spells an amount in words in the Indian system (hundred, thousand, lakh, crore), for the
''' AMOUNTWORDS field. For example, "250000" gives "Two Lakh Fifty Thousand".
''' </summary>
Public Class NumbertoWord

    Private Shared ReadOnly Ones() As String = {"", "One", "Two", "Three", "Four", "Five", "Six", "Seven", "Eight", "Nine", "Ten", "Eleven", "Twelve", "Thirteen", "Fourteen", "Fifteen", "Sixteen", "Seventeen", "Eighteen", "Nineteen"}
    Private Shared ReadOnly Tens() As String = {"", "", "Twenty", "Thirty", "Forty", "Fifty", "Sixty", "Seventy", "Eighty", "Ninety"}

    ''' <summary>
    ''' Only the whole rupees are spelt, and any fraction is dropped. pFlag has no effect.
    ''' </summary>
    Public Shared Function SpellIndian(ByVal pAmount As String, ByVal pFlag As Boolean) As String
        Dim amount As Long = Fix(CDec(pAmount))
        If amount = 0 Then
            Return "Zero"
        End If
        Return SpellWhole(amount)
    End Function

    Private Shared Function SpellWhole(ByVal amount As Long) As String
        Dim words As String = ""
        ' Past 99 crore, the number of crores is itself spelt in the same system.
        If amount >= 10000000 Then
            words = SpellWhole(amount \ 10000000) & " Crore "
            amount = amount Mod 10000000
        End If
        If amount >= 100000 Then
            words &= SpellBelowHundred(amount \ 100000) & " Lakh "
            amount = amount Mod 100000
        End If
        If amount >= 1000 Then
            words &= SpellBelowHundred(amount \ 1000) & " Thousand "
            amount = amount Mod 1000
        End If
        If amount >= 100 Then
            words &= Ones(amount \ 100) & " Hundred "
            amount = amount Mod 100
        End If
        Return (words & SpellBelowHundred(amount)).Trim
    End Function

    Private Shared Function SpellBelowHundred(ByVal amount As Long) As String
        If amount < 20 Then
            Return Ones(amount)
        End If
        Return (Tens(amount \ 10) & " " & Ones(amount Mod 10)).Trim
    End Function

End Class
