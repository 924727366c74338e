' Stand-in for the maker's payment library: its result, delegate and code types, written from their callers.

Namespace EvtetecPayment
    Public Class Response
        Public Property ResultCode As String
        Public Property Record As List(Of String)
    End Class

    ''' <summary>The answer to one request: its XML text and the fields read from it.</summary>
    Public Class GlobalObject
        Public Property Xml As String
        Public Property Response As Response
        Public Shared Property WithEvtetecPaymentService As Boolean
        Public Shared Property UsbComPortNo As String
    End Class

    ''' <summary>Where transaction steps go; stepProperty is called once per step.</summary>
    Public Class MyDelegates
        Public Property IpAddres As String
        Public Property Port As Integer
        Public Property stepProperty As Func(Of Integer, Boolean, Object)
    End Class

    Public Module PaymentLibrary
        ''' <summary>The library's own instance; the main window fills it in.</summary>
        Public myDelegatesNew As New MyDelegates
    End Module

    Public Enum ErrorCode
        Succeeded = 0
        CoreParseError = 20022
        CoreGeneralError = 20023
    End Enum

    Public Class EMV_Output
        Public Property Pan As String
        Public Property PanEntryMode As String
        Public Property AddendumSettl As String
    End Class
End Namespace
