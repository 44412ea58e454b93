Public Class IKCheckTests
    ' K5: IKs are judged by their check digit (digit 9) over digits 3-8 weighted 2,1,2,1,2,1.
    <Fact>
    Public Sub CheckIKNrAcceptsOnlyTheRightCheckDigitOfNineDigits()
        Assert.True(clsRez.CheckIKNr(108310400))   ' 16 -> 7, 3, 2, 0, 8, 0: sum 20, digit 0
        Assert.True(clsRez.CheckIKNr(101431252))   ' 2, 4, 6, 1, 4, 5: sum 22, digit 2
        Assert.False(clsRez.CheckIKNr(108310401))
        Assert.False(clsRez.CheckIKNr(101431257))
        Assert.False(clsRez.CheckIKNr(10831040))   ' eight digits
        Assert.False(clsRez.CheckIKNr(1083104000)) ' ten digits
    End Sub
End Class
