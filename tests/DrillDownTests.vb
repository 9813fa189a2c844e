' Receipts, card-sale items, bill detail, card histories, pay and bank details
' (data: data/04-drilldown.sql; rows equal in every shown column: data/13-equal-rows.sql; history order:
' data/20-card-history-order.sql).
Public Class DrillDownTests
    ''' <summary>
    ''' Each call starts a new Browser, so no form state or cookies from an earlier request carry
    ''' into the page being checked.
    ''' </summary>
    Private Shared Function Show(url As String) As Browser
        Dim page As New Browser
        page.Open(url)
        Return page
    End Function

    <Fact>
    Public Sub ReceiptShowsItemsTotalPaymentsAndOtherDiscount()
        Dim page = Show("Transaction2.aspx?TransactionID=400&ComputerID=1")
        Assert.Contains("RC042026/0400", page.Text)
        Assert.Contains("Hot Stone 90 min 1 1,620.00 Foot Scrub 2 400.00 Total 2,020.00", page.Text)
        Assert.Contains("Paid by Cash 1,000.00", page.Text)
        Assert.Contains("Paid by Credit Card 970.00", page.Text)
        Assert.Contains("Discount 50.00", page.Text)
    End Sub

    <Fact>
    Public Sub ReceiptWithoutOtherDiscountHasNoDiscountRow()
        Dim page = Show("Transaction2.aspx?TransactionID=401&ComputerID=1")
        Assert.Contains("Facial 1 900.00 Total 900.00 Paid by Credit Card 900.00", page.Text)
        ' The check covers the whole page text, so the word "Discount" may not appear anywhere on
        ' the page, not only in a row of its own.
        Assert.DoesNotContain("Discount", page.Text)
    End Sub

    <Fact>
    Public Sub ReceiptWithoutPaymentsAlerts()
        Dim page = Show("Transaction2.aspx?TransactionID=499&ComputerID=1")
        ' Transaction 499 has no payment rows. The page is expected to put the empty-table error
        ' message into a script alert in its HTML rather than show an error page.
        Assert.Contains("alert('There is no row at position 0.')", page.Html)
    End Sub

    <Fact>
    Public Sub SmartCardSaleShowsItemsDateDiscountAndTotal()
        Dim page = Show("orderdetail.aspx?TransactionID=402&ComputerID=1")
        Assert.Contains("Receipt no : RC042026/0402", page.Text)
        Assert.Contains("Date : 05 Apr 2026", page.Text)
        ' 1,500.00 + 200.00 - 100.00 = 1,600.00. The discount is printed as an item line with
        ' quantity 0 and a negative amount.
        Assert.Contains("Body Wrap 1 1,500.00 Foot Scrub 1 200.00 Discount 0 -100.00 Total 1,600.00", page.Text)
    End Sub

    <Fact>
    Public Sub PrepaidSaleShowsItemsDateDiscountAndTotal()
        Dim page = Show("OrderDetail11.aspx?TransactionID=403&ComputerID=1")
        Assert.Contains("Receipt no : RC042026/0403", page.Text)
        Assert.Contains("Date : 07 Apr 2026", page.Text)
        ' 1,800.00 - 80.00 = 1,720.00, in the same layout as the smart-card sale, with the
        ' discount as a quantity-0 line.
        Assert.Contains("Facial 2 1,800.00 Discount 0 -80.00 Total 1,720.00", page.Text)
    End Sub

    <Fact>
    Public Sub BillShowsRegularPriceDiscountNettAndSummary()
        ' This is the same transaction 400 as the first receipt test, shown as a bill with regular
        ' price, discount and net on each line.
        Dim page = Show("Detail.aspx?TransactionID=400&ComputerID=1")
        Assert.Contains("Shop : Spa Silom Receipt no : RC042026/0400", page.Text)
        ' Regular 1,800.00 less the 180.00 discount gives 1,620.00 net, the same line amount that
        ' the receipt shows.
        Assert.Contains("Hot Stone 90 min 1 1,800.00 180.00 1,620.00", page.Text)
        Assert.Contains("Foot Scrub 2 200.00 0.00 400.00", page.Text)
        ' Summary: quantity 1 + 2 = 3.00, regular 1,800 + 200 = 2,000.00 and discount 180.00. The
        ' net 2,020.00 equals the receipt total.
        Assert.Contains("Summary 3.00 2,000.00 180.00 2,020.00", page.Text)
    End Sub

    <Fact>
    Public Sub UnknownBillAlerts()
        Dim page = Show("Detail.aspx?TransactionID=499&ComputerID=1")
        Assert.Contains("alert('Data No Found!')", page.Html)
    End Sub

    <Fact>
    Public Sub SmartCardHistoryShowsHolderExpiryRunningTotalAndCount()
        ' CardID selects the history rows and MemberID selects the holder name printed above them.
        Dim page = Show("CardDetail.aspx?CardID=400&MemberID=400")
        Assert.Contains("Name Mali Wong Card no 400 Expiry date 01 Apr 2027 2 records found", page.Text)
        Assert.Contains("Top-up 01 Apr 2026 Nok Sri 5,000.00 5,000.00", page.Text)
        ' Sale 402's 1,600.00 total appears as a bracketed deduction, and the running balance goes
        ' from 5,000.00 to 3,400.00.
        Assert.Contains("RC042026/0402 05 Apr 2026 Pim Dao (1,600.00) 3,400.00", page.Text)
        ' The date on the closing row is matched only by its shape because its value is not fixed.
        ' Its amount must equal the last running balance.
        Assert.Matches("Total \d\d \w{3} \d{4} 3,400.00", page.Text)
    End Sub

    <Fact>
    Public Sub NonMemberSmartCardHistory()
        ' MemberID "xxx" matches no member. The page must still render, show "Non Member" as the
        ' name and leave the staff column empty, with no alert.
        Dim page = Show("CardDetail.aspx?CardID=401&MemberID=xxx")
        Assert.DoesNotContain("alert(", page.Html)
        Assert.Contains("Name Non Member Card no 401", page.Text)
        Assert.Contains("Top-up 02 Apr 2026 1,000.00 1,000.00", page.Text)
        Assert.Contains("RC042026/0404 06 Apr 2026 (200.00) 800.00", page.Text)
    End Sub

    <Fact>
    Public Sub PrepaidCardHistoryClosesWithCurrentBalance()
        Dim page = Show("CardDetail2.aspx?CardID=400&MemberID=401")
        Assert.Contains("Name Somchai Jai", page.Text)
        ' Two records are one top-up and one sale: 3,000.00 - 1,720.00 = 1,280.00. The sale amount
        ' is transaction 403's total.
        Assert.Contains("Card no P-0400 Expiry date 30 Jun 2027 2 records found", page.Text)
        Assert.Contains("Top-up 02 Apr 2026 Pim Dao 3,000.00 3,000.00", page.Text)
        Assert.Contains("RC042026/0403 07 Apr 2026 Pim Dao (1,720.00) 1,280.00", page.Text)
        Assert.Matches("Total \d\d \w{3} \d{4} 1,280.00", page.Text)
    End Sub

    <Fact>
    Public Sub NonMemberPrepaidCardHistory()
        Dim page = Show("CardDetail2.aspx?CardID=401&MemberID=xxx")
        Assert.DoesNotContain("alert(", page.Html)
        Assert.Contains("Name Non Member", page.Text)
        ' After a 900.00 sale the balance is 100.00, so this card's earlier top-ups add up to
        ' 1,000.00.
        Assert.Contains("RC042026/0405 09 Apr 2026 (900.00) 100.00", page.Text)
    End Sub

    <Fact>
    Public Sub UnknownPrepaidCardAlerts()
        ' Card 499 gets the not-found alert even though member 401 exists.
        Dim page = Show("CardDetail2.aspx?CardID=499&MemberID=401")
        Assert.Contains("alert('Data No Found!')", page.Html)
    End Sub

    <Fact>
    Public Sub PayDetailListsOneShopsPaymentsOfOneTypeWithReceiptLinks()
        ' Pay type 3 is labelled "Smart Card" on this page. Both smart-card receipts of shop 400
        ' are listed by date.
        Dim page = Show("PayDetail.aspx?ProductLevelID=400&PayTypeID=3")
        Assert.Contains("Shop Spa Silom Payment Smart Card", page.Text)
        Assert.Contains("05 Apr 2026 RC042026/0402 1,600.00", page.Text)
        Assert.Contains("06 Apr 2026 RC042026/0404 200.00", page.Text)
        ' 1,600.00 + 200.00 = 1,800.00.
        Assert.Contains("Total 1,800.00", page.Text)
        ' Each receipt number links to Transaction.aspx with its transaction and computer ids. The
        ' raw HTML is expected to hold a literal ampersand.
        Assert.Contains("href=""Transaction.aspx?TransactionID=402&ComputerID=1""", page.Html)
    End Sub

    <Fact>
    Public Sub BankDetailWithoutDatesListsCardPaymentsAndTotal()
        ' With no dates posted, every payment with this card type and bank is listed.
        Dim page = Show("reportBankDetail.aspx?CreditCardType=Visa%20Gold&BankName=Lotus%20Bank")
        Assert.Contains("Card type : Visa Gold Bank : Lotus Bank", page.Text)
        ' 970.00 is transaction 400's card payment. Adding 1,250.00 gives 2,220.00.
        Assert.Contains("RC042026/0400 970.00 RC042026/0406 1,250.00 Total 2,220.00", page.Text)
    End Sub

    <Fact>
    Public Sub ReceiptsKeepEqualLinesAndEqualPayments()
        ' The two order lines are equal in every column shown, and both must appear. A page that
        ' dropped duplicate rows would print only one line and a 750.00 total.
        Dim lines = "Hot Oil 60 min 1 750.00 Hot Oil 60 min 1 750.00 Total"
        ' Transaction.aspx prints the quantity 2 on the total row and labels payments "Payment
        ' By". Transaction2.aspx does neither and uses "Paid by", so the two expected strings
        ' differ there.
        Assert.Contains(lines & " 2 1,500.00 Payment By Credit Card 750.00 Payment By Credit Card 750.00",
                        Show("Transaction.aspx?TransactionID=1300&ComputerID=1").Text)
        Assert.Contains(lines & " 1,500.00 Paid by Credit Card 750.00 Paid by Credit Card 750.00",
                        Show("Transaction2.aspx?TransactionID=1300&ComputerID=1").Text)
    End Sub

    <Fact>
    Public Sub CardSalesKeepEqualLines()
        ' 225 + 225 = 450 and 375 + 375 = 750. The discount line is printed even when it is 0.00.
        Assert.Contains("Hot Oil 60 min 1 225.00 Hot Oil 60 min 1 225.00 Discount 0 0.00 Total 450.00",
                        Show("orderdetail.aspx?TransactionID=1301&ComputerID=1").Text)
        Assert.Contains("Hot Oil 60 min 1 375.00 Hot Oil 60 min 1 375.00 Discount 0 0.00 Total 750.00",
                        Show("OrderDetail11.aspx?TransactionID=1302&ComputerID=1").Text)
    End Sub

    <Fact>
    Public Sub BillDetailKeepsEqualLines()
        Dim page = Show("Detail.aspx?TransactionID=1300&ComputerID=1")
        ' Both equal lines stay, so the summary shows quantity 2.00 and net 1,500.00.
        Assert.Contains("Hot Oil 60 min 1 750.00 0.00 750.00 Hot Oil 60 min 1 750.00 0.00 750.00 Summary 2.00 1,500.00 0.00 1,500.00", page.Text)
    End Sub

    <Fact>
    Public Sub CardHistoriesKeepEqualTopUps()
        Dim page = Show("CardDetail.aspx?CardID=1300&MemberID=xxx")
        ' Three records are two equal top-ups and one sale. The running balance is 300, then 600,
        ' then 600 - 450 = 150.
        Assert.Contains("3 records found", page.Text)
        Assert.Contains("Top-up 01 Jun 2026 300.00 300.00 Top-up 01 Jun 2026 300.00 600.00 RC062026/1301 03 Jun 2026 (450.00) 150.00", page.Text)
        Assert.Matches("Total \d\d \w{3} \d{4} 150.00", page.Text)
        page = Show("CardDetail2.aspx?CardID=1300&MemberID=xxx")
        Assert.Contains("3 records found", page.Text)
        ' The prepaid page keeps equal top-ups the same way: 400, then 800, then 800 - 750 = 50.
        Assert.Contains("Top-up 01 Jun 2026 400.00 400.00 Top-up 01 Jun 2026 400.00 800.00 RC062026/1302 04 Jun 2026 (750.00) 50.00", page.Text)
    End Sub

    <Fact>
    Public Sub CardHistoriesListEveryRowInDateOrder()
        ' Both history pages are read against the same card 2000 and 2001 data, so they must give
        ' the same order and totals.
        For Each kind In {"CardDetail", "CardDetail2"}
            Dim page = Show(kind & ".aspx?CardID=2000&MemberID=2000")
            Assert.Contains("5 records found", page.Text)
            ' Rows run in date order, two equal top-ups on the same day are both kept, and a
            ' negative top-up lowers the balance: 1,000 + 200 + 200 - 300 + 500 = 1,600.
            Assert.Contains("Top-up 28 Feb 2026 Dao Fah 1,000.00 1,000.00 Top-up 10 Mar 2026 Kaew Ta 200.00 1,200.00 " &
                            "Top-up 10 Mar 2026 Kaew Ta 200.00 1,400.00 Top-up 12 Mar 2026 Kaew Ta -300.00 1,100.00 " &
                            "Top-up 15 Mar 2026 Dao Fah 500.00 1,600.00", page.Text)
            Assert.Matches("Total \d\d \w{3} \d{4} 1,600.00", page.Text)
            page = Show(kind & ".aspx?CardID=2001&MemberID=xxx")
            ' For the non-member card, 400 - 100 = 300.
            Assert.Contains("Top-up 28 Feb 2026 400.00 400.00 Top-up 05 Mar 2026 -100.00 300.00", page.Text)
        Next
    End Sub

    <Fact>
    Public Sub BankDetailKeepsEqualPayments()
        Dim page = Show("reportBankDetail.aspx?CreditCardType=Twin%20Card&BankName=Twin%20Bank")
        ' Two equal payments on the same receipt are both listed and both added into the total.
        Assert.Contains("RC062026/1300 750.00 RC062026/1300 750.00 Total 1,500.00", page.Text)
    End Sub

    <Fact>
    Public Sub UnknownBankAlerts()
        Dim page = Show("reportBankDetail.aspx?CreditCardType=Visa%20Gold&BankName=No%20Bank")
        ' A bank with no payments for the card type gets the not-found alert.
        Assert.Contains("alert('Data No Found!')", page.Html)
    End Sub
End Class
