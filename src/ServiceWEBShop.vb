' Wraps the web shop service behind a text-only interface. Bull categories and bulls come back as
' lines joined with CRLF, each with its fields separated by tabs, and orders go in using the same
' text form, which CreateOrder parses into typed rows. SetServiceURI must run before any service
' call, because CallService builds every client from the stored URI over a basic HTTP binding.
' Exceptions from the service pass through to callers, except in CreateOrder, which turns any
' failure into False plus the exception message.
Option Strict On
Option Explicit On 

Friend Class WebShopOrder

End Class


''' <summary>
''' Callers see only strings and booleans, so they never touch the service's own types.
''' </summary>
Public Interface IProxyServiceWEBShop
    Sub SetServiceURI(ByVal serviceURI As String)
    Function GetServerDateTime() As String
    Function Authenticate(ByVal userName As String, ByVal password As String, ByRef token As String) As Boolean
    Function GetStringFormattedBullItemCollectionByBullCategoryAndDescription(ByVal token As String, ByVal bullCategory As Integer, ByVal [description] As String) As String
    Function GetStringFormattedBullCategoryCollection(ByVal token As String) As String
    Function CreateOrder(ByVal token As String, ByVal seNummer As String, ByVal name As String, ByVal farmName As String, ByVal email As String, ByVal comment As String, ByVal stringFormattedOrderRows As String, ByRef confirmationMessage As String) As Boolean
End Interface

Public Class ProxyServiceWEBShop
    Implements IProxyServiceWEBShop

    ''' <summary>
    ''' Stays Nothing until SetServiceURI runs, and CallService reads it each time it builds a
    ''' client.
    ''' </summary>
    Private serviceURI As String

    Public Sub SetServiceURI(ByVal serviceURI As String) Implements IProxyServiceWEBShop.SetServiceURI
        Me.serviceURI = serviceURI
    End Sub

    ''' <summary>
    ''' Runs one call on a new client for the service URI; the client is closed after it, or aborted
    ''' when the call fails.
    ''' </summary>
    Private Function CallService(Of T)(ByVal operation As Func(Of ServiceWEBShop.ServiceWEBShopClient, T)) As T
        ' Each call gets its own client, so no channel state is shared between calls or callers.
        Dim client As New ServiceWEBShop.ServiceWEBShopClient(New System.ServiceModel.BasicHttpBinding(), New System.ServiceModel.EndpointAddress(serviceURI))
        Try
            Dim result As T = operation(client)
            ' Close sits inside the Try, so if closing throws, the Catch still aborts the client
            ' and rethrows, and the result is discarded.
            client.Close()
            Return result
        Catch
            ' Abort tears the channel down without the graceful close that a faulted channel
            ' cannot complete, then the original exception is rethrown.
            client.Abort()
            Throw
        End Try
    End Function

    Public Function GetServerDateTime() As String Implements IProxyServiceWEBShop.GetServerDateTime
        Return CallService(Function(client) client.GetServerDateTime())
    End Function

    Public Function Authenticate(ByVal userName As String, ByVal password As String, ByRef token As String) As Boolean Implements IProxyServiceWEBShop.Authenticate
        ' A VB lambda cannot use a ByRef parameter, so the token is copied into a local, passed by
        ' reference to the client, and copied back afterwards.
        Dim newToken As String = token
        Dim result As Boolean = CallService(Function(client) client.Authenticate(userName, password, newToken))
        token = newToken
        Return result
    End Function

    ''' <summary>One line a bull: ArticleNumber, BullCode, BullCentral and Description, separated by tabs.</summary>
    Public Function GetStringFormattedBullItemCollectionByBullCategoryAndDescription(ByVal token As String, ByVal bullCategory As Integer, ByVal [description] As String) As String Implements IProxyServiceWEBShop.GetStringFormattedBullItemCollectionByBullCategoryAndDescription
        Dim bulls As ServiceWEBShop.BullItemCollection = CallService(Function(client) client.GetBullItemCollectionByBullCategoryAndDescription(token, bullCategory, [description]))
        ' For example, ArticleNumber "A1", BullCode "B7", BullCentral "C" and Description "Red"
        ' give the line "A1<tab>B7<tab>C<tab>Red". An empty collection gives an empty string.
        Return String.Join(vbCrLf, bulls.Select(Function(bull) String.Join(vbTab, bull.ArticleNumber, bull.BullCode, bull.BullCentral, bull.Description)))
    End Function

    ''' <summary>One line a category: Id and Description, separated by a tab.</summary>
    Public Function GetStringFormattedBullCategoryCollection(ByVal token As String) As String Implements IProxyServiceWEBShop.GetStringFormattedBullCategoryCollection
        Dim categories As ServiceWEBShop.BullCategoryCollection = CallService(Function(client) client.GetBullCategoryCollection(token))
        ' The & operator turns the Integer Id into text, so Id 3 with "Young" becomes
        ' "3<tab>Young".
        Return String.Join(vbCrLf, categories.Select(Function(category) category.Id & vbTab & category.Description))
    End Function

    ''' <summary>
    ''' stringFormattedOrderRows holds one line a row: a bull's line followed by VesselPosition and
    ''' AntalDoser, separated by tabs; empty lines are skipped.
    ''' </summary>
    Public Function CreateOrder(ByVal token As String, ByVal seNummer As String, ByVal name As String, ByVal farmName As String, ByVal email As String, ByVal comment As String, ByVal stringFormattedOrderRows As String, ByRef confirmationMessage As String) As Boolean Implements IProxyServiceWEBShop.CreateOrder
        Try
            ' If seNummer is not an integer, Integer.Parse throws. The Catch below reports that as
            ' False before anything is sent.
            Dim order As New ServiceWEBShop.WebShopOrder With {.seNummer = Integer.Parse(seNummer), .Name = name, .FarmName = farmName, .Email = email, .Comment = comment, .OrderRows = New ServiceWEBShop.OrderRowCollection()}
            ' RemoveEmptyEntries drops blank lines, so a trailing CRLF or a doubled line break
            ' adds no row.
            For Each line As String In stringFormattedOrderRows.Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim fields As String() = line.Split(ControlChars.Tab)
                ' A line needs at least six tab fields. Fewer throws an index error, and any extra
                ' fields are ignored. For example, "A1<tab>B7<tab>C<tab>Red<tab>P4<tab>2" becomes
                ' a row with VesselPosition "P4" and AntalDoser 2.
                order.OrderRows.Add(New ServiceWEBShop.OrderRow With {.ArticleNumber = fields(0), .BullCode = fields(1), .BullCentral = fields(2), .Description = fields(3), .VesselPosition = fields(4), .AntalDoser = Integer.Parse(fields(5))})
            Next
            ' Reached only after every row has parsed, so one bad line means no order is sent. On
            ' success, the service's reply string becomes the confirmation message.
            confirmationMessage = CallService(Function(client) client.CreateOrder(token, order))
            Return True
        Catch ex As Exception
            ' Parse errors and service errors alike come back through the ByRef message, not as an
            ' exception.
            confirmationMessage = ex.Message
            Return False
        End Try
    End Function
End Class
