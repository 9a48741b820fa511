Option Strict On
Option Explicit On 

''' <summary>
''' This type is separate from ServiceWEBShop.WebShopOrder. Unqualified use inside
''' ProxyServiceWEBShop resolves to this one.
''' </summary>
Friend Class WebShopOrder

End Class


Public Interface IProxyServiceWEBShop
    Sub SetServiceURI(ByVal serviceURI As String)
    Function GetServerDateTime() As String
    Function Authenticate(ByVal userName As String, ByVal password As String, ByRef token As String) As Boolean
    Function GetStringFormattedBullItemCollectionByBullCategoryAndDescription(ByVal token As String, ByVal bullCategory As Integer, ByVal [description] As String) As String
    Function GetStringFormattedBullCategoryCollection(ByVal token As String) As String
    ''' <summary>
    ''' Unlike the contract, this reports success as a Boolean and returns the text through
    ''' confirmationMessage.
    ''' </summary>
    Function CreateOrder(ByVal token As String, ByVal seNummer As String, ByVal name As String, ByVal farmName As String, ByVal email As String, ByVal comment As String, ByVal stringFormattedOrderRows As String, ByRef confirmationMessage As String) As Boolean
End Interface
