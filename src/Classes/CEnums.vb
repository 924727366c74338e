Imports System.ComponentModel

Namespace Classes
    ''' <summary>
    ''' The enumerations of the program. A Functions value is the PCL command number it sends.
    ''' </summary>
    Public Class CEnums

        ''' <summary>
        ''' Values run from 0 to 14 without gaps, and GlobalFunction.GetDescription turns a member
        ''' into its Description text, so FetchJenrFile shows as "Fetch Jenr File"; a new member
        ''' without the attribute shows as its bare name.
        ''' </summary>
        Public Enum Functions
            <Description("None")> None = 0
            <Description("Performing Transaction")> PerformingTransaction = 1
            <Description("Communication Test")> CommunicationTest = 2
            <Description("Generic Command")> GenericCommand = 3
            <Description("Transaction Query")> TransactionQuery = 4
            <Description("Swipe")> Swipe = 5
            <Description("Fetch Jenr File")> FetchJenrFile = 6
            <Description("Fetch Total File")> FetchTotalFile = 7
            <Description("Transmit Transactions To Shva")> TransmitTransactionsToShva = 8
            <Description("Fetch Tran File")> FetchTranFile = 9
            <Description("Fetch Data File")> FetchDataFile = 10
            <Description("Retrieve File")> RetrieveFile = 11
            <Description("Fetch Statis File")> FetchStatisFile = 12
            <Description("PinPad Configuration")> PinPadConfiguration = 13
            <Description("Deposit Report")> DepositReport = 14
        End Enum

        Public Enum EnuInterface
            USB = 0
            HTTP = 1
            TCP = 2
            WS = 3
            SSocket = 4
            ''' <summary>
            ''' InterfaceWS and WS share the value 3, so a stored 3 cannot tell the two apart, and
            ''' which name ToString gives for it is not fixed.
            ''' </summary>
            InterfaceWS = WS
        End Enum

        ''' <summary>
        ''' PinPad is 0 and the other modes are 50 to 52, so the values 1 to 49 name no member.
        ''' </summary>
        Public Enum Enu_PanEntryMode_EntryMode
            PinPad = 0
            Phone = 50
            Signature = 51
            Manual = 52
        End Enum

        ''' <summary>
        ''' No values are given, so members are numbered 0 to 7 in the order written; inserting or
        ''' moving one renumbers all those after it.
        ''' </summary>
        Public Enum Enum_RetrieveFile_ServiceId
            AshEmvLog_CashWithdrawal
            AshEmvLG0_DebitCharge
            EPA_LOG
            EPA_LG0
            CPA_LOG
            CPA_LG0
            SMART_RET_LOG
            SMART_RET_LG0
        End Enum

        ''' <summary>
        ''' The values are sparse; any other Integer, such as 4, can still be stored in the property
        ''' but has no name, and GetDescription then returns the number as text.
        ''' </summary>
        Public Enum TransactionTypes
            Debit = 1
            Discharge = 2
            ForcedDebit = 3
            Cashback = 6
            Cash = 7
            Balance = 30
            Credit = 53
            Charge = 55
            Info = 99
        End Enum

        Public Enum EnuCreditTerms
            CreditTermRegular = 1
            CreditTermIsracredit = 2
            CreditTermImmediate = 3
            CreditTermCredit = 6
            CreditTermInstallments = 8
        End Enum

        ''' <summary>
        ''' The values are the ISO 4217 numeric currency codes, and GetDescription gives "NIS",
        ''' "Dollar" or "Euro".
        ''' </summary>
        Public Enum EnuCurrencyCode
            <Description("NIS")> CurrencyCodeNIS = 376
            <Description("Dollar")> CurrencyCodeDollar = 840
            <Description("Euro")> CurrencyCodeEuro = 978
        End Enum

        Public Enum EnuJCodes
            J1 = 1
            J2 = 2
            J3 = 3
            J4 = 4
            J5 = 5
            J6 = 6
            J7 = 7
            J8 = 8
            J49 = 49
        End Enum

        ''' <summary>
        ''' Numbered 0 to 3 in the order written.
        ''' </summary>
        Public Enum EnuDeviceType
            DeviceTypeiPP
            DeviceTypeiCT
            DeviceTypeiSC
            DeviceTypeiWL
        End Enum

        ''' <summary>
        ''' These values are 0 to 4 and not baud rates: CSerialPortSpeed.NumericCode returns 4 for
        ''' SerialSpeed115200, not 115200.
        ''' </summary>
        Public Enum EnuSerialPortSpeed
            SerialSpeed9600
            SerialSpeed19200
            SerialSpeed38400
            SerialSpeed57600
            SerialSpeed115200
        End Enum

        ''' <summary>
        ''' CommandPaymentSyncPcl treats only Cancel (400) as a cancel, so an OriginalCancel (420)
        ''' request carries empty Original* fields just as a Regular one does.
        ''' </summary>
        Public Enum Mti
            <Description("Regular")> Regular = 100
            <Description("Cancel")> Cancel = 400
            <Description("Cancel J5")> OriginalCancel = 420
        End Enum

        ''' <summary>
        ''' The only member has the value 0, so it is also the value of an unset SignatureType
        ''' property.
        ''' </summary>
        Public Enum EnuSignatureType
            SignatureTypeVector
        End Enum

        Public Enum ShvaTimerType
            Daily = 0
            Interval = 1
        End Enum

        Public Enum IndexPayment
            NoIndex = 0
            ConsumerPriceIndex = 1
        End Enum

        ''' <summary>
        ''' The value is the index in cboSubCommand plus one.
        ''' </summary>
        Public Enum SubCommand
            ''' <summary>
            ''' Numbering starts at 1, so an unset SubCommand property holds 0, which names no
            ''' member.
            ''' </summary>
            Reset = 1
            PingAddress = 2
            PrintLastReceipt = 3
            ClearBatch = 4
        End Enum

    End Class
End Namespace
