Namespace Classes
    ''' <summary>
    ''' An item of the main window's lists: a value and the text shown for it.
    ''' </summary>
    Public MustInherit Class CListItem
        ''' <summary>
        ''' The text is fixed at construction and is what ToString returns, so a list box holding
        ''' these items shows it in place of the enum value.
        ''' </summary>
        Private ReadOnly _text As String
        Protected Sub New(text As String)
            _text = text
        End Sub
        Public Overrides Function ToString() As String
            Return _text
        End Function
    End Class

    ''' <summary>
    ''' The list shows the text, and the selected item's TransactionType supplies the value.
    ''' </summary>
    Public Class cTransactionType
        Inherits CListItem
        Public ReadOnly Property TransactionType As CEnums.TransactionTypes
        Public Sub New(value As CEnums.TransactionTypes, text As String)
            MyBase.New(text)
            TransactionType = value
        End Sub
    End Class

    Public Class CCreditTerm
        Inherits CListItem
        Public ReadOnly Property CreditTerm As CEnums.EnuCreditTerms
        Public Sub New(value As CEnums.EnuCreditTerms, text As String)
            MyBase.New(text)
            CreditTerm = value
        End Sub
    End Class

    Public Class CCurrencyCode
        Inherits CListItem
        Public ReadOnly Property CurrencyCode As CEnums.EnuCurrencyCode
        Public Sub New(value As CEnums.EnuCurrencyCode, text As String)
            MyBase.New(text)
            CurrencyCode = value
        End Sub
    End Class

    Public Class cJCode
        Inherits CListItem
        Public ReadOnly Property JCode As CEnums.EnuJCodes
        Public Sub New(value As CEnums.EnuJCodes, text As String)
            MyBase.New(text)
            JCode = value
        End Sub
    End Class

    Public Class CDeviceType
        Inherits CListItem
        Public ReadOnly Property DeviceType As CEnums.EnuDeviceType
        Public ReadOnly Property Description As String
        Public Sub New(value As CEnums.EnuDeviceType, text As String)
            MyBase.New(text)
            DeviceType = value
            ' Description keeps the same text that ToString returns.
            Description = text
        End Sub
    End Class

    Public Class CSerialPortSpeed
        Inherits CListItem
        Public ReadOnly Property Speed As CEnums.EnuSerialPortSpeed
        Public Sub New(value As CEnums.EnuSerialPortSpeed, text As String)
            MyBase.New(text)
            Speed = value
        End Sub
        ''' <summary>
        ''' The speed code the PCL library takes: the enum's value.
        ''' </summary>
        Public Function NumericCode() As Short
            ' The enum starts at 0, so SerialSpeed38400 gives 2.
            Return CShort(Speed)
        End Function
    End Class

    ''' <summary>
    ''' A COM port of the port list. A port counts as an Ingenico device when its description
    ''' names one of the known device families.
    ''' </summary>
    Public Class cSerialPort
        Public Property COMPortNumber As Integer
        Public Property COMPortString As String
        ''' <summary>
        ''' Defaults to "" because IsIngenicoDevice calls ToUpper on it; it must not be set to
        ''' Nothing.
        ''' </summary>
        Public Property Description As String = ""
        Public Property IsUnknownDevice As Boolean

        Public ReadOnly Property IsIngenicoDevice As Boolean
            Get
                Dim upper As String = Description.ToUpper()
                ' The names may occur anywhere in the text, in any case, so a description such as
                ' "Sagem Telium (COM3)" counts.
                Return {"INGENICO", "SAGEM", "IPP", "IST", "TELIUM"}.Any(Function(name) upper.Contains(name))
            End Get
        End Property

        Public Overrides Function ToString() As String
            ' The port list shows the description, not the port number.
            Return Description
        End Function
    End Class
End Namespace
