Namespace Classes.Commands

    ''' <summary>
    ''' Transmits the pin pad's transactions to Shva, with the request of the Jenr file.
    ''' </summary>
    Public Class CommandTransmitTransactionPcl
        Inherits CommandFetchJenrFilePcl
    End Class

End Namespace
