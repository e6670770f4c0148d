''' <summary>
''' Spells an amount in words in the Indian system (hundred, thousand, lakh, crore), for the
''' AMOUNTWORDS field. For example, "250000" gives "Two Lakh Fifty Thousand".
''' </summary>
Public Class NumbertoWord

    Private Shared ReadOnly Ones() As String = {"", "One", "Two", "Three", "Four", "Five", "Six", "Seven", "Eight", "Nine", "Ten", "Eleven", "Twelve", "Thirteen", "Fourteen", "Fifteen", "Sixteen", "Seventeen", "Eighteen", "Nineteen"}
    Private Shared ReadOnly Tens() As String = {"", "", "Twenty", "Thirty", "Forty", "Fifty", "Sixty", "Seventy", "Eighty", "Ninety"}
    Private Shared ReadOnly Units() As Long = {100000, 1000, 100}
    Private Shared ReadOnly UnitNames() As String = {"Lakh", "Thousand", "Hundred"}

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
        For i As Integer = 0 To Units.Length - 1
            If amount >= Units(i) Then
                words &= SpellBelowHundred(amount \ Units(i)) & " " & UnitNames(i) & " "
                amount = amount Mod Units(i)
            End If
        Next
        Return (words & SpellBelowHundred(amount)).Trim
    End Function

    Private Shared Function SpellBelowHundred(ByVal amount As Long) As String
        If amount < 20 Then
            Return Ones(amount)
        End If
        Return (Tens(amount \ 10) & " " & Ones(amount Mod 10)).Trim
    End Function

End Class
