' Calls each member of IProxyServiceWEBShop once: Example.exe serviceURI userName password
Module Example
    ''' <summary>
    ''' Takes the service URI, user name and password from args(0) to args(2), in that order.
    ''' </summary>
    Sub Main(ByVal args As String())
        Dim shop As ProxyServiceWEBShop.IProxyServiceWEBShop = New ProxyServiceWEBShop.ProxyServiceWEBShop()
        shop.SetServiceURI(args(0))
        Console.WriteLine("Server time: " & shop.GetServerDateTime())

        Dim token As String = Nothing
        ' Authenticate fills token ByRef and returns False on a bad sign-in, which leaves token
        ' Nothing and prints it as empty text.
        Console.WriteLine("Signed in: " & shop.Authenticate(args(1), args(2), token) & ", token " & token)

        Dim categories As String = shop.GetStringFormattedBullCategoryCollection(token)
        Console.WriteLine("Categories:" & vbCrLf & categories)

        ' Categories come as CRLF-separated "Id TAB Description" lines, so the text before the
        ' first tab is the first category's id, for example "1".
        Dim firstCategory As Integer = CInt(categories.Split(ControlChars.Tab)(0))
        Dim bulls As String = shop.GetStringFormattedBullItemCollectionByBullCategoryAndDescription(token, firstCategory, "")
        Console.WriteLine("Bulls of category " & firstCategory & ":" & vbCrLf & bulls)

        ' An order row is a bull line (article, code, central, description) followed by a vessel
        ' position and a dose count, here "A3" and 10 doses.
        Dim orderRow As String = bulls.Split(New String() {vbCrLf}, StringSplitOptions.None)(0) & vbTab & "A3" & vbTab & "10"
        Dim confirmation As String = Nothing
        Dim ordered As Boolean = shop.CreateOrder(token, "123456", "Karin Lund", "Lunds gård", "karin@example.com", "Leverans vecka 3", orderRow, confirmation)
        Console.WriteLine("Order placed: " & ordered & ", " & confirmation)
    End Sub
End Module
