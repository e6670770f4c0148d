Imports StandAlone_E_Forms_Creator

Public Class NumbertoWordTests

    <Fact>
    Public Sub SpellIndianNamesCroresLakhsThousandsAndHundreds()
        Assert.Equal("Twelve Crore Thirty Four Lakh Fifty Six Thousand Seven Hundred Eighty Nine", NumbertoWord.SpellIndian("123456789", False))
        ' Here 105 crores are spelt by the same method as One Hundred Five, and the remaining 11
        ' skips every empty unit.
        Assert.Equal("One Hundred Five Crore Eleven", NumbertoWord.SpellIndian("1050000011", False))
    End Sub

End Class
