Namespace Classes
    ''' <summary>
    ''' The items of the main window's lists: a value and the text shown for it.
    ''' </summary>
    Public Class cTransactionType
        Public ReadOnly Property TransactionType As CEnums.TransactionTypes
        Private ReadOnly _text As String
        Public Sub New(value As CEnums.TransactionTypes, text As String)
            TransactionType = value
            _text = text
        End Sub
        Public Overrides Function ToString() As String
            Return _text
        End Function
    End Class

    Public Class CCreditTerm
        Public ReadOnly Property CreditTerm As CEnums.EnuCreditTerms
        Private ReadOnly _text As String
        Public Sub New(value As CEnums.EnuCreditTerms, text As String)
            CreditTerm = value
            _text = text
        End Sub
        Public Overrides Function ToString() As String
            Return _text
        End Function
    End Class

    Public Class CCurrencyCode
        Public ReadOnly Property CurrencyCode As CEnums.EnuCurrencyCode
        Private ReadOnly _text As String
        Public Sub New(value As CEnums.EnuCurrencyCode, text As String)
            CurrencyCode = value
            _text = text
        End Sub
        Public Overrides Function ToString() As String
            Return _text
        End Function
    End Class

    Public Class cJCode
        Public ReadOnly Property JCode As CEnums.EnuJCodes
        Private ReadOnly _text As String
        Public Sub New(value As CEnums.EnuJCodes, text As String)
            JCode = value
            _text = text
        End Sub
        Public Overrides Function ToString() As String
            Return _text
        End Function
    End Class

    Public Class CDeviceType
        Public ReadOnly Property DeviceType As CEnums.EnuDeviceType
        Public ReadOnly Property Description As String
        Public Sub New(value As CEnums.EnuDeviceType, text As String)
            DeviceType = value
            Description = text
        End Sub
        Public Overrides Function ToString() As String
            Return Description
        End Function
    End Class

    Public Class CSerialPortSpeed
        Public ReadOnly Property Speed As CEnums.EnuSerialPortSpeed
        Private ReadOnly _text As String
        Public Sub New(value As CEnums.EnuSerialPortSpeed, text As String)
            Speed = value
            _text = text
        End Sub
        ''' <summary>
        ''' The speed code the PCL library takes: the enum's value.
        ''' </summary>
        Public Function NumericCode() As Short
            Return CShort(Speed)
        End Function
        Public Overrides Function ToString() As String
            Return _text
        End Function
    End Class

    ''' <summary>
    ''' A COM port of the port list. A port counts as an Ingenico device when its description
    ''' names one of the known device families.
    ''' </summary>
    Public Class cSerialPort
        Public Property COMPortNumber As Integer
        Public Property COMPortString As String
        Public Property Description As String = ""
        Public Property IsUnknownDevice As Boolean

        Public ReadOnly Property IsIngenicoDevice As Boolean
            Get
                Dim upper As String = Description.ToUpper()
                Return {"INGENICO", "SAGEM", "IPP", "IST", "TELIUM"}.Any(Function(name) upper.Contains(name))
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return Description
        End Function
    End Class
End Namespace
