Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports System.Text
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data
Imports Cylaza.Mediware.CAS.Core
Imports Cylaza.Mediware.CAS.Domain

Partial Class Insurance_CashCollectionPrint
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Number of decimal places used for every amount on the receipt. Page_Load fills it from the
    ''' first hospital record before PrintBill runs. Each use passes it through Convert.ToInt32,
    ''' which rounds half to even, so a stored 2.5 becomes 2 before FormatNumber sees it.
    ''' </summary>
    Dim decimalCount As Decimal

    Protected Sub btPrint_ServerClick(sender As Object, e As EventArgs) Handles btPrint.ServerClick
        Try

        Catch ex As Exception
            Dim objGenFun As New GenFunction
            ' The log entry joins the current method name, the exception message and the raw
            ' request URL into one text, and also passes the exception object itself; the two
            ' trailing empty strings are passed as given.
            objGenFun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the cash collection receipt as HTML and puts it into PrintAreaDiv. It reads a
    ''' template file, fills bracketed placeholders such as [Patient Id] and [Total] from the rows
    ''' PrintCashCollection returns for rpcslno and billno, and builds the payment table from every
    ''' row. If no rows come back, only spTitle is cleared and the div keeps its current markup. Any
    ''' exception is logged, and the page then renders without the receipt.
    ''' </summary>
    Private Sub PrintBill(ByVal rpcslno As String, custname As String, billno As String, counter As String)
        Dim obj As New InsuranceBLL
        Dim dtBill As DataTable
        Dim strBillHTML As String = ""
        Dim objgenfun As New GenFunction
        ' Numbers the printed table rows, not the data rows: a data row that pays both in cash and
        ' by another mode uses two serial numbers.
        Dim serialCount As Integer = 0
        Dim printItemHTML As New StringBuilder
        ' Sum of RCN_AMOUNT over all rows, each rounded to decimalCount places before it is added;
        ' it fills [Total].
        Dim totalAmount As Double = 0
        ' cashflg and chqflag are reset for each data row and together decide which table rows are
        ' written for it.
        Dim cashflg As Boolean = False
        Dim chqflag As Boolean = False
        ' Holds the label of the last non-zero non-cash column checked, in the order Cheque, DD,
        ' Card, Transfer.
        Dim paymentType As String = ""

        Try
            ' Cleared on every call, before any data lookup, so the title is empty even when no
            ' receipt is produced.
            Me.spTitle.InnerText = ""

            ' The template sits in the Html folder under the application's physical root. A
            ' missing file throws here, and the exception is caught below and logged.
            Dim path As String = Server.MapPath("~") & "\Html\"
            Dim fileinfo As New System.IO.FileInfo(path & "CashCollectionPrint.html")
            Dim sr As System.IO.StreamReader = fileinfo.OpenText()
            ' The template text is HTML-decoded once as it is read, so entities in the file become
            ' literal characters before any placeholder is replaced.
            strBillHTML = Server.HtmlDecode(sr.ReadToEnd())
            sr.Close()

            ' Hospital details are applied to the template by GenFunction.HospitalInformation
            ' before the receipt fields are filled.
            objgenfun.HospitalInformation(strBillHTML, "")

            ' One row per payment record. Header fields come from the first row only, while the
            ' payment table and the total use every row.
            dtBill = obj.PrintCashCollection(rpcslno, billno)

            ' With no rows, nothing is filled and PrintAreaDiv is not assigned.
            If dtBill.Rows.Count > 0 Then

                ' Each Replace swaps every occurrence of its token, so a token must match the
                ' template text exactly, including case and spaces.
                strBillHTML = strBillHTML.Replace("[Patient Id]", dtBill.Rows(0).Item("PTNO").ToString())
                strBillHTML = strBillHTML.Replace("[PatientName]", dtBill.Rows(0).Item("PTCNAME").ToString())
                ' Age and sex are joined with a slash; for example, "34" and "M" give "34/M".
                strBillHTML = strBillHTML.Replace("[Age]", dtBill.Rows(0).Item("Age").ToString() + "/" + dtBill.Rows(0).Item("sex").ToString())
                Dim objregbll As New RegistrationBLL
                ' The first row of Getauthright decides which pair of address columns is printed.
                ' An empty table throws here, and the exception is logged by the Catch below.
                Dim authdt As DataTable = objregbll.Getauthright()
                If authdt.Rows(0).Item("opc_newregtype").ToString() = "U" Then
                    If dtBill.Rows(0).Item("PTC_LOADD3").ToString() <> "" And dtBill.Rows(0).Item("PTC_LOADD4").ToString() <> "" Then
                        strBillHTML = strBillHTML.Replace("[Address]", dtBill.Rows(0).Item("PTC_LOADD3").ToString() + ", " + dtBill.Rows(0).Item("PTC_LOADD4").ToString())
                    Else
                        strBillHTML = strBillHTML.Replace("[Address]", dtBill.Rows(0).Item("PTC_LOADD3").ToString())
                    End If
                Else
                    If dtBill.Rows(0).Item("PTC_LOADD1").ToString() <> "" And dtBill.Rows(0).Item("PTC_LOADD2").ToString() <> "" Then
                        strBillHTML = strBillHTML.Replace("[Address]", dtBill.Rows(0).Item("PTC_LOADD1").ToString() + ", " + dtBill.Rows(0).Item("PTC_LOADD2").ToString())
                    Else
                        strBillHTML = strBillHTML.Replace("[Address]", dtBill.Rows(0).Item("PTC_LOADD1").ToString())
                    End If
                End If

                strBillHTML = strBillHTML.Replace("[Receipt No]", dtBill.Rows(0).Item("rc_no").ToString())
                ' receiptdate is printed exactly as its ToString gives it, with no extra
                ' formatting.
                strBillHTML = strBillHTML.Replace("[Receipt Date]", dtBill.Rows(0).Item("receiptdate").ToString())

                ' The customer name comes from the request, so it is HTML-encoded before it goes
                ' into the markup; the database fields above are inserted as they are.
                strBillHTML = strBillHTML.Replace("[Customer Name]", Server.HtmlEncode(custname))


                ' The payment table is built as one string: a fixed header with five columns
                ' (serial, payment type, instrument number, instrument date, amount), then body
                ' rows appended for each data row.
                printItemHTML.AppendLine("        <table id='tblproList' style='width:80%;margin-left: 12%;'>")
                printItemHTML.AppendLine("    <thead>")
                printItemHTML.AppendLine("      <tr style='background-color :#4FCDFF ;height:20px;' >")
                printItemHTML.AppendLine("        <th align='left' style='width:2px;color:white;padding-top: .5em; padding-bottom: .5em;'>Sl#</th>")
                printItemHTML.AppendLine("        <th  align='left' style='width:5px;color:white;;padding-top: .5em; padding-bottom: .5em;'>Payment Type</th>")
                printItemHTML.AppendLine("        <th  align='left' style='width:5px;color:white;;padding-top: .5em; padding-bottom: .5em;'>Cheque/DD/Card/Tranfer No.</th>")
                printItemHTML.AppendLine("        <th  align='left' style='width:5px;color:white;;padding-top: .5em; padding-bottom: .5em;'>Cheque/DD/Card/Transfer Date</th>")
                printItemHTML.AppendLine("        <th  align='right' style='width:3px;color:white;;padding-top: .5em; padding-bottom: .5em;'> Amount</th>")


                printItemHTML.AppendLine("      </tr>")
                printItemHTML.AppendLine("     </thead>")
                printItemHTML.AppendLine("     <tbody >")
                ' Select with no filter returns every row of dtBill.
                For Each item As DataRow In dtBill.Select()
                    ' Serial number for the first table row produced from this data row.
                    serialCount = serialCount + 1
                    ' Resetting the flags keeps one data row's payment modes from carrying into
                    ' the next.
                    cashflg = False
                    chqflag = False

                    printItemHTML.AppendLine("<tr>")
                    ' The row and its serial cell are opened before the payment mode is known. The
                    ' cash block below, or the non-cash-only block, completes them.
                    printItemHTML.AppendLine("<td style='width:2px;text-align:left;padding-top: .5em; padding-bottom: .5em;'>" & serialCount & "</td>")

                    ' A non-zero cash amount gets its own complete row, closed with its own end
                    ' tag.
                    If item("RCN_CASH") <> 0 Then

                        paymentType = "Cash"
                        printItemHTML.AppendLine("<td style='width:5px;text-align:left;padding-top: .5em; padding-bottom: .5em;'>" & paymentType & "</td>")
                        printItemHTML.AppendLine("<td style='width:2px;text-align:left;padding-top: .5em; padding-bottom: .5em;'></td>")
                        printItemHTML.AppendLine("<td style='width:3px;text-align:left;padding-top: .5em; padding-bottom: .5em;'></td>")
                        ' The cash amount is rounded to decimalCount places; for example, 500 with
                        ' two places prints as 500.00.
                        printItemHTML.AppendLine("<td style='width:3px;text-align:right;padding-top: .5em; padding-bottom: .5em;'>" & FormatNumber(IIf(Convert.ToDouble(item("RCN_CASH")) <> 0, Convert.ToDouble(item("RCN_CASH").ToString()), 0), Convert.ToInt32(decimalCount)) & "</td>")
                        printItemHTML.AppendLine("</tr>")
                        cashflg = True
                    End If
                    ' The four non-cash columns are tested in a fixed order, and each non-zero one
                    ' overwrites paymentType, so the last one wins. A cheque of 100 plus a card
                    ' payment of 50 labels the row "Card", while the amount cell shows 150.
                    If item("RCN_CHK") <> 0 Then
                        paymentType = "Cheque"
                        chqflag = True
                    End If
                    If item("RCN_DD") <> 0 Then
                        paymentType = "DD"
                        chqflag = True
                    End If

                    If item("RCN_CARD") <> 0 Then
                        paymentType = "Card"
                        chqflag = True
                    End If
                    If (item("RCN_NEFT") <> 0) Then
                        paymentType = "Transfer"
                        chqflag = True
                    End If
                    ' Cash plus another mode: the cash row is already closed, so a new row opens
                    ' with the next serial. For example, cash 500 and card 200 give row 1 "Cash
                    ' 500.00" and row 2 "Card 200.00", and the next data row starts at serial 3.
                    If cashflg And chqflag Then
                        serialCount = serialCount + 1
                        printItemHTML.AppendLine("<tr>")
                        printItemHTML.AppendLine("<td style='width:2px;text-align:left;padding-top: .5em; padding-bottom: .5em;'>" & serialCount & "</td>")

                        printItemHTML.AppendLine("<td style='width:5px;text-align:left;padding-top: .5em; padding-bottom: .5em;'>" & paymentType & "</td>")


                        ' Only "Transfer" shows the NEFT reference and date. Every other non-cash
                        ' label, Card included, shows the cheque/DD number and date columns.
                        If (paymentType = "Transfer") Then
                            printItemHTML.AppendLine("<td style='width:2px;text-align:left;padding-top: .5em; padding-bottom: .5em;'>" & item("RCC_NEFTREFNO") & "</td>")
                            printItemHTML.AppendLine("<td style='width:3px;text-align:left;padding-top: .5em; padding-bottom: .5em;'>" & item("RCD_NEFTDATE") & "</td>")
                        Else
                            printItemHTML.AppendLine("<td style='width:2px;text-align:left;padding-top: .5em; padding-bottom: .5em;'>" & item("RCC_CHQDDNO") & "</td>")
                            printItemHTML.AppendLine("<td style='width:3px;text-align:left;padding-top: .5em; padding-bottom: .5em;'>" & item("RCD_CHQDDDATE") & "</td>")

                        End If

                        ' The amount cell adds the cheque, DD, card and NEFT columns together, not
                        ' only the column whose label is shown.
                        printItemHTML.AppendLine("<td style='width:3px;text-align:right;padding-top: .5em; padding-bottom: .5em;'>" & FormatNumber(Convert.ToDouble(item("RCN_CHK").ToString()) + Convert.ToDouble(item("RCN_DD").ToString()) + Convert.ToDouble(item("RCN_CARD").ToString()) + Convert.ToDouble(item("RCN_NEFT").ToString()), Convert.ToInt32(decimalCount)) & "</td>")
                        printItemHTML.AppendLine("</tr>")

                    ElseIf (Not cashflg And chqflag) Then

                        printItemHTML.AppendLine("<td style='width:5px;text-align:left;padding-top: .5em; padding-bottom: .5em;'>" & paymentType & "</td>")
                        If (paymentType = "Transfer") Then
                            printItemHTML.AppendLine("<td style='width:2px;text-align:left;padding-top: .5em; padding-bottom: .5em;'>" & item("RCC_NEFTREFNO") & "</td>")
                            printItemHTML.AppendLine("<td style='width:3px;text-align:left;padding-top: .5em; padding-bottom: .5em;'>" & item("RCD_NEFTDATE") & "</td>")
                        Else
                            printItemHTML.AppendLine("<td style='width:2px;text-align:left;padding-top: .5em; padding-bottom: .5em;'>" & item("RCC_CHQDDNO") & "</td>")
                            printItemHTML.AppendLine("<td style='width:3px;text-align:left;padding-top: .5em; padding-bottom: .5em;'>" & item("RCD_CHQDDDATE") & "</td>")
                        End If

                        printItemHTML.AppendLine("<td style='width:3px;text-align:right;padding-top: .5em; padding-bottom: .5em;'>" & FormatNumber(Convert.ToDouble(item("RCN_CHK").ToString()) + Convert.ToDouble(item("RCN_DD").ToString()) + Convert.ToDouble(item("RCN_CARD").ToString()) + Convert.ToDouble(item("RCN_NEFT").ToString()), Convert.ToInt32(decimalCount)) & "</td>")
                        printItemHTML.AppendLine("</tr>")
                    End If

                    ' The total uses RCN_AMOUNT rather than the amounts printed above. Each value
                    ' is rounded by FormatNumber to decimalCount places and is converted
                    ' implicitly back to Double when added; a zero amount adds 0.
                    totalAmount += FormatNumber(IIf(Convert.ToDouble(item("RCN_AMOUNT").ToString()) <> 0, item("RCN_AMOUNT").ToString(), 0), Convert.ToInt32(decimalCount))

                Next
                printItemHTML.AppendLine("        </tbody></table>")
                ' The whole table replaces [item List] in one step, after all rows are built.
                strBillHTML = strBillHTML.Replace("[item List]", printItemHTML.ToString())
                ' [Total] uses the same rounding as the cells; for example, rows of 500 and 200
                ' with two places give 700.00.
                strBillHTML = strBillHTML.Replace("[Total]", FormatNumber(totalAmount, Convert.ToInt32(decimalCount)))

                ' Empty remarks are replaced by a single space so the raw token never shows.
                ' Non-empty remarks are HTML-encoded.
                If dtBill.Rows(0).Item("Remarks").ToString() <> "" Then
                    strBillHTML = strBillHTML.Replace("[Remarks]", Server.HtmlEncode(dtBill.Rows(0).Item("Remarks").ToString()))
                Else
                    strBillHTML = strBillHTML.Replace("[Remarks]", " ")
                End If
                ' Today's date, with no time part, turned into text by VB's implicit conversion.
                strBillHTML = strBillHTML.Replace("[PrintDate]", Date.Today())
                ' UserName and InsCounter must exist in the session. A missing value makes
                ' ToString throw, the exception is logged, and PrintAreaDiv is not set.
                strBillHTML = strBillHTML.Replace("[UserName]", Session("UserName").ToString())
                ' The printed counter comes from the InsCounter session value.
                strBillHTML = strBillHTML.Replace("[counter]", Session("InsCounter").ToString())

                strBillHTML = strBillHTML.Replace("[user]", Session("UserName").ToString())
                ' The amount in words uses only the first row's RCN_AMOUNT, whereas [Total] adds
                ' every row. The value is passed to a Long parameter, so it reaches GetInWords as
                ' a whole number.
                strBillHTML = strBillHTML.Replace("[rupees]", GetInWords(IIf(Convert.ToDouble(dtBill.Rows(0).Item("RCN_AMOUNT").ToString()) <> 0, dtBill.Rows(0).Item("RCN_AMOUNT").ToString(), 0)))

                ' The finished HTML is assigned only here, so an exception at any earlier step
                ' leaves the div unchanged.
                Me.PrintAreaDiv.InnerHtml = strBillHTML

            End If
        Catch ex As Exception
            objgenfun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try

    End Sub

    ''' <summary>
    ''' Spells a whole number in words using Crores, Lakhs, Thousand and Hundred, with Billion above
    ''' crores. The result starts with hdncurrency's value and ends with "Only". The digit string is
    ''' cut into fixed slices chosen by its length. Each slice is spelled by GetTens for 0 to 19, or
    ''' by GetTwenty plus GetTens for 20 to 99. For example, 123456 gives the currency text, then "
    ''' One Lakh Twenty Three Thousand Four Hundred Fifty Six  Only ".
    ''' </summary>
    Public Function GetInWords(ByVal num As Long) As String

        ' A failing statement is skipped and execution continues with the next one, so the method
        ' returns whatever words have been built so far rather than throwing.
        On Error Resume Next

        ' The TextBox serves only as a holder for the digit string; nothing here adds it to the
        ' page.
        Dim tb As New TextBox
        GetInWords = ""

        Dim n As Long

        ' A negative number keeps its minus sign, which counts toward the length. For example,
        ' "-5" has length 2 and gives n = -5, which neither branch spells, so the result is only
        ' the currency text and "  Only ".
        tb.Text = num.ToString
        ' More than 11 characters: all but the last nine go to GetSubInWords. For example,
        ' 123456789012 sends 123, which gives "One Hundred Twenty Three Billions And ", and tb
        ' keeps "456789012".
        If Len(tb.Text) > 11 Then
            GetInWords = GetSubInWords(Mid(tb.Text, 1, Len(tb.Text) - 9))
            ' This block must come before the length checks below. They are independent Ifs rather
            ' than ElseIf, so the trimmed nine digits fall into the 9-digit block.
            tb.Text = Mid(tb.Text, Len(tb.Text) - 9 + 1, 9)
        End If

        ' Eleven digits are cut 2-2-2-2-1-2 into billions, crores, lakhs, thousands, hundreds and
        ' the last two digits.
        If Len(tb.Text) = 11 Then
            GetInWords = GetInWords & hdncurrency.Value & "  "
            ' Mid returns text, and the assignment to Long converts it implicitly, so "07" becomes
            ' 7.
            n = Mid(tb.Text, 1, 2)
            ' A two-digit group from 20 to 99 is spelled as a tens word from GetTwenty(n \ 10) and
            ' a unit word from GetTens(n Mod 10). For example, 45 gives "Forty Five", and 40 gives
            ' "Forty " because GetTens(0) is empty.
            If n >= 20 Then
                GetInWords = GetInWords & GetTwenty(n \ 10)
                GetInWords = GetInWords & " " & GetTens(n Mod 10)
                GetInWords = GetInWords & " Billion "
            Else
                ' Values from 1 to 19 are spelled directly by GetTens. Zero adds nothing, not even
                ' the unit word, so "00" crores is skipped entirely.
                If n > 0 Then
                    GetInWords = GetInWords & GetTens(n)
                    GetInWords = GetInWords & " Billion "
                End If
            End If

            n = Mid(tb.Text, 3, 2)
            If n >= 20 Then
                GetInWords = GetInWords & GetTwenty(n \ 10)
                GetInWords = GetInWords & " " & GetTens(n Mod 10)
                GetInWords = GetInWords & " Crores "
            Else
                If n > 0 Then
                    GetInWords = GetInWords & GetTens(n)
                    GetInWords = GetInWords & " Crores "
                End If
            End If

            n = Mid(tb.Text, 5, 2)
            If n >= 20 Then
                GetInWords = GetInWords & GetTwenty(n \ 10)
                GetInWords = GetInWords & " " & GetTens(n Mod 10)
                GetInWords = GetInWords & " Lakhs "
            Else
                If n > 0 Then
                    GetInWords = GetInWords & GetTens(n)
                    GetInWords = GetInWords & " Lakhs "
                End If
            End If

            n = Mid(tb.Text, 7, 2)
            If n >= 20 Then
                GetInWords = GetInWords & GetTwenty(n \ 10)
                GetInWords = GetInWords & " " & GetTens(n Mod 10)
                GetInWords = GetInWords & " Thousand "
            Else
                If n > 0 Then
                    GetInWords = GetInWords & GetTens(n)
                    GetInWords = GetInWords & " Thousand "
                End If
            End If

            ' The hundreds position is a single digit; a non-zero digit adds its word and "
            ' Hundred ".
            n = Mid(tb.Text, 9, 1)
            If n >= 20 Then
                GetInWords = GetInWords & GetTwenty(n \ 10)
                GetInWords = GetInWords & " " & GetTens(n Mod 10)
                GetInWords = GetInWords & " Hundred "
            Else
                If n > 0 Then
                    GetInWords = GetInWords & GetTens(n)
                    GetInWords = GetInWords & " Hundred "
                End If
            End If

            ' The last two digits carry no unit word after them.
            n = Mid(tb.Text, 10, 2)
            If n >= 20 Then
                GetInWords = GetInWords & GetTwenty(n \ 10)
                GetInWords = GetInWords & " " & GetTens(n Mod 10)
            Else
                If n > 0 Then
                    GetInWords = GetInWords & GetTens(n)
                End If
            End If

            ' The spacing of the closing "Only" differs between length blocks: some use one
            ' leading space, others two.
            GetInWords = GetInWords & " Only "
        End If

        ' Ten digits are cut 1-2-2-2-1-2. For example, 1234567890 gives "One Billion Twenty Three
        ' Crores Forty Five Lakhs Sixty Seven Thousand Eight Hundred Ninety", followed by "Only".
        If Len(tb.Text) = 10 Then
            n = Mid(tb.Text, 1, 1)
            ' The currency text is added after any leading words from GetSubInWords, so for
            ' numbers of 12 or more digits it sits in the middle of the result.
            GetInWords = GetInWords & hdncurrency.Value & "  "
            If n >= 20 Then
                GetInWords = GetInWords & GetTwenty(n \ 10)
                GetInWords = GetInWords & " " & GetTens(n Mod 10)
                GetInWords = GetInWords & " Billion "
            Else
                If n > 0 Then
                    GetInWords = GetInWords & GetTens(n)
                    GetInWords = GetInWords & " Billion "
                End If
            End If
            n = Mid(tb.Text, 2, 2)
            If n >= 20 Then
                GetInWords = GetInWords & GetTwenty(n \ 10)
                GetInWords = GetInWords & " " & GetTens(n Mod 10)
                GetInWords = GetInWords & " Crores "
            Else
                If n > 0 Then
                    GetInWords = GetInWords & GetTens(n)
                    GetInWords = GetInWords & " Crores "
                End If
            End If

            n = Mid(tb.Text, 4, 2)
            If n >= 20 Then
                GetInWords = GetInWords & GetTwenty(n \ 10)
                GetInWords = GetInWords & " " & GetTens(n Mod 10)
                GetInWords = GetInWords & " Lakhs "
            Else
                If n > 0 Then
                    GetInWords = GetInWords & GetTens(n)
                    GetInWords = GetInWords & " Lakhs "
                End If
            End If

            n = Mid(tb.Text, 6, 2)
            If n >= 20 Then
                GetInWords = GetInWords & GetTwenty(n \ 10)
                GetInWords = GetInWords & " " & GetTens(n Mod 10)
                GetInWords = GetInWords & " Thousand "
            Else
                If n > 0 Then
                    GetInWords = GetInWords & GetTens(n)
                    GetInWords = GetInWords & " Thousand "
                End If
            End If

            n = Mid(tb.Text, 8, 1)
            If n >= 20 Then
                GetInWords = GetInWords & GetTwenty(n \ 10)
                GetInWords = GetInWords & " " & GetTens(n Mod 10)
                GetInWords = GetInWords & " Hundred "
            Else
                If n > 0 Then
                    GetInWords = GetInWords & GetTens(n)
                    GetInWords = GetInWords & " Hundred "
                End If
            End If

            n = Mid(tb.Text, 9, 2)
            If n >= 20 Then
                GetInWords = GetInWords & GetTwenty(n \ 10)
                GetInWords = GetInWords & " " & GetTens(n Mod 10)
            Else
                If n > 0 Then
                    GetInWords = GetInWords & GetTens(n)
                End If
            End If

            GetInWords = GetInWords & "  Only "

        End If

        ' Nine digits are cut 2-2-2-1-2, from crores down. This block also handles the last nine
        ' digits of a number longer than 11 digits.
        If Len(tb.Text) = 9 Then
            n = Mid(tb.Text, 1, 2)
            GetInWords = GetInWords & hdncurrency.Value & "  "
            If n >= 20 Then
                GetInWords = GetInWords & GetTwenty(n \ 10)
                GetInWords = GetInWords & " " & GetTens(n Mod 10)
                GetInWords = GetInWords & " Crores "
            Else
                If n > 0 Then
                    GetInWords = GetInWords & GetTens(n)
                    GetInWords = GetInWords & " Crores "
                End If
            End If

            n = Mid(tb.Text, 3, 2)
            If n >= 20 Then
                GetInWords = GetInWords & GetTwenty(n \ 10)
                GetInWords = GetInWords & " " & GetTens(n Mod 10)
                GetInWords = GetInWords & " Lakhs "
            Else
                If n > 0 Then
                    GetInWords = GetInWords & GetTens(n)
                    GetInWords = GetInWords & " Lakhs "
                End If
            End If

            n = Mid(tb.Text, 5, 2)
            If n >= 20 Then
                GetInWords = GetInWords & GetTwenty(n \ 10)
                GetInWords = GetInWords & " " & GetTens(n Mod 10)
                GetInWords = GetInWords & " Thousand "
            Else
                If n > 0 Then
                    GetInWords = GetInWords & GetTens(n)
                    GetInWords = GetInWords & " Thousand "
                End If
            End If

            n = Mid(tb.Text, 7, 1)
            If n >= 20 Then
                GetInWords = GetInWords & GetTwenty(n \ 10)
                GetInWords = GetInWords & " " & GetTens(n Mod 10)
                GetInWords = GetInWords & " Hundred "
            Else
                If n > 0 Then
                    GetInWords = GetInWords & GetTens(n)
                    GetInWords = GetInWords & " Hundred "
                End If
            End If

            n = Mid(tb.Text, 8, 2)
            If n >= 20 Then
                GetInWords = GetInWords & GetTwenty(n \ 10)
                GetInWords = GetInWords & " " & GetTens(n Mod 10)
            Else
                If n > 0 Then
                    GetInWords = GetInWords & GetTens(n)
                End If
            End If

            GetInWords = GetInWords & "  Only "

        End If

        ' Eight digits are cut 1-2-2-1-2. The lakh group here uses the singular " Lakh ", unlike
        ' the 9-, 10- and 11-digit blocks.
        If Len(tb.Text) = 8 Then
            n = Mid(tb.Text, 1, 1)
            GetInWords = GetInWords & hdncurrency.Value & "  "
            If n >= 20 Then
                GetInWords = GetInWords & GetTwenty(n \ 10)
                GetInWords = GetInWords & " " & GetTens(n Mod 10)
                GetInWords = GetInWords & " Crores "
            Else
                If n > 0 Then
                    GetInWords = GetInWords & GetTens(n)
                    GetInWords = GetInWords & " Crores "
                End If
            End If

            n = Mid(tb.Text, 2, 2)
            If n >= 20 Then
                GetInWords = GetInWords & GetTwenty(n \ 10)
                GetInWords = GetInWords & " " & GetTens(n Mod 10)
                GetInWords = GetInWords & " Lakh "
            Else
                If n > 0 Then
                    GetInWords = GetInWords & GetTens(n)
                    GetInWords = GetInWords & " Lakh "
                End If
            End If

            n = Mid(tb.Text, 4, 2)
            If n >= 20 Then
                GetInWords = GetInWords & GetTwenty(n \ 10)
                GetInWords = GetInWords & " " & GetTens(n Mod 10)
                GetInWords = GetInWords & " Thousand "
            Else
                If n > 0 Then
                    GetInWords = GetInWords & GetTens(n)
                    GetInWords = GetInWords & " Thousand "
                End If
            End If

            n = Mid(tb.Text, 6, 1)
            If n >= 20 Then
                GetInWords = GetInWords & GetTwenty(n \ 10)
                GetInWords = GetInWords & " " & GetTens(n Mod 10)
                GetInWords = GetInWords & " Hundred "
            Else
                If n > 0 Then
                    GetInWords = GetInWords & GetTens(n)
                    GetInWords = GetInWords & " Hundred "
                End If
            End If

            n = Mid(tb.Text, 7, 2)
            If n >= 20 Then
                GetInWords = GetInWords & GetTwenty(n \ 10)
                GetInWords = GetInWords & " " & GetTens(n Mod 10)
            Else
                If n > 0 Then
                    GetInWords = GetInWords & GetTens(n)
                End If
            End If
            GetInWords = GetInWords & " Only "

        End If

        ' Seven digits are cut 2-2-1-2. For example, 2500000 gives "Twenty Five Lakh ", and the
        ' zero slices after it add nothing.
        If Len(tb.Text) = 7 Then
            n = Mid(tb.Text, 1, 2)
            GetInWords = GetInWords & hdncurrency.Value & "  "
            If n >= 20 Then
                GetInWords = GetInWords & GetTwenty(n \ 10)
                GetInWords = GetInWords & " " & GetTens(n Mod 10)
                GetInWords = GetInWords & " Lakh "
            Else
                If n > 0 Then
                    GetInWords = GetInWords & GetTens(n)
                    GetInWords = GetInWords & " Lakh "
                End If
            End If

            n = Mid(tb.Text, 3, 2)
            If n >= 20 Then
                GetInWords = GetInWords & GetTwenty(n \ 10)
                GetInWords = GetInWords & " " & GetTens(n Mod 10)
                GetInWords = GetInWords & " Thousand "
            Else
                If n > 0 Then
                    GetInWords = GetInWords & GetTens(n)
                    GetInWords = GetInWords & " Thousand "
                End If
            End If

            n = Mid(tb.Text, 5, 1)
            If n >= 20 Then
                GetInWords = GetInWords & GetTwenty(n \ 10)
                GetInWords = GetInWords & " " & GetTens(n Mod 10)
                GetInWords = GetInWords & " Hundred "
            Else
                If n > 0 Then
                    GetInWords = GetInWords & GetTens(n)
                    GetInWords = GetInWords & " Hundred "
                End If
            End If

            n = Mid(tb.Text, 6, 2)
            If n >= 20 Then
                GetInWords = GetInWords & GetTwenty(n \ 10)
                GetInWords = GetInWords & " " & GetTens(n Mod 10)
            Else
                If n > 0 Then
                    GetInWords = GetInWords & GetTens(n)
                End If
            End If
            GetInWords = GetInWords & " Only "

        End If

        ' Six digits are cut 1-2-1-2: lakh, thousands, hundreds and the last two digits.
        If Len(tb.Text) = 6 Then

            n = Mid(tb.Text, 1, 1)
            GetInWords = GetInWords & hdncurrency.Value & "  "
            If n >= 20 Then
                GetInWords = GetInWords & GetTwenty(n \ 10)
                GetInWords = GetInWords & " " & GetTens(n Mod 10)
                GetInWords = GetInWords & " Lakh "
            Else
                If n > 0 Then
                    GetInWords = GetInWords & GetTens(n)
                    GetInWords = GetInWords & " Lakh "
                End If
            End If

            n = Mid(tb.Text, 2, 2)
            If n >= 20 Then
                GetInWords = GetInWords & GetTwenty(n \ 10)
                GetInWords = GetInWords & " " & GetTens(n Mod 10)
                GetInWords = GetInWords & " Thousand "
            Else
                If n > 0 Then
                    GetInWords = GetInWords & GetTens(n)
                    GetInWords = GetInWords & " Thousand "
                End If
            End If

            n = Mid(tb.Text, 4, 1)
            If n >= 20 Then
                GetInWords = GetInWords & GetTwenty(n \ 10)
                GetInWords = GetInWords & " " & GetTens(n Mod 10)
                GetInWords = GetInWords & " Hundred "
            Else
                If n > 0 Then
                    GetInWords = GetInWords & GetTens(n)
                    GetInWords = GetInWords & " Hundred "
                End If
            End If

            n = Mid(tb.Text, 5, 2)
            If n >= 20 Then
                GetInWords = GetInWords & GetTwenty(n \ 10)
                GetInWords = GetInWords & " " & GetTens(n Mod 10)
            Else
                If n > 0 Then
                    GetInWords = GetInWords & GetTens(n)
                End If
            End If

            GetInWords = GetInWords & "  Only "

        End If
        ' Five digits are cut 2-1-2. For example, 12050 gives "Twelve Thousand ", the hundreds
        ' digit 0 adds nothing, and 50 gives "Fifty ".
        If Len(tb.Text) = 5 Then
            n = Mid(tb.Text, 1, 2)
            GetInWords = GetInWords & hdncurrency.Value & "  "
            If n >= 20 Then
                GetInWords = GetInWords & GetTwenty(n \ 10)
                GetInWords = GetInWords & " " & GetTens(n Mod 10)
                GetInWords = GetInWords & " Thousand "
            Else
                If n > 0 Then
                    GetInWords = GetInWords & GetTens(n)
                    GetInWords = GetInWords & " Thousand "
                End If
            End If

            n = Mid(tb.Text, 3, 1)
            If n >= 20 Then
                GetInWords = GetInWords & GetTwenty(n \ 10)
                GetInWords = GetInWords & " " & GetTens(n Mod 10)
                GetInWords = GetInWords & " Hundred "
            Else
                If n > 0 Then
                    GetInWords = GetInWords & GetTens(n)
                    GetInWords = GetInWords & " Hundred "
                End If
            End If

            n = Mid(tb.Text, 4, 2)
            If n >= 20 Then
                GetInWords = GetInWords & GetTwenty(n \ 10)
                GetInWords = GetInWords & " " & GetTens(n Mod 10)
            Else
                If n > 0 Then
                    GetInWords = GetInWords & GetTens(n)
                End If
            End If
            GetInWords = GetInWords & "  Only "
        End If
        ' Four digits are cut 1-1-2. For example, 1005 gives "One Thousand ", the 0 adds nothing,
        ' and "05" gives "Five".
        If Len(tb.Text) = 4 Then
            n = Mid(tb.Text, 1, 1)
            GetInWords = GetInWords & hdncurrency.Value & "  "
            If n >= 20 Then
                GetInWords = GetInWords & GetTwenty(n \ 10)
                GetInWords = GetInWords & " " & GetTens(n Mod 10)
                GetInWords = GetInWords & " Thousand "
            Else
                If n > 0 Then
                    GetInWords = GetInWords & GetTens(n)
                    GetInWords = GetInWords & " Thousand "
                End If
            End If

            n = Mid(tb.Text, 2, 1)
            If n >= 20 Then
                GetInWords = GetInWords & GetTwenty(n \ 10)
                GetInWords = GetInWords & " " & GetTens(n Mod 10)
                GetInWords = GetInWords & " Hundred "
            Else
                If n > 0 Then
                    GetInWords = GetInWords & GetTens(n)
                    GetInWords = GetInWords & " Hundred "
                End If
            End If

            n = Mid(tb.Text, 3, 2)
            If n >= 20 Then
                GetInWords = GetInWords & GetTwenty(n \ 10)
                GetInWords = GetInWords & " " & GetTens(n Mod 10)
            Else
                If n > 0 Then
                    GetInWords = GetInWords & GetTens(n)
                End If
            End If
            GetInWords = GetInWords & "  Only "

        End If

        ' Three digits are cut 1-2. For example, 405 gives "Four Hundred Five".
        If Len(tb.Text) = 3 Then
            n = Mid(tb.Text, 1, 1)
            GetInWords = GetInWords & hdncurrency.Value & "  "
            If n >= 20 Then
                GetInWords = GetInWords & GetTwenty(n \ 10)
                GetInWords = GetInWords & " " & GetTens(n Mod 10)
                GetInWords = GetInWords & " Hundred "
            Else
                If n > 0 Then
                    GetInWords = GetInWords & GetTens(n)
                    GetInWords = GetInWords & " Hundred "
                End If
            End If

            n = Mid(tb.Text, 2, 2)
            If n >= 20 Then
                GetInWords = GetInWords & GetTwenty(n \ 10)
                GetInWords = GetInWords & " " & GetTens(n Mod 10)
            Else
                If n > 0 Then
                    GetInWords = GetInWords & GetTens(n)
                End If
            End If
            GetInWords = GetInWords & " Only "
        End If

        ' One or two digits are spelled as a whole. Zero yields only the currency text and "  Only
        ' ".
        If Len(tb.Text) = 2 Or Len(tb.Text) = 1 Then
            GetInWords = GetInWords & hdncurrency.Value & "  "
            n = Mid(tb.Text, 1, 2)
            If n >= 20 Then
                GetInWords = GetInWords & GetTwenty(n \ 10)
                GetInWords = GetInWords & " " & GetTens(n Mod 10)
            Else
                If n > 0 Then
                    GetInWords = GetInWords & GetTens(n)
                End If
            End If

            GetInWords = GetInWords & "  Only "
        End If

        ' An empty digit string yields an empty result, with no currency text and no "Only".
        If Len(tb.Text) = 0 Then
            GetInWords = ""
        End If
    End Function

    ''' <summary>
    ''' Returns the word for 0 to 19. Zero, and any value outside that range, give an empty string
    ''' through the initial assignment. Callers use it for whole groups below 20 and for the units
    ''' digit of larger groups.
    ''' </summary>
    Public Function GetTens(ByVal num As Integer) As String

        On Error Resume Next
        GetTens = ""
        Select Case num
            Case 0
                GetTens = ""
            Case 1
                GetTens = "One"
            Case 2
                GetTens = "Two"
            Case 3
                GetTens = "Three"
            Case 4
                GetTens = "Four"
            Case 5
                GetTens = "Five"
            Case 6
                GetTens = "Six"
            Case 7
                GetTens = "Seven"
            Case 8
                GetTens = "Eight"
            Case 9
                GetTens = "Nine"
            Case 10
                GetTens = "Ten"
            Case 11
                GetTens = "Eleven"
            Case 12
                GetTens = "Twelve"
            Case 13
                GetTens = "Thirteen"
            Case 14
                GetTens = "Fourteen"
            Case 15
                GetTens = "Fifteen"
            Case 16
                GetTens = "Sixteen"
            Case 17
                GetTens = "Seventeen"
            Case 18
                GetTens = "Eighteen"
            Case 19
                GetTens = "Nineteen"
            Case Else
        End Select
    End Function

    ''' <summary>
    ''' Returns the tens word for a tens digit. Callers pass n \ 10 of a group from 20 to 99, so
    ''' they send 2 to 9, which map to "Twenty" through "Ninety". Zero and values outside 0 to 9
    ''' give an empty string.
    ''' </summary>
    Public Function GetTwenty(ByVal num As Integer) As String
        On Error Resume Next
        GetTwenty = ""
        Select Case num
            Case 0
                GetTwenty = ""
            Case 1
                GetTwenty = "One"
            Case 2
                GetTwenty = "Twenty"
            Case 3
                GetTwenty = "Thirty"
            Case 4
                GetTwenty = "Forty"
            Case 5
                GetTwenty = "Fifty"
            Case 6
                GetTwenty = "Sixty"
            Case 7
                GetTwenty = "Seventy"
            Case 8
                GetTwenty = "Eighty"
            Case 9
                GetTwenty = "Ninety"
            Case Else
        End Select
    End Function
    ''' <summary>
    ''' Uses the same slicing as GetInWords, but adds no currency text and no "Only". GetInWords
    ''' calls it with the leading digits of numbers longer than 11 digits. Every length block ends
    ''' with " Billions And " so that the words for the last nine digits can follow. For example,
    ''' 1234 gives "One Thousand Two Hundred Thirty Four Billions And ".
    ''' </summary>
    Public Function GetSubInWords(ByVal num As Long) As String

        ' As in GetInWords, a failing statement is skipped, and the words built so far are
        ' returned.
        On Error Resume Next
        Dim tb As New TextBox

        GetSubInWords = ""
        Dim n As Long
        tb.Text = num.ToString
        ' Eleven digits are cut 2-2-2-2-1-2, in the same positions as GetInWords' 11-digit block.
        If Len(tb.Text) = 11 Then
            n = Mid(tb.Text, 1, 2)
            If n >= 20 Then
                GetSubInWords = GetSubInWords & GetTwenty(n \ 10)
                GetSubInWords = GetSubInWords & " " & GetTens(n Mod 10)
                GetSubInWords = GetSubInWords & " Billion "
            Else
                If n > 0 Then
                    GetSubInWords = GetSubInWords & GetTens(n)
                    GetSubInWords = GetSubInWords & " Billion "
                End If
            End If

            n = Mid(tb.Text, 3, 2)
            If n >= 20 Then
                GetSubInWords = GetSubInWords & GetTwenty(n \ 10)
                GetSubInWords = GetSubInWords & " " & GetTens(n Mod 10)
                GetSubInWords = GetSubInWords & " Crores "
            Else
                If n > 0 Then
                    GetSubInWords = GetSubInWords & GetTens(n)
                    GetSubInWords = GetSubInWords & " Crores "
                End If
            End If

            n = Mid(tb.Text, 5, 2)
            If n >= 20 Then
                GetSubInWords = GetSubInWords & GetTwenty(n \ 10)
                GetSubInWords = GetSubInWords & " " & GetTens(n Mod 10)
                GetSubInWords = GetSubInWords & " Lakhs "
            Else
                If n > 0 Then
                    GetSubInWords = GetSubInWords & GetTens(n)
                    GetSubInWords = GetSubInWords & " Lakhs "
                End If
            End If

            n = Mid(tb.Text, 7, 2)
            If n >= 20 Then
                GetSubInWords = GetSubInWords & GetTwenty(n \ 10)
                GetSubInWords = GetSubInWords & " " & GetTens(n Mod 10)
                GetSubInWords = GetSubInWords & " Thousand "
            Else
                If n > 0 Then
                    GetSubInWords = GetSubInWords & GetTens(n)
                    GetSubInWords = GetSubInWords & " Thousand "
                End If
            End If

            n = Mid(tb.Text, 9, 1)
            If n >= 20 Then
                GetSubInWords = GetSubInWords & GetTwenty(n \ 10)
                GetSubInWords = GetSubInWords & " " & GetTens(n Mod 10)
                GetSubInWords = GetSubInWords & " Hundred "
            Else
                If n > 0 Then
                    GetSubInWords = GetSubInWords & GetTens(n)
                    GetSubInWords = GetSubInWords & " Hundred "
                End If
            End If

            n = Mid(tb.Text, 10, 2)
            If n >= 20 Then
                GetSubInWords = GetSubInWords & GetTwenty(n \ 10)
                GetSubInWords = GetSubInWords & " " & GetTens(n Mod 10)
            Else
                If n > 0 Then
                    GetSubInWords = GetSubInWords & GetTens(n)
                End If
            End If

            ' Every length block ends with this suffix, whatever its magnitude, because GetInWords
            ' appends the currency text and the remaining nine digits after it.
            GetSubInWords = GetSubInWords & " Billions And "
        End If

        ' Ten digits are cut 1-2-2-2-1-2.
        If Len(tb.Text) = 10 Then

            n = Mid(tb.Text, 1, 1)
            If n >= 20 Then
                GetSubInWords = GetSubInWords & GetTwenty(n \ 10)
                GetSubInWords = GetSubInWords & " " & GetTens(n Mod 10)
                GetSubInWords = GetSubInWords & " Billion "
            Else
                If n > 0 Then
                    GetSubInWords = GetSubInWords & GetTens(n)
                    GetSubInWords = GetSubInWords & " Billion "
                End If
            End If

            n = Mid(tb.Text, 2, 2)
            If n >= 20 Then
                GetSubInWords = GetSubInWords & GetTwenty(n \ 10)
                GetSubInWords = GetSubInWords & " " & GetTens(n Mod 10)
                GetSubInWords = GetSubInWords & " Crores "
            Else
                If n > 0 Then
                    GetSubInWords = GetSubInWords & GetTens(n)
                    GetSubInWords = GetSubInWords & " Crores "
                End If
            End If

            n = Mid(tb.Text, 4, 2)
            If n >= 20 Then
                GetSubInWords = GetSubInWords & GetTwenty(n \ 10)
                GetSubInWords = GetSubInWords & " " & GetTens(n Mod 10)
                GetSubInWords = GetSubInWords & " Lakhs "
            Else
                If n > 0 Then
                    GetSubInWords = GetSubInWords & GetTens(n)
                    GetSubInWords = GetSubInWords & " Lakhs "
                End If
            End If

            n = Mid(tb.Text, 6, 2)
            If n >= 20 Then
                GetSubInWords = GetSubInWords & GetTwenty(n \ 10)
                GetSubInWords = GetSubInWords & " " & GetTens(n Mod 10)
                GetSubInWords = GetSubInWords & " Thousand "
            Else
                If n > 0 Then
                    GetSubInWords = GetSubInWords & GetTens(n)
                    GetSubInWords = GetSubInWords & " Thousand "
                End If
            End If
            n = Mid(tb.Text, 8, 1)
            If n >= 20 Then
                GetSubInWords = GetSubInWords & GetTwenty(n \ 10)
                GetSubInWords = GetSubInWords & " " & GetTens(n Mod 10)
                GetSubInWords = GetSubInWords & " Hundred "
            Else
                If n > 0 Then
                    GetSubInWords = GetSubInWords & GetTens(n)
                    GetSubInWords = GetSubInWords & " Hundred "
                End If
            End If

            n = Mid(tb.Text, 9, 2)
            If n >= 20 Then
                GetSubInWords = GetSubInWords & GetTwenty(n \ 10)
                GetSubInWords = GetSubInWords & " " & GetTens(n Mod 10)
            Else
                If n > 0 Then
                    GetSubInWords = GetSubInWords & GetTens(n)
                End If
            End If

            GetSubInWords = GetSubInWords & " Billions And "
        End If

        ' Nine digits are cut 2-2-2-1-2, from crores down.
        If Len(tb.Text) = 9 Then
            n = Mid(tb.Text, 1, 2)
            If n >= 20 Then
                GetSubInWords = GetSubInWords & GetTwenty(n \ 10)
                GetSubInWords = GetSubInWords & " " & GetTens(n Mod 10)
                GetSubInWords = GetSubInWords & " Crores "
            Else
                If n > 0 Then
                    GetSubInWords = GetSubInWords & GetTens(n)
                    GetSubInWords = GetSubInWords & " Crores "
                End If
            End If

            n = Mid(tb.Text, 3, 2)
            If n >= 20 Then
                GetSubInWords = GetSubInWords & GetTwenty(n \ 10)
                GetSubInWords = GetSubInWords & " " & GetTens(n Mod 10)
                GetSubInWords = GetSubInWords & " Lakhs "
            Else
                If n > 0 Then
                    GetSubInWords = GetSubInWords & GetTens(n)
                    GetSubInWords = GetSubInWords & " Lakhs "
                End If
            End If

            n = Mid(tb.Text, 5, 2)
            If n >= 20 Then
                GetSubInWords = GetSubInWords & GetTwenty(n \ 10)
                GetSubInWords = GetSubInWords & " " & GetTens(n Mod 10)
                GetSubInWords = GetSubInWords & " Thousand "
            Else
                If n > 0 Then
                    GetSubInWords = GetSubInWords & GetTens(n)
                    GetSubInWords = GetSubInWords & " Thousand "
                End If
            End If

            n = Mid(tb.Text, 7, 1)
            If n >= 20 Then
                GetSubInWords = GetSubInWords & GetTwenty(n \ 10)
                GetSubInWords = GetSubInWords & " " & GetTens(n Mod 10)
                GetSubInWords = GetSubInWords & " Hundred "
            Else
                If n > 0 Then
                    GetSubInWords = GetSubInWords & GetTens(n)
                    GetSubInWords = GetSubInWords & " Hundred "
                End If
            End If

            n = Mid(tb.Text, 8, 2)
            If n >= 20 Then
                GetSubInWords = GetSubInWords & GetTwenty(n \ 10)
                GetSubInWords = GetSubInWords & " " & GetTens(n Mod 10)
            Else
                If n > 0 Then
                    GetSubInWords = GetSubInWords & GetTens(n)
                End If
            End If

            GetSubInWords = GetSubInWords & " Billions And "
        End If

        ' Eight digits are cut 1-2-2-1-2, with the singular " Lakh " as in GetInWords.
        If Len(tb.Text) = 8 Then
            n = Mid(tb.Text, 1, 1)
            If n >= 20 Then
                GetSubInWords = GetSubInWords & GetTwenty(n \ 10)
                GetSubInWords = GetSubInWords & " " & GetTens(n Mod 10)
                GetSubInWords = GetSubInWords & " Crores "
            Else
                If n > 0 Then
                    GetSubInWords = GetSubInWords & GetTens(n)
                    GetSubInWords = GetSubInWords & " Crores "
                End If
            End If

            n = Mid(tb.Text, 2, 2)
            If n >= 20 Then
                GetSubInWords = GetSubInWords & GetTwenty(n \ 10)
                GetSubInWords = GetSubInWords & " " & GetTens(n Mod 10)
                GetSubInWords = GetSubInWords & " Lakh "
            Else
                If n > 0 Then
                    GetSubInWords = GetSubInWords & GetTens(n)
                    GetSubInWords = GetSubInWords & " Lakh "
                End If
            End If

            n = Mid(tb.Text, 4, 2)
            If n >= 20 Then
                GetSubInWords = GetSubInWords & GetTwenty(n \ 10)
                GetSubInWords = GetSubInWords & " " & GetTens(n Mod 10)
                GetSubInWords = GetSubInWords & " Thousand "
            Else
                If n > 0 Then
                    GetSubInWords = GetSubInWords & GetTens(n)
                    GetSubInWords = GetSubInWords & " Thousand "
                End If
            End If

            n = Mid(tb.Text, 6, 1)
            If n >= 20 Then
                GetSubInWords = GetSubInWords & GetTwenty(n \ 10)
                GetSubInWords = GetSubInWords & " " & GetTens(n Mod 10)
                GetSubInWords = GetSubInWords & " Hundred "
            Else
                If n > 0 Then
                    GetSubInWords = GetSubInWords & GetTens(n)
                    GetSubInWords = GetSubInWords & " Hundred "
                End If
            End If

            n = Mid(tb.Text, 7, 2)
            If n >= 20 Then
                GetSubInWords = GetSubInWords & GetTwenty(n \ 10)
                GetSubInWords = GetSubInWords & " " & GetTens(n Mod 10)
            Else
                If n > 0 Then
                    GetSubInWords = GetSubInWords & GetTens(n)
                End If
            End If

            GetSubInWords = GetSubInWords & " Billions And "
        End If
        ' Seven digits are cut 2-2-1-2. For example, 1000000 gives "Ten Lakh Billions And ".
        If Len(tb.Text) = 7 Then
            n = Mid(tb.Text, 1, 2)
            If n >= 20 Then
                GetSubInWords = GetSubInWords & GetTwenty(n \ 10)
                GetSubInWords = GetSubInWords & " " & GetTens(n Mod 10)
                GetSubInWords = GetSubInWords & " Lakh "
            Else
                If n > 0 Then
                    GetSubInWords = GetSubInWords & GetTens(n)
                    GetSubInWords = GetSubInWords & " Lakh "
                End If
            End If

            n = Mid(tb.Text, 3, 2)
            If n >= 20 Then
                GetSubInWords = GetSubInWords & GetTwenty(n \ 10)
                GetSubInWords = GetSubInWords & " " & GetTens(n Mod 10)
                GetSubInWords = GetSubInWords & " Thousand "
            Else
                If n > 0 Then
                    GetSubInWords = GetSubInWords & GetTens(n)
                    GetSubInWords = GetSubInWords & " Thousand "
                End If
            End If

            n = Mid(tb.Text, 5, 1)
            If n >= 20 Then
                GetSubInWords = GetSubInWords & GetTwenty(n \ 10)
                GetSubInWords = GetSubInWords & " " & GetTens(n Mod 10)
                GetSubInWords = GetSubInWords & " Hundred "
            Else
                If n > 0 Then
                    GetSubInWords = GetSubInWords & GetTens(n)
                    GetSubInWords = GetSubInWords & " Hundred "
                End If
            End If

            n = Mid(tb.Text, 6, 2)
            If n >= 20 Then
                GetSubInWords = GetSubInWords & GetTwenty(n \ 10)
                GetSubInWords = GetSubInWords & " " & GetTens(n Mod 10)
            Else
                If n > 0 Then
                    GetSubInWords = GetSubInWords & GetTens(n)
                End If
            End If

            GetSubInWords = GetSubInWords & " Billions And "
        End If

        ' Six digits are cut 1-2-1-2.
        If Len(tb.Text) = 6 Then
            n = Mid(tb.Text, 1, 1)
            If n >= 20 Then
                GetSubInWords = GetSubInWords & GetTwenty(n \ 10)
                GetSubInWords = GetSubInWords & " " & GetTens(n Mod 10)
                GetSubInWords = GetSubInWords & " Lakh "
            Else
                If n > 0 Then
                    GetSubInWords = GetSubInWords & GetTens(n)
                    GetSubInWords = GetSubInWords & " Lakh "
                End If
            End If

            n = Mid(tb.Text, 2, 2)
            If n >= 20 Then
                GetSubInWords = GetSubInWords & GetTwenty(n \ 10)
                GetSubInWords = GetSubInWords & " " & GetTens(n Mod 10)
                GetSubInWords = GetSubInWords & " Thousand "
            Else
                If n > 0 Then
                    GetSubInWords = GetSubInWords & GetTens(n)
                    GetSubInWords = GetSubInWords & " Thousand "
                End If
            End If

            n = Mid(tb.Text, 4, 1)
            If n >= 20 Then
                GetSubInWords = GetSubInWords & GetTwenty(n \ 10)
                GetSubInWords = GetSubInWords & " " & GetTens(n Mod 10)
                GetSubInWords = GetSubInWords & " Hundred "
            Else
                If n > 0 Then
                    GetSubInWords = GetSubInWords & GetTens(n)
                    GetSubInWords = GetSubInWords & " Hundred "
                End If
            End If

            n = Mid(tb.Text, 5, 2)
            If n >= 20 Then
                GetSubInWords = GetSubInWords & GetTwenty(n \ 10)
                GetSubInWords = GetSubInWords & " " & GetTens(n Mod 10)
            Else
                If n > 0 Then
                    GetSubInWords = GetSubInWords & GetTens(n)
                End If
            End If

            GetSubInWords = GetSubInWords & " Billions And "
        End If
        ' Five digits are cut 2-1-2.
        If Len(tb.Text) = 5 Then
            n = Mid(tb.Text, 1, 2)
            If n >= 20 Then
                GetSubInWords = GetSubInWords & GetTwenty(n \ 10)
                GetSubInWords = GetSubInWords & " " & GetTens(n Mod 10)
                GetSubInWords = GetSubInWords & " Thousand "
            Else
                If n > 0 Then
                    GetSubInWords = GetSubInWords & GetTens(n)
                    GetSubInWords = GetSubInWords & " Thousand "
                End If
            End If

            n = Mid(tb.Text, 3, 1)
            If n >= 20 Then
                GetSubInWords = GetSubInWords & GetTwenty(n \ 10)
                GetSubInWords = GetSubInWords & " " & GetTens(n Mod 10)
                GetSubInWords = GetSubInWords & " Hundred "
            Else
                If n > 0 Then
                    GetSubInWords = GetSubInWords & GetTens(n)
                    GetSubInWords = GetSubInWords & " Hundred "
                End If
            End If

            n = Mid(tb.Text, 4, 2)
            If n >= 20 Then
                GetSubInWords = GetSubInWords & GetTwenty(n \ 10)
                GetSubInWords = GetSubInWords & " " & GetTens(n Mod 10)
            Else
                If n > 0 Then
                    GetSubInWords = GetSubInWords & GetTens(n)
                End If
            End If

            GetSubInWords = GetSubInWords & " Billions And "
        End If
        ' Four digits are cut 1-1-2.
        If Len(tb.Text) = 4 Then

            n = Mid(tb.Text, 1, 1)
            If n >= 20 Then
                GetSubInWords = GetSubInWords & GetTwenty(n \ 10)
                GetSubInWords = GetSubInWords & " " & GetTens(n Mod 10)
                GetSubInWords = GetSubInWords & " Thousand "
            Else
                If n > 0 Then
                    GetSubInWords = GetSubInWords & GetTens(n)
                    GetSubInWords = GetSubInWords & " Thousand "
                End If
            End If

            n = Mid(tb.Text, 2, 1)
            If n >= 20 Then
                GetSubInWords = GetSubInWords & GetTwenty(n \ 10)
                GetSubInWords = GetSubInWords & " " & GetTens(n Mod 10)
                GetSubInWords = GetSubInWords & " Hundred "
            Else
                If n > 0 Then
                    GetSubInWords = GetSubInWords & GetTens(n)
                    GetSubInWords = GetSubInWords & " Hundred "
                End If
            End If

            n = Mid(tb.Text, 3, 2)
            If n >= 20 Then
                GetSubInWords = GetSubInWords & GetTwenty(n \ 10)
                GetSubInWords = GetSubInWords & " " & GetTens(n Mod 10)
            Else
                If n > 0 Then
                    GetSubInWords = GetSubInWords & GetTens(n)
                End If
            End If

            GetSubInWords = GetSubInWords & " Billions And "
        End If
        ' Three digits are cut 1-2. For example, 123 gives "One Hundred Twenty Three Billions And
        ' ".
        If Len(tb.Text) = 3 Then
            n = Mid(tb.Text, 1, 1)
            If n >= 20 Then
                GetSubInWords = GetSubInWords & GetTwenty(n \ 10)
                GetSubInWords = GetSubInWords & " " & GetTens(n Mod 10)
                GetSubInWords = GetSubInWords & " Hundred "
            Else
                If n > 0 Then
                    GetSubInWords = GetSubInWords & GetTens(n)
                    GetSubInWords = GetSubInWords & " Hundred "
                End If
            End If

            n = Mid(tb.Text, 2, 2)
            If n >= 20 Then
                GetSubInWords = GetSubInWords & GetTwenty(n \ 10)
                GetSubInWords = GetSubInWords & " " & GetTens(n Mod 10)
            Else
                If n > 0 Then
                    GetSubInWords = GetSubInWords & GetTens(n)
                End If
            End If

            GetSubInWords = GetSubInWords & " Billions And "
        End If

        ' One or two digits are spelled whole, then followed by the same suffix.
        If Len(tb.Text) = 2 Or Len(tb.Text) = 1 Then
            n = Mid(tb.Text, 1, 2)
            If n >= 20 Then
                GetSubInWords = GetSubInWords & GetTwenty(n \ 10)
                GetSubInWords = GetSubInWords & " " & GetTens(n Mod 10)
            Else
                If n > 0 Then
                    GetSubInWords = GetSubInWords & GetTens(n)
                End If
            End If

            GetSubInWords = GetSubInWords & " Billions And "
        End If

        ' An empty digit string yields an empty result, with no suffix.
        If Len(tb.Text) = 0 Then
            GetSubInWords = ""
        End If
    End Function

    ''' <summary>
    ''' Runs on every request, postbacks included. It sets decimalCount from the hospital settings
    ''' and then renders the receipt from the request values.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim objCriteria As Criteria
        Dim dto As HospitalDto
        Dim objHospital As New HospitalBLL

        ' For getting the Sysparamerter from Console

        objCriteria = New Criteria()
        ' Takes the first hospital record returned for a fresh Criteria. This call is outside any
        ' Try, so an empty list or a failing lookup stops page loading with an unhandled exception
        ' instead of being logged.
        dto = objHospital.Retrieve(objCriteria)(0)
        ' Must be set before PrintBill, because every FormatNumber call there reads decimalCount.
        decimalCount = Convert.ToDecimal(dto.HospitalDecimal)

        ' Request looks each key up in the query string, form, cookies and server variables, in
        ' that order. A missing key arrives as Nothing.
        PrintBill(Request("rpcslno"), Request("custname"), Request("billno"), Request("counter"))
    End Sub
End Class
