Imports SmartRetailTester.Interfaces

Namespace Classes
    ''' <summary>
    ''' The fields of one function run, collected from the main window.
    ''' </summary>
    Public Class CFunctionInput
        Public Property ApiFunctionCode As CEnums.Functions
        ''' <summary>
        ''' CApiFunction calls Execute or ExecuteXml on this; if it is left Nothing, the
        ''' NullReferenceException is caught there, logged and reported as CoreGeneralError.
        ''' </summary>
        Public Property Command As ICommand
        ''' <summary>
        ''' When set, the commands log the request XML and return 0 without sending anything.
        ''' </summary>
        Public Property IsBuildXmlOnly As Boolean

        Public Property MustTranSteps As Boolean
        Public Property EnableTranSteps As Boolean
        Public Property WithEvtetecPaymentService As Boolean
        Public Property SkipDoubleTranCheck As Boolean
        Public Property PinpadLock As Boolean
        Public Property BlockAutoSwitchBatchDelete As Boolean
        Public Property SwitchSend As Boolean
        Public Property GetToken As Boolean
        Public Property UseEvtetecPerformCommandFunction As Boolean
        Public Property AutoBuildUserDataField As Boolean
        Public Property BlockIdleSwipe As Boolean
        Public Property SmartSwipe As Boolean
        Public Property BlockDoubleTrans As Boolean
        Public Property AccessControl As Boolean
        Public Property EnableFullPAN As Boolean
        Public Property AllowCardInsideBefore As Boolean
        Public Property AllowCardInsideAfter As Boolean
        Public Property CardInside As Boolean
        Public Property CheckShva As Boolean
        Public Property CheckSwitch As Boolean
        Public Property CheckEvtetecHost As Boolean
        Public Property CheckTms As Boolean
        Public Property CheckCertServer As Boolean
        Public Property CheckReportServer As Boolean

        Public Property Amount As Integer
        Public Property StarsAmount As Integer
        Public Property TermNo As Integer
        Public Property FileNo As Integer
        Public Property CurrentRecord As Integer
        Public Property RecordsPerRequest As Integer
        Public Property FirstPayment As Integer
        Public Property NotFirstPayment As Integer
        ''' <summary>
        ''' CommandPaymentSyncPcl sends FirstPayment, NotFirstPayment, NoPayments and IndexPayment
        ''' only when this is above 0; with 0 or less, all four go as empty strings.
        ''' </summary>
        Public Property NoPayments As Integer
        ''' <summary>
        ''' Copied into the payment request.
        ''' </summary>
        Public Property TimeoutInSeconds As Integer
        Public Property CashbackAmount As Integer
        Public Property SignatureTimeout As Integer
        Public Property OrdinalRecord As Integer
        Public Property Id As Integer
        Public Property BlockNumber As Integer
        Public Property BlockSize As Integer

        Public Property AuthorizationNumber As String
        Public Property AuthorizationCodeManpik As String
        Public Property Zdata As String
        Public Property TranStepsAddress As String
        Public Property FileName As String
        Public Property DepositDate As String
        ''' <summary>
        ''' Filled by BuildUserDataField only when it is empty; CommandTransactionQuery sends it
        ''' unchanged as the key of the query.
        ''' </summary>
        Public Property XField As String
        Public Property Pan As String
        Public Property ContinueJ2 As String
        Public Property ImageFullFilePath As String
        Public Property OtherFullFilePath As String
        Public Property BatchNumber As String
        Public Property Asmachta As String
        Public Property ShvaTime As String
        Public Property PingAddress As String
        Public Property CardNumber As String
        Public Property TransactionId As String
        Public Property IdleSwipeAddress As String
        Public Property Track2 As String
        Public Property IpayAmount As String
        Public Property IpayCode As String
        Public Property IpayPercent As String
        Public Property IpayNumber As String
        Public Property AddendumSettl As String

        Public Property J As CEnums.EnuJCodes
        Public Property CurrencyCode As CEnums.EnuCurrencyCode
        Public Property CreditTerm As CEnums.EnuCreditTerms
        Public Property TransactionType As CEnums.TransactionTypes
        Public Property IndexPayment As CEnums.IndexPayment
        Public Property PanEntryModeEntryMode As CEnums.Enu_PanEntryMode_EntryMode
        ''' <summary>
        ''' Cancel makes the payment command copy its Original* fields from Globals.LastTrans.
        ''' </summary>
        Public Property Mti As CEnums.Mti
        Public Property ShvaTimerType As CEnums.ShvaTimerType
        Public Property SubCommand As CEnums.SubCommand
        Public Property SignatureType As CEnums.EnuSignatureType

        ''' <summary>
        ''' With AutoBuildUserDataField set and no XField, builds it as the main window does on
        ''' load: terminal id, terminal number and a time stamp. Returns 0.
        ''' </summary>
        Public Function BuildUserDataField() As Integer
            ' The field is the configured terminal id (empty when none is configured), then TermNo
            ' padded to three digits, then twelve digits of the current local time; TermNo 5 gives
            ' "005", 1234 keeps all four digits, and -5 gives "-005". A call on a non-empty
            ' XField, or with AutoBuildUserDataField off, changes nothing.
            If AutoBuildUserDataField AndAlso String.IsNullOrEmpty(XField) Then
                XField = UtilsLib.UtilsL.ConfigIniValue(UtilsLib.UtilsL.ConfigIniType.TerminalId, "") & TermNo.ToString("000") & Now.ToString("yyMMddHHmmss")
            End If
            ' Every path returns 0, so callers cannot tell from the result whether XField was
            ' built.
            Return 0
        End Function
    End Class
End Namespace
