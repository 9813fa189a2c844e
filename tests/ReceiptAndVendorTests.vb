' The sale's receipt and the vendor's details (data: data/03-receipt-vendor.sql, data/14-vendor-without-mobile.sql,
' data/24-mixed-cases.sql).
Public Class ReceiptAndVendorTests
    <Fact>
    Public Sub VendorPageShowsNameAddressProvinceAndPhones()
        Dim page As New Browser
        ' The address parts and the province appear in that order as one run of text.
        page.Open("DetailVendor.aspx?VendorID=300")
        Assert.Contains("Lotus Oils Co.", page.Text)
        Assert.Contains("12 Sukhumvit Rd Soi 4 Khlong Toei 10110 Bangkok", page.Text)
        Assert.Contains("02-555-0101", page.Text)
        Assert.Contains("081-555-0101", page.Text)
    End Sub

    <Fact>
    Public Sub VendorWithoutMobileShowsTheRest()
        Dim page As New Browser
        ' A vendor with no mobile number must render without an alert.
        page.Open("DetailVendor.aspx?VendorID=1400")
        Assert.DoesNotContain("alert(", page.Html)
        Assert.Contains("Bare Linen", page.Text)
        Assert.Contains("02-555-1400", page.Text)
        ' A vendor with no province is found all the same (data/24-mixed-cases.sql).
        page.Open("DetailVendor.aspx?VendorID=2400")
        Assert.DoesNotContain("alert(", page.Html)
        Assert.Contains("Teak Supplies", page.Text)
        Assert.Contains("9 Soi Ari", page.Text)
    End Sub

    <Fact>
    Public Sub UnknownVendorIsAnsweredWithAnAlert()
        Dim page As New Browser
        page.Open("DetailVendor.aspx?VendorID=399")
        ' Vendor 399 does not exist and gets the not-found alert.
        Assert.Contains("alert('Data No Found!')", page.Html)
    End Sub

    <Fact>
    Public Sub ReceiptShowsItemsTotalPaymentsAndDiscount()
        Dim page As New Browser
        page.Open("Transaction.aspx?TransactionID=300&ComputerID=1")
        Assert.Contains("RC032026/0017", page.Text)
        Assert.Contains("Thai Massage 60 min 1 1,100.00", page.Text)
        Assert.Contains("Aroma Oil 2 300.00", page.Text)
        Assert.Contains("Total 3 1,400.00", page.Text)
        Assert.Contains("Payment By Cash 400.00", page.Text)
        Assert.Contains("Payment By Credit Card 1,000.00", page.Text)
        Assert.Contains("MemberDiscount 100.00", page.Text)
    End Sub
End Class
