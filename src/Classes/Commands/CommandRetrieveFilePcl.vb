' Retrieves a file from the terminal one block at a time and logs each block's data, decoding it
' from Base64 when the reply says so. Execute fills the Request with the file chosen in the form,
' a fixed block size and the next block number, sends it, and hands the reply to ParseResponseXml
' and then XmlParse. Two per-instance counters track block numbers: Execute advances one after
' each successful send, and ParseResponseXml advances the other when more blocks follow.
' BuildRequestXml writes the same kind of request from the function input, and ExecuteXml sends
' raw XML through the instance's own _deal.
Imports System.Text
Imports System.Xml
Imports EvtetecPayment
Imports SmartRetailTester.Classes.Commands
Imports SmartRetailTester.Classes.XML
Imports SmartRetailTester.Interfaces

Namespace Classes.Commands
    Public Class CommandRetrieveFilePcl
        Inherits CXmlCommand
        Implements ICommand

        Private _deal As New RequestTreatment
        Private _input As New Request
        Private _globalObj As New GlobalObject
        Private pFunctionInput As CFunctionInput
        ''' <summary>
        ''' Both block counters start at 1 and live as long as the command object, so a new instance
        ''' starts again from block 1.
        ''' </summary>
        Private _inputBlockNumberExecute = 1
        Private _inputBlockNumberParseResponseXml = 1

        ''' <summary>
        ''' Command constructor
        ''' </summary>
        Public Sub New()
            Globals.CommandInit(_deal, _input)
        End Sub

        ''' <summary>
        ''' Returns the request that was sent for PCL, in XML format
        ''' </summary>
        Public Function GetXml() As String Implements ICommand.GetXml
            Dim xmlStr As String = _input.GetXml()
            Globals.Opener.txtRequestXML.Text = xmlStr
            Return xmlStr
        End Function

        'EDC-Y availability
        Public Function IsSupported() As Boolean Implements ICommand.IsSupported
            Return True
        End Function

        Public Function Execute(ByRef deal As RequestTreatment) As Integer Implements ICommand.Execute
            Globals.CommandInit(deal, _input)

            ' Take the download information / response from the UI.
            pFunctionInput = Globals.FunctionInput

            ' Set Transaction
            _input.RequestId = Now.ToString("yyyyMMddHHmmss")
            _input.TerminalId = UtilsLib.UtilsL.ConfigIniValue(UtilsLib.UtilsL.ConfigIniType.TerminalId, "")
            _input.TermNo = pFunctionInput.TermNo

            ' The file name is the Value of the combo box's selected item. This line runs before
            ' the Try, so an exception here, for example with no selection, leaves Execute before
            ' anything is logged.
            _input.FileName = Globals.Opener.comboBox_RetrieveFileName_ServiceId.SelectedItem.Value
            ' The block size is always 1024 on this path, whatever the function input holds.
            _input.BlockSize = 1024
            ' The first Execute asks for block 1 and the second for block 2. The counter advances
            ' only once the block was sent, not in build-only mode or when the send fails.
            _input.BlockNumber = _inputBlockNumberExecute

            Globals.Opener.ClearOutputFields()
            Globals.Opener.AddToLog(GetXml(), True)

            Dim err As Integer
            Try
                ' End if in case of XML printing
                If (pFunctionInput.IsBuildXmlOnly) Then
                    Return 0
                End If

                ' Send it  and Wait for reply
                err = deal.PerformingTransactionObj(_input, _globalObj)
            Catch ex As Exception
                Globals.Opener.AddToLog(ex.Message, True)
                err = ErrorCode.CoreGeneralError
            End Try

            If err <> 0 Then
                Return err
            End If
            ' The counter advances after a successful send but before parsing. If block 3 is sent
            ' and its reply then fails to parse, the next Execute asks for block 4.
            _inputBlockNumberExecute = _inputBlockNumberExecute + 1

            ' Parse the received message
            ResponseXML = _globalObj.Xml
            err = ParseResponseXml()
            If err = 0 Then
                err = XmlParse()
            End If

            ' Return
            Return err
        End Function

        ''' <summary>
        ''' Logs the raw reply and, when MoreBlocks is present, the block data. No result code is
        ''' read here, so the method returns 0 unless parsing throws, in which case it returns
        ''' CoreParseError.
        ''' </summary>
        Public Overrides Function ParseResponseXml() As Integer
            Globals.Opener.AddToLog(String.Format("XML Response is {0}", ResponseXML), True)

            Try
                Dim doc As XElement = XElement.Parse(ResponseXML)
                Dim element As XElement

                ' NO Result code for this command

                element = doc.Element("MoreBlocks")
                If Not element Is Nothing Then
                    ' Block data is logged for every block, the last one (MoreBlocks "No")
                    ' included. A response without MoreBlocks logs nothing.
                    If element.Value = "Yes" Then
                        ' Increment the block number to retrieve the next block.
                        _input.BlockNumber = _inputBlockNumberParseResponseXml
                        ' After the first reply with MoreBlocks Yes, BlockNumber is set to 1 and
                        ' this counter moves to 2. The next Execute replaces BlockNumber with its
                        ' own counter before sending.
                        _inputBlockNumberParseResponseXml = _inputBlockNumberParseResponseXml + 1
                    End If

                    'Take the next block from the XML into the record.
                    element = doc.Element("Base64")
                    If Not element Is Nothing Then
                        If element.Value = "Yes" Then
                            element = doc.Element("BlockData")
                            If Not element Is Nothing Then
                                Globals.Opener.AddToLog(String.Format("Record before processing - {0}", element.Value), True)
                                ' With Base64 Yes, the block is decoded to bytes and read as
                                ' UTF-16 little-endian text through Encoding.Unicode; the text is
                                ' logged both before and after decoding.
                                Dim data As Byte() = EvtetecPayment.Record.DecodeBase64(element.Value)
                                ' Convert the bytes to string.
                                Dim decodedString = Text.Encoding.Unicode.GetString(data)

                                Globals.Opener.AddToLog(String.Format("Record After processing - {0}", decodedString), True)

                            End If
                        End If
                    End If

                    ' With Base64 No, the raw BlockData is logged as both the before and the after
                    ' value. A missing Base64 element makes the ?. yield Nothing, which does not
                    ' equal No, so nothing is logged.
                    If doc.Element("Base64")?.Value = "No" Then
                        element = doc.Element("BlockData")
                        If Not element Is Nothing Then
                            Globals.Opener.AddToLog(String.Format("Record before processing-{0}; Record after processing-{1}", element.Value, element.Value), True)
                        End If
                    End If
                End If

                Return 0

            Catch ex As Exception
                Return ErrorCode.CoreParseError
            End Try
        End Function

        ''' <summary>
        ''' Takes the file name, block number and block size from the function input, not from the
        ''' counters or the combo box used by Execute. pFunctionInput is assigned only in Execute,
        ''' so Execute has to run first.
        ''' </summary>
        Public Overrides Function BuildRequestXml() As Integer
            Dim settings As New XmlWriterSettings()
            Dim str As New StringBuilder()
            settings.OmitXmlDeclaration = True
            settings.Indent = True
            settings.IndentChars = "    "
            ' The Using block disposes the writer, flushing its output into the StringBuilder,
            ' before RequestXML is read.
            Using w As XmlWriter = XmlWriter.Create(str, settings)
                w.WriteStartElement("Request")
                w.WriteElementString("Command", Command)
                w.WriteElementString("TerminalId", TerminalId)
                w.WriteElementString("TermNo", pFunctionInput.TermNo)

                w.WriteElementString("Filename", pFunctionInput.FileName)
                w.WriteElementString("BlockNumber", pFunctionInput.BlockNumber)
                w.WriteElementString("BlockSize", pFunctionInput.BlockSize)

                w.WriteElementString("RequestId", RequestId)

                w.WriteEndElement()
            End Using

            RequestXML = str.ToString()

            Return 0
        End Function

        Public Function ExecuteXml(xml As String) As Integer Implements ICommand.ExecuteXml
            Dim result As String = ""
            Dim err As Integer
            'Send the XML message and Wait for reply
            Try
                If _input Is Nothing Then
                    _input = New Request()
                End If
                ' Sends the caller's XML as is. The Execute counter does not advance on this path,
                ' although ParseResponseXml can still advance its own counter.
                err = _deal.PerformingTransactionXml(xml, result)
            Catch ex As Exception
                Globals.Opener.AddToLog(ex.Message, True)
                err = ErrorCode.CoreGeneralError
            End Try
            If err <> 0 Then Return err

            ResponseXML = result

            err = ParseResponseXml()
            If err = 0 Then
                err = XmlParse()
            End If

            Return err
        End Function
    End Class
End Namespace
