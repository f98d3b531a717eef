''' <summary>
''' Prints one receipt paid by cash and cheque end to end, then checks the header, the patient
''' lines, one numbered row per payment way with cash first, the total, the amount in words and who
''' printed it.
''' </summary>
Public Class PrintReceiptTest

    <Fact>
    Public Sub SignedInUserPrintsReceiptPaidByCashAndCheque()
        Dim url As String = AddReceipt(New Dictionary(Of String, Object) From {
            {"rcn_cash", 1000D}, {"rcn_chk", 500D}, {"rcn_amount", 1500D},
            {"rcc_chqddno", "CHQ77"}, {"rcd_chqdddate", New Date(2026, 12, 1)}}, "1 Lake St", "Adyar")

        ' SignIn goes back to the print URL, so its answer is the receipt page itself.
        Dim area As String = PrintArea(SignIn(NewClient(), url))

        Assert.Contains("City General Hospital", area)
        Assert.Contains("Patient Name: Ravi Kumar", area)
        Assert.Contains("Age/Sex: 42/M", area)
        Assert.Contains("Address: 1 Lake St, Adyar", area)
        Assert.Contains("Customer: Star Health", area)
        Assert.Matches(">1</td>\s*<td[^>]*>Cash</td>\s*<td[^>]*></td>\s*<td[^>]*></td>\s*<td[^>]*>1,000.00</td>", area)
        Assert.Matches(">2</td>\s*<td[^>]*>Cheque</td>\s*<td[^>]*>CHQ77</td>\s*<td[^>]*>01/12/2026</td>\s*<td[^>]*>500.00</td>", area)
        Assert.Contains("Total: 1,500.00", area)
        Assert.Contains("Rupees  One Thousand Five Hundred   Only ", area)
        ' The counter comes from sign-in (C7), not from counter=C1 in the URL.
        Assert.Contains("Printed by: asha</td><td>Counter: C7", area)
    End Sub

End Class
