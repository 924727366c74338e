Namespace Classes.Commands

    ''' <summary>
    ''' Fetches the total file. Its request is that of the Jenr file; the command number comes
    ''' from the function being run.
    ''' </summary>
    Public Class CommandFetchTotalFilePcl
        Inherits CommandFetchJenrFilePcl
    End Class

End Namespace
