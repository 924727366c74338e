Namespace Interfaces
    ''' <summary>
    ''' A function that the main window runs against the pin pad.
    ''' </summary>
    Public Interface ICommand
        Function IsSupported() As Boolean
        Function Execute(ByRef deal As EvtetecPayment.RequestTreatment) As Integer
        Function ExecuteXml(xml As String) As Integer
        Function GetXml() As String
    End Interface
End Namespace
