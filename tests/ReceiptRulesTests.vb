''' <summary>
''' Checks single rules of the receipt print, each on a receipt inserted for it: the amount in
''' words, decimal places from the hospital row, a print-button postback, the address lines chosen
''' by the registration setting, one row per payment way, remarks, and failures. xUnit builds a new
''' instance for each test, so each test gets a freshly signed-in client. Tests that change the
''' hospital or opconfig row restore it in Finally, because the other tests expect two decimals and
''' the 'N' setting.
''' </summary>
Public Class ReceiptRulesTests
    Private ReadOnly client As HttpClient = NewClient()

    Public Sub New()
        SignIn(client)
    End Sub

    ''' <summary>
    ''' Address lines beyond those given become Nothing through AddReceipt's ReDim, so the patient's
    ''' later lines are null.
    ''' </summary>
    Private Function Print(ByVal receipt As Dictionary(Of String, Object), ParamArray address() As String) As String
        Return PrintArea(client.GetStringAsync(AddReceipt(receipt, address)).Result)
    End Function

    Private Shared Function Cash(ByVal amount As Decimal) As Dictionary(Of String, Object)
        ' rcn_amount equals the cash amount, so the total and the words both come from this one
        ' amount.
        Return New Dictionary(Of String, Object) From {{"rcn_cash", amount}, {"rcn_amount", amount}}
    End Function

    <Fact>
    Public Sub AmountInWordsFollowsTheCodesGrouping()
        Assert.Contains("Rupees  Forty Five  Only ", Print(Cash(45D)))
        Assert.Contains("Rupees  Twenty Five Thousand Three Hundred Ten  Only ", Print(Cash(25310D)))
        ' 1234567 is grouped 12,34,567, giving Twelve Lakh, Thirty Four Thousand, Five Hundred
        ' Sixty Seven; the spaces around Rupees and Only are asserted exactly.
        Assert.Contains("Rupees  Twelve Lakh Thirty Four Thousand Five Hundred Sixty Seven Only ", Print(Cash(1234567D)))
        Assert.Contains("Rupees  Two Crores Thirty Four Lakh Fifty Six Thousand Seven Hundred Eighty Nine Only ", Print(Cash(23456789D)))
        ' Twelve digits and more: GetSubInWords words the digits above the last nine before the currency.
        Assert.Contains("One Hundred Twenty Three Billions And Rupees  Forty Five Crores Sixty Seven Lakhs Eighty Nine Thousand Twelve  Only ",
                        Print(Cash(123456789012D)))
    End Sub

    <Fact>
    Public Sub AmountsHaveTheHospitalsDecimalPlaces()
        Try
            ' Three places turn 1000 into 1,000.000.
            Sql("UPDATE hospital SET hsn_decimal = 3")
            Assert.Contains("Total: 1,000.000", Print(Cash(1000D)))
        Finally
            Sql("UPDATE hospital SET hsn_decimal = 2")
        End Try
    End Sub

    <Fact>
    Public Sub PrintButtonPostBackPrintsReceiptAgainAndLogsNothing()
        Dim url As String = AddReceipt(Cash(200D))
        Dim html As String = client.GetStringAsync(url).Result
        ' Measured after the first GET, so only the postback's writes would change it.
        Dim logged As Long = LogLength()

        ' Posts as though btPrint raised the postback, with the view state taken from html.
        Dim again As String = PostBack(client, url, html, New Dictionary(Of String, String) From {{"__EVENTTARGET", "btPrint"}, {"__EVENTARGUMENT", ""}})

        Assert.Contains("Total: 200.00", PrintArea(again))
        Assert.Equal(logged, LogLength())
    End Sub

    <Fact>
    Public Sub AddressFollowsRegistrationSetting()
        Try
            Sql("UPDATE opconfig SET opc_newregtype = 'U'")
            Assert.Contains("Address: Line 3, Line 4</td>", Print(Cash(10D), "Line 1", "Line 2", "Line 3", "Line 4"))
            Assert.Contains("Address: Line 3</td>", Print(Cash(10D), "Line 1", "Line 2", "Line 3"))
            Sql("UPDATE opconfig SET opc_newregtype = 'N'")
            Assert.Contains("Address: Line 1, Line 2</td>", Print(Cash(10D), "Line 1", "Line 2", "Line 3", "Line 4"))
            Assert.Contains("Address: Line 1</td>", Print(Cash(10D), "Line 1"))
        Finally
            Sql("UPDATE opconfig SET opc_newregtype = 'N'")
        End Try
    End Sub

    <Fact>
    Public Sub PaymentLinesShowEachWayOfPayment()
        Dim cheque As String = Print(New Dictionary(Of String, Object) From {
            {"rcn_chk", 300D}, {"rcn_amount", 300D}, {"rcc_chqddno", "CHQ9"}, {"rcd_chqdddate", New Date(2026, 11, 2)}})
        ' With no cash amount there is no cash row, so the cheque is numbered 1.
        Assert.DoesNotContain(">Cash</td>", cheque)
        Assert.Matches(">1</td>\s*<td[^>]*>Cheque</td>\s*<td[^>]*>CHQ9</td>\s*<td[^>]*>02/11/2026</td>\s*<td[^>]*>300.00</td>", cheque)

        Dim transfer As String = Print(New Dictionary(Of String, Object) From {
            {"rcn_neft", 400D}, {"rcn_amount", 400D}, {"rcc_neftrefno", "NEFT5"}, {"rcd_neftdate", New Date(2026, 11, 3)}})
        Assert.Matches(">Transfer</td>\s*<td[^>]*>NEFT5</td>\s*<td[^>]*>03/11/2026</td>\s*<td[^>]*>400.00</td>", transfer)

        Assert.Contains(">DD</td>", Print(New Dictionary(Of String, Object) From {{"rcn_dd", 100D}, {"rcn_amount", 100D}}))
        Assert.Contains(">Card</td>", Print(New Dictionary(Of String, Object) From {{"rcn_card", 100D}, {"rcn_amount", 100D}}))
    End Sub

    <Fact>
    Public Sub RemarksShownWhenGivenBlankWhenEmpty()
        Dim remarks As Dictionary(Of String, Object) = Cash(50D)
        remarks("rcc_remarks") = "Paid at desk"
        Assert.Contains("Remarks: Paid at desk</div>", Print(remarks))
        remarks("rcc_remarks") = "Cheque for <Ravi> & Co"
        ' Remarks are HTML-encoded, so <, > and & come out as entities.
        Assert.Contains("Remarks: Cheque for &lt;Ravi&gt; &amp; Co</div>", Print(remarks))
        Assert.Contains("Remarks:  </div>", Print(Cash(50D)))
    End Sub

    <Fact>
    Public Sub FailuresLeaveThePrintAreaEmpty()
        Assert.StartsWith("</div>", PrintArea(client.GetStringAsync("CashCollectionPrint.aspx?rpcslno=0&custname=X&billno=none&counter=C1").Result))

        Dim logged As Long = LogLength()
        ' A new client carries no sign-in cookie, so this print fails and must write a log entry.
        Assert.StartsWith("</div>", PrintArea(NewClient().GetStringAsync(AddReceipt(Cash(20D))).Result))
        Assert.True(LogLength() > logged, "the failure of a user who has not signed in was not logged")
        ' Only the text appended after the earlier length is searched.
        Assert.Contains("Method : PrintBill", IO.File.ReadAllText(LogFile).Substring(CInt(logged)))
    End Sub

End Class
