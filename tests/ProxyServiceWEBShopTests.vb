Imports Xunit

''' <summary>Opens the stand-in web shop service in the test run, on a loopback port of its own.</summary>
Public Class StandInService
    Implements IDisposable

    Public Const URI As String = "http://localhost:8734/ServiceWEBShop"
    ''' <summary>
    ''' The host opens when xUnit builds this fixture, once for the whole test class through
    ''' IClassFixture, and Dispose closes it after the class's last test.
    ''' </summary>
    Public ReadOnly Host As System.ServiceModel.ServiceHost = ServiceWEBShop.Service.Open(URI)

    Public ReadOnly Property Orders As List(Of ServiceWEBShop.WebShopOrder)
        Get
            ' Open wraps one Service object in the host, so SingletonInstance is the same object
            ' whose Orders list CreateOrder appends to, and the tests can read what the server
            ' received.
            Return DirectCast(Host.SingletonInstance, ServiceWEBShop.Service).Orders
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        Host.Close()
    End Sub
End Class

Public Class ProxyServiceWEBShopTests
    Implements IClassFixture(Of StandInService)

    Private ReadOnly service As StandInService
    ''' <summary>
    ''' xUnit makes a new test class instance for each test, so every test gets its own proxy but
    ''' shares the one host.
    ''' </summary>
    Private ReadOnly shop As New ProxyServiceWEBShop.ProxyServiceWEBShop()

    Public Sub New(ByVal service As StandInService)
        Me.service = service
        shop.SetServiceURI(StandInService.URI)
    End Sub

    Private Function SignIn() As String
        Dim token As String = Nothing
        ' The "anna" user must be in users.txt in the test output folder, and each call gets a new
        ' token.
        Assert.True(shop.Authenticate("anna", "mjolk2026", token))
        Return token
    End Function

    <Fact>
    Public Sub GetServerDateTimeGivesTheServersTime()
        Dim serverTime As DateTime = DateTime.Parse(shop.GetServerDateTime())
        ' The server formats local time to the second and runs on the same machine, so a
        ' one-minute window on either side absorbs the delay of the call.
        Assert.InRange(serverTime, DateTime.Now.AddMinutes(-1), DateTime.Now.AddMinutes(1))
    End Sub

    <Fact>
    Public Sub AuthenticateGivesATokenOnlyForTheRightPassword()
        Assert.False(String.IsNullOrEmpty(SignIn()))
        Dim token As String = Nothing
        Assert.False(shop.Authenticate("anna", "wrong", token))
        ' A failed sign-in returns no token, so the proxy must pass the server's Nothing through.
        Assert.Null(token)
    End Sub

    <Fact>
    Public Sub CategoriesComeAsIdAndDescriptionLines()
        ' The expected text has categories in file order, "Id TAB Description", joined by CRLF
        ' with no trailing line break.
        Assert.Equal("1" & vbTab & "SRB - Svensk röd och vit boskap" & vbCrLf & "2" & vbTab & "Holstein" & vbCrLf & "3" & vbTab & "Jersey",
                     shop.GetStringFormattedBullCategoryCollection(SignIn()))
        ' CheckToken's FaultException is expected to reach the caller for this call, while
        ' CreateOrder turns it into a False result and a message.
        Assert.ThrowsAny(Of System.ServiceModel.FaultException)(Function() shop.GetStringFormattedBullCategoryCollection("not-a-token"))
    End Sub

    <Fact>
    Public Sub BullSearchFiltersByCategoryAndDescription()
        Dim token As String = SignIn()
        Assert.Equal("10231" & vbTab & "SRB1042" & vbTab & "Nordtjur" & vbTab & "Rönnbäck Astor, hornfri" & vbCrLf &
                     "10244" & vbTab & "SRB1077" & vbTab & "Nordtjur" & vbTab & "Björkö Bror",
                     shop.GetStringFormattedBullItemCollectionByBullCategoryAndDescription(token, 1, ""))
        ' "HORNFRI" matches "hornfri" because the server compares without case, and only bulls of
        ' category 2 are searched.
        Assert.Equal("20310" & vbTab & "HOL2210" & vbTab & "Nordtjur" & vbTab & "Hagalund Dante, hornfri",
                     shop.GetStringFormattedBullItemCollectionByBullCategoryAndDescription(token, 2, "HORNFRI"))
    End Sub

    <Fact>
    Public Sub CreateOrderSendsEveryFieldAndRow()
        Dim token As String = SignIn()
        Dim bull As String = shop.GetStringFormattedBullItemCollectionByBullCategoryAndDescription(token, 3, "")
        ' Row one is the category 3 bull plus "B2" and 15 doses, then an empty line, then row two
        ' with "C1" and 5 doses. The server must see exactly 2 rows and 15 + 5 = 20 doses, so the
        ' empty line and the trailing CRLF must add no rows.
        Dim rows As String = bull & vbTab & "B2" & vbTab & "15" & vbCrLf & vbCrLf & "10244" & vbTab & "SRB1077" & vbTab & "Nordtjur" & vbTab & "Björkö Bror" & vbTab & "C1" & vbTab & "5" & vbCrLf
        Dim confirmation As String = Nothing

        Assert.True(shop.CreateOrder(token, "654321", "Karin Lund", "Lunds gård", "karin@example.com", "Vecka 3", rows, confirmation))

        ' Orders is shared by every test in this class and order numbers equal Orders.Count after
        ' the add, so this test reads the last order and the current count rather than fixed
        ' values.
        Dim order As ServiceWEBShop.WebShopOrder = service.Orders.Last()
        Assert.Equal("Order " & service.Orders.Count & " received for SE 654321: 2 rows, 20 doses.", confirmation)
        Assert.Equal({"Karin Lund", "Lunds gård", "karin@example.com", "Vecka 3"}, {order.Name, order.FarmName, order.Email, order.Comment})
        Dim row As ServiceWEBShop.OrderRow = order.OrderRows(0)
        Assert.Equal({"30102", "JER0310", "Nordtjur", "Östergård Fabian", "B2"}, {row.ArticleNumber, row.BullCode, row.BullCentral, row.Description, row.VesselPosition})
        Assert.Equal(15, row.AntalDoser)
        Assert.Equal("C1", order.OrderRows(1).VesselPosition)
    End Sub

    <Fact>
    Public Sub CreateOrderFailsWithAMessage()
        Dim count As Integer = service.Orders.Count
        Dim message As String = Nothing
        ' The SE number "SE-12" is not a whole number, while the server's seNummer is an Integer,
        ' so this order must fail with some message.
        Assert.False(shop.CreateOrder(SignIn(), "SE-12", "Karin Lund", "Lunds gård", "karin@example.com", "", "", message))
        Assert.False(String.IsNullOrEmpty(message))
        message = Nothing
        Assert.False(shop.CreateOrder("not-a-token", "654321", "Karin Lund", "Lunds gård", "karin@example.com", "", "", message))
        ' The message is the FaultException reason from CheckToken, which reaches the client
        ' because IncludeExceptionDetailInFaults is set.
        Assert.Equal("Unknown token.", message)
        ' An unchanged count shows that neither failed call stored an order.
        Assert.Equal(count, service.Orders.Count)
    End Sub
End Class
