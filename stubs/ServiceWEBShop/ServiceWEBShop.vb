' Stand-in for the web shop SOAP service that ServiceWEBShopClient (src/ServiceWEBShop/Reference.vb)
' calls: the five operations of IServiceWEBShop over BasicHttpBinding, with users, bull categories and
' bulls read from the tab-separated files beside the program, and the orders kept in memory.

<ServiceContract([Namespace]:=Service.ContractNamespace, Name:="IServiceWEBShop")>
Public Interface IServiceWEBShop
    <OperationContract()> Function GetServerDateTime() As String
    <OperationContract()> Function Authenticate(ByVal userName As String, ByVal password As String, ByRef token As String) As Boolean
    <OperationContract()> Function GetBullItemCollectionByBullCategoryAndDescription(ByVal token As String, ByVal bullCategory As Integer, ByVal description As String) As BullItemCollection
    <OperationContract()> Function GetBullCategoryCollection(ByVal token As String) As BullCategoryCollection
    <OperationContract()> Function CreateOrder(ByVal token As String, ByVal webshopOrder As WebShopOrder) As String
End Interface

<DataContract([Namespace]:=Service.ContractNamespace)>
Public Class WebShopOrder
    <DataMember()> Public Property Comment As String
    <DataMember()> Public Property Email As String
    <DataMember()> Public Property FarmName As String
    <DataMember()> Public Property Name As String
    <DataMember()> Public Property OrderRows As OrderRowCollection
    <DataMember()> Public Property seNummer As Integer
End Class

<DataContract([Namespace]:=Service.ContractNamespace)>
Public Class OrderRow
    <DataMember()> Public Property AntalDoser As Integer
    <DataMember()> Public Property ArticleNumber As String
    <DataMember()> Public Property BullCentral As String
    <DataMember()> Public Property BullCode As String
    <DataMember()> Public Property Description As String
    <DataMember()> Public Property VesselPosition As String
End Class

<DataContract([Namespace]:=Service.ContractNamespace)>
Public Class BullCategory
    <DataMember()> Public Property Id As Integer
    <DataMember()> Public Property Description As String
End Class

<DataContract([Namespace]:=Service.ContractNamespace)>
Public Class BullItem
    <DataMember()> Public Property ArticleNumber As String
    <DataMember()> Public Property BullCode As String
    <DataMember()> Public Property BullCentral As String
    <DataMember()> Public Property Description As String
End Class

<CollectionDataContract([Namespace]:=Service.ContractNamespace)>
Public Class OrderRowCollection
    Inherits List(Of OrderRow)
End Class

<CollectionDataContract([Namespace]:=Service.ContractNamespace)>
Public Class BullCategoryCollection
    Inherits List(Of BullCategory)
End Class

<CollectionDataContract([Namespace]:=Service.ContractNamespace)>
Public Class BullItemCollection
    Inherits List(Of BullItem)
End Class

' Mono's dispatcher passes a thrown FaultException's reason to the client only with exception details on.
<ServiceBehavior(InstanceContextMode:=InstanceContextMode.Single, IncludeExceptionDetailInFaults:=True)>
Public Class Service
    Implements IServiceWEBShop

    Public Const ContractNamespace As String = "http://service.webshop.example"

    Public ReadOnly Orders As New List(Of WebShopOrder)
    Private ReadOnly users As New Dictionary(Of String, String)
    Private ReadOnly categories As New BullCategoryCollection
    Private ReadOnly bulls As New List(Of KeyValuePair(Of Integer, BullItem))
    Private ReadOnly tokens As New HashSet(Of String)

    Public Shared Sub Main(ByVal args As String())
        Dim uri As String = If(args.Length > 0, args(0), "http://localhost:8733/ServiceWEBShop")
        Open(uri)
        Console.WriteLine("Web shop stand-in listening at " & uri)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ''' <summary>Opens the service at the URI; the host's SingletonInstance is the Service.</summary>
    Public Shared Function Open(ByVal uri As String) As ServiceHost
        Dim host As New ServiceHost(New Service(), New Uri(uri))
        host.AddServiceEndpoint(GetType(IServiceWEBShop), New BasicHttpBinding(), "")
        host.Open()
        Return host
    End Function

    Private Sub New()
        For Each fields In ReadData("users.txt")
            users(fields(0)) = fields(1)
        Next
        For Each fields In ReadData("categories.txt")
            categories.Add(New BullCategory With {.Id = CInt(fields(0)), .Description = fields(1)})
        Next
        For Each fields In ReadData("bulls.txt")
            Dim bull As New BullItem With {.ArticleNumber = fields(1), .BullCode = fields(2), .BullCentral = fields(3), .Description = fields(4)}
            bulls.Add(New KeyValuePair(Of Integer, BullItem)(CInt(fields(0)), bull))
        Next
    End Sub

    Private Shared Function ReadData(ByVal fileName As String) As IEnumerable(Of String())
        Dim path As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, fileName)
        Return File.ReadAllLines(path).Where(Function(line) line <> "").Select(Function(line) line.Split(ControlChars.Tab))
    End Function

    Private Sub CheckToken(ByVal token As String)
        If token Is Nothing OrElse Not tokens.Contains(token) Then Throw New FaultException("Unknown token.")
    End Sub

    Public Function GetServerDateTime() As String Implements IServiceWEBShop.GetServerDateTime
        Return DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
    End Function

    Public Function Authenticate(ByVal userName As String, ByVal password As String, ByRef token As String) As Boolean Implements IServiceWEBShop.Authenticate
        Dim known As String = Nothing
        If userName Is Nothing OrElse Not users.TryGetValue(userName, known) OrElse known <> password Then
            token = Nothing
            Return False
        End If
        token = Guid.NewGuid().ToString()
        tokens.Add(token)
        Return True
    End Function

    Public Function GetBullItemCollectionByBullCategoryAndDescription(ByVal token As String, ByVal bullCategory As Integer, ByVal description As String) As BullItemCollection Implements IServiceWEBShop.GetBullItemCollectionByBullCategoryAndDescription
        CheckToken(token)
        Dim found As New BullItemCollection
        For Each pair In bulls
            If pair.Key = bullCategory AndAlso (String.IsNullOrEmpty(description) OrElse pair.Value.Description.IndexOf(description, StringComparison.OrdinalIgnoreCase) >= 0) Then found.Add(pair.Value)
        Next
        Return found
    End Function

    Public Function GetBullCategoryCollection(ByVal token As String) As BullCategoryCollection Implements IServiceWEBShop.GetBullCategoryCollection
        CheckToken(token)
        Return categories
    End Function

    Public Function CreateOrder(ByVal token As String, ByVal webshopOrder As WebShopOrder) As String Implements IServiceWEBShop.CreateOrder
        CheckToken(token)
        Dim rows As OrderRowCollection = If(webshopOrder.OrderRows, New OrderRowCollection)
        Orders.Add(webshopOrder)
        Dim number As Integer = Orders.Count
        Console.WriteLine("Order {0}: SE {1}, {2}, {3}, {4}, comment: {5}", number, webshopOrder.seNummer, webshopOrder.Name, webshopOrder.FarmName, webshopOrder.Email, webshopOrder.Comment)
        For Each row In rows
            Console.WriteLine("  {0} {1} {2} {3}, vessel {4}: {5} doses", row.ArticleNumber, row.BullCode, row.BullCentral, row.Description, row.VesselPosition, row.AntalDoser)
        Next
        Return String.Format("Order {0} received for SE {1}: {2} rows, {3} doses.", number, webshopOrder.seNummer, rows.Count, rows.Sum(Function(row) row.AntalDoser))
    End Function
End Class
