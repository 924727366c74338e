Imports Microsoft.Win32

Namespace Classes.RegistryClasses
    ''' <summary>
    ''' The general options, kept in HKEY_CURRENT_USER\Software\SmartRetailTester, one value per member.
    ''' </summary>
    Public Class CGeneralOptions
        ''' <summary>
        ''' Registry key under HKEY_CURRENT_USER that LoadAllOptionsFromRegistry opens and
        ''' SaveAllOptionsInRegistry creates. Both methods use the same value names, so renaming a
        ''' name on one side only breaks the round trip.
        ''' </summary>
        Private Const KeyPath As String = "Software\SmartRetailTester"

        Public Property SmartSignature As Boolean
        Public Property IsTcpEnabled As Boolean
        Public Property AutoBuildUserDataField As Boolean
        Public Property BlockIdleSwipe As Boolean
        Public Property ForceSerialPortNumber As Boolean
        ''' <summary>
        ''' Initializers act as defaults: loading keeps a member's current value when its registry
        ''' value is missing, and keeps every member when the key itself is missing.
        ''' </summary>
        Public Property POSIPAddress As String = "127.0.0.1"
        Public Property SoftwareUpdateFolder As String = ""
        Public Property ShvaTime As String = ""
        Public Property TranFileName As String = ""
        Public Property IdleSwipeListener As String = ""
        Public Property EvtetecPaymentServiceName As String = ""
        ''' <summary>
        ''' 24321 stays in effect until a numeric TCPPortNumber value is found in the registry.
        ''' </summary>
        Public Property TCPPortNumber As Integer = 24321
        Public Property SerialPortNumber As Integer
        ''' <summary>
        ''' Stored as the enum's integer value, so renumbering CEnums.EnuInterface changes what an
        ''' already saved value means.
        ''' </summary>
        Public Property InterfaceType As CEnums.EnuInterface = CEnums.EnuInterface.USB

        ''' <summary>
        ''' Reads every member from the registry; a missing value keeps the member's current value.
        ''' </summary>
        Public Sub LoadAllOptionsFromRegistry()
            Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(KeyPath)
                ' With no key (nothing saved yet), every member keeps its current value.
                If key Is Nothing Then Return
                SmartSignature = ReadBool(key, "SmartSignature", SmartSignature)
                IsTcpEnabled = ReadBool(key, "IsTcpEnabled", IsTcpEnabled)
                AutoBuildUserDataField = ReadBool(key, "AutoBuildUserDataField", AutoBuildUserDataField)
                BlockIdleSwipe = ReadBool(key, "BlockIdleSwipe", BlockIdleSwipe)
                ForceSerialPortNumber = ReadBool(key, "ForceSerialPortNumber", ForceSerialPortNumber)
                POSIPAddress = ReadString(key, "POSIPAddress", POSIPAddress)
                SoftwareUpdateFolder = ReadString(key, "SoftwareUpdateFolder", SoftwareUpdateFolder)
                ShvaTime = ReadString(key, "ShvaTime", ShvaTime)
                TranFileName = ReadString(key, "TranFileName", TranFileName)
                IdleSwipeListener = ReadString(key, "IdleSwipeListener", IdleSwipeListener)
                EvtetecPaymentServiceName = ReadString(key, "EvtetecPaymentServiceName", EvtetecPaymentServiceName)
                TCPPortNumber = ReadInt(key, "TCPPortNumber", TCPPortNumber)
                SerialPortNumber = ReadInt(key, "SerialPortNumber", SerialPortNumber)
                ' The current value is passed as an integer and the result is cast back to the
                ' enum.
                InterfaceType = CType(ReadInt(key, "InterfaceType", CInt(InterfaceType)), CEnums.EnuInterface)
            End Using
        End Sub

        ''' <summary>
        ''' Writes every member to the registry: strings as strings, the rest as DWORDs.
        ''' </summary>
        Public Sub SaveAllOptionsInRegistry()
            ' CreateSubKey opens the key, or creates it when absent, so the first save also works.
            Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(KeyPath)
                ' Booleans are written as DWORD 1 or 0, which ReadBool turns back into True or
                ' False.
                key.SetValue("SmartSignature", If(SmartSignature, 1, 0), RegistryValueKind.DWord)
                key.SetValue("IsTcpEnabled", If(IsTcpEnabled, 1, 0), RegistryValueKind.DWord)
                key.SetValue("AutoBuildUserDataField", If(AutoBuildUserDataField, 1, 0), RegistryValueKind.DWord)
                key.SetValue("BlockIdleSwipe", If(BlockIdleSwipe, 1, 0), RegistryValueKind.DWord)
                key.SetValue("ForceSerialPortNumber", If(ForceSerialPortNumber, 1, 0), RegistryValueKind.DWord)
                ' A member set to Nothing is saved as an empty string instead of a null value.
                key.SetValue("POSIPAddress", If(POSIPAddress, ""), RegistryValueKind.String)
                key.SetValue("SoftwareUpdateFolder", If(SoftwareUpdateFolder, ""), RegistryValueKind.String)
                key.SetValue("ShvaTime", If(ShvaTime, ""), RegistryValueKind.String)
                key.SetValue("TranFileName", If(TranFileName, ""), RegistryValueKind.String)
                key.SetValue("IdleSwipeListener", If(IdleSwipeListener, ""), RegistryValueKind.String)
                key.SetValue("EvtetecPaymentServiceName", If(EvtetecPaymentServiceName, ""), RegistryValueKind.String)
                key.SetValue("TCPPortNumber", TCPPortNumber, RegistryValueKind.DWord)
                key.SetValue("SerialPortNumber", SerialPortNumber, RegistryValueKind.DWord)
                key.SetValue("InterfaceType", CInt(InterfaceType), RegistryValueKind.DWord)
            End Using
        End Sub

        ''' <summary>
        ''' Any stored value kind is turned into text with ToString; only a missing value gives the
        ''' default.
        ''' </summary>
        Private Shared Function ReadString(key As RegistryKey, name As String, defaultValue As String) As String
            Dim v As Object = key.GetValue(name)
            Return If(v Is Nothing, defaultValue, v.ToString())
        End Function

        ''' <summary>
        ''' A missing or non-numeric value gives the default: a string "abc" returns defaultValue,
        ''' while a string "24321" or a DWORD 24321 returns 24321.
        ''' </summary>
        Private Shared Function ReadInt(key As RegistryKey, name As String, defaultValue As Integer) As Integer
            Dim v As Object = key.GetValue(name)
            If v Is Nothing OrElse Not IsNumeric(v) Then Return defaultValue
            Return CInt(v)
        End Function

        Private Shared Function ReadBool(key As RegistryKey, name As String, defaultValue As Boolean) As Boolean
            ' The default goes in as 1 or 0, so a missing value returns it unchanged; any stored
            ' nonzero number, such as 2, reads as True.
            Return ReadInt(key, name, If(defaultValue, 1, 0)) <> 0
        End Function
    End Class
End Namespace
