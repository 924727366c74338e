' Lets the user pick a vector signature file, convert it to a JPEG through CVectorSignature, and
' show that image in picSignature2, while keeping a running point count on a label. Control runs
' from the browse button or DisplaySignatureFile into ConvertVectorFileToJpeg and then
' DisplayImageInPictureBox, and each step returns 0 for success or a nonzero status that stops the
' chain. The remaining handlers keep related controls consistent: pin pad configuration checkboxes
' enable or clear dependent controls, alignment combos set the alignment of four line text boxes,
' and some labels pass focus to their combo boxes.
Imports System.IO
Imports System.Runtime.CompilerServices
Imports EvtetecPayment
Imports SmartRetailTester.Classes
Imports SmartRetailTester.Forms

Namespace Forms
Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

#Region "Parameters"
    ''' <summary>
    ''' Running total of points over every signature that is converted and displayed.
    ''' ConvertVectorFileToJpeg adds to it, and nothing here resets it, so files of 120 and then 80
    ''' points show 200.
    ''' </summary>
    Private _signatureCaptureFinalNumberOfPoints As Integer
#End Region

    Friend WithEvents MyToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents MyOpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents txtTranStepsAddress_2 As System.Windows.Forms.TextBox
    Friend WithEvents chkMustTranSteps_2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnableTranSteps_2 As System.Windows.Forms.CheckBox
    Friend WithEvents picSignature2 As System.Windows.Forms.PictureBox
    Friend WithEvents btnClearSignatureDisplay2 As System.Windows.Forms.Button
    Friend WithEvents txtSignatureFilename2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxBlockNumber As System.Windows.Forms.TextBox
    Friend WithEvents LabelFinalNumberOfPoints As System.Windows.Forms.Label
    Friend WithEvents TextBoxLine1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxLine2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxLine4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxLine3 As System.Windows.Forms.TextBox
    Public WithEvents CheckBoxSetPinPadConfiguration2 As System.Windows.Forms.CheckBox
    Public WithEvents CheckBoxGetPinPadConfigurationWithoutTerminalId2 As System.Windows.Forms.CheckBox
    Public WithEvents CheckBoxGetPinPadConfigurationWithoutTerminalId1 As System.Windows.Forms.CheckBox
    Friend WithEvents txtTranStepsAddress As System.Windows.Forms.TextBox
    Friend WithEvents chkEnableTranSteps As System.Windows.Forms.CheckBox
    Public WithEvents CheckBoxSetPinPadConfiguration1 As System.Windows.Forms.CheckBox

    Private Delegate Sub Action(ByVal itemName As String)
    Public Delegate Sub ShowProgressDelegate(ByVal totalMessages As Integer, ByVal messagesSoFar As Integer, ByVal statusDone As Integer)
    Private Delegate Sub UpdateListDelegate(ByVal itemName As String)

#Region "Other functions used for Flows"
    Private Sub btnClearSignatureDisplay_Click(ByVal sender As Object, _
    ByVal e As EventArgs) Handles btnClearSignatureDisplay2.Click
        ' The clear button is enabled only by a successful image load, so a click clears just once
        ' and then disables the button until the next image is shown.
        If (Me.btnClearSignatureDisplay2.Enabled) Then
            Me.picSignature2.Image = Nothing
            Me.btnClearSignatureDisplay2.Enabled = False
        End If
    End Sub

    Private Sub btnDisplaySignatureFile_Click(ByVal sender As Object, _
    ByVal e As EventArgs) Handles btnDisplaySignatureFile2.Click

        DisplaySignatureFile()
    End Sub

    Private Sub btnBrowseSignatureFile_Click(ByVal sender As Object, _
    ByVal e As EventArgs) Handles btnBrowseSignatureFile2.Click

        ' The dialog opens on a default name, in the folder taken from the Flows setting of the
        ' config ini helper, and only *.Sig files can be chosen.
        MyOpenFileDialog.FileName = "Signature.Sig"
        MyOpenFileDialog.InitialDirectory = UtilsLib.UtilsL.ConfigIniValue(UtilsLib.UtilsL.ConfigIniType.Flows, "")
        MyOpenFileDialog.Filter = "Signature Image (*.Sig)|*.Sig"
        MyOpenFileDialog.Title = "Choose Signature File"
        MyOpenFileDialog.CheckFileExists = True
        MyOpenFileDialog.CheckPathExists = True
        MyOpenFileDialog.RestoreDirectory = False
        MyOpenFileDialog.CheckPathExists = True
        MyOpenFileDialog.Multiselect = False
        MyOpenFileDialog.ValidateNames = True

        Dim result As DialogResult = MyOpenFileDialog.ShowDialog()

        ' If the dialog is cancelled, the text box keeps its old name, yet DisplaySignatureFile
        ' below still runs, so the old file is converted again and its points are added once more.
        If (result = Global.System.Windows.Forms.DialogResult.OK) Then
            Me.txtSignatureFilename2.Text = MyOpenFileDialog.FileName
        End If

        DisplaySignatureFile()
    End Sub

    ''' <summary>
    ''' Returns 0 when the filename box is blank or holds only whitespace. Otherwise it returns the
    ''' conversion status: 0 on success, the converter's nonzero status, or -1 when the image cannot
    ''' be loaded.
    ''' </summary>
    Public Function DisplaySignatureFile() As Integer
        If (Me.txtSignatureFilename2.Text.Trim() = String.Empty) Then
            Return 0 ' no file to display!
        Else
            Return ConvertVectorFileToJpeg()
        End If
    End Function

    Private Function ConvertVectorFileToJpeg() As Integer

        ' Steps run in a fixed order: convert, show the JPEG the converter names, and only then
        ' add points. Any nonzero status returns early, so the count and the label stay unchanged.
        Dim objVectorSign As New CVectorSignature(Me.txtSignatureFilename2.Text)
        Dim returnStatus As Integer = objVectorSign.ConvertSignFileToJpegVb()
        If (returnStatus <> 0) Then
            Return returnStatus
        End If

        returnStatus = DisplayImageInPictureBox(objVectorSign.JpegFilename)
        If (returnStatus <> 0) Then
            Return returnStatus
        End If

        ' We can also count the number of points that have moved to find the # of dots so far
        Me._signatureCaptureFinalNumberOfPoints += objVectorSign.NumberOfPoints

        LabelFinalNumberOfPoints.Text = String.Format("Total Points No: {0}", Me._signatureCaptureFinalNumberOfPoints)
        LabelFinalNumberOfPoints.Visible = True
        ' Refresh repaints the label at once instead of waiting for the message loop.
        LabelFinalNumberOfPoints.Refresh()

        Return 0
    End Function
    Private Function DisplayImageInPictureBox(ByVal sFilename As String) As Integer
        ' An empty JPEG name counts as success with nothing shown, so the caller still adds the
        ' points even though the picture and the clear button are left as they were.
        If (sFilename.Trim() = String.Empty) Then
            Return 0 ' no file to display!
        End If

        Try
            ' The file is opened read-only, and the Using block closes the stream when the block
            ' ends.
            Using fileStream As New FileStream(sFilename, FileMode.Open, FileAccess.Read)
                Me.picSignature2.SizeMode = PictureBoxSizeMode.StretchImage ' Get rid of the holes
                Me.picSignature2.Image = Image.FromStream(fileStream)
            End Using
            ' This line is reached only after the image has been assigned, which ties the clear
            ' button's enabled state to a shown picture.
            Me.btnClearSignatureDisplay2.Enabled = True
        Catch ex As Exception
            ' Any exception, such as a missing file or data that is not an image, becomes -1, and
            ' the picture keeps its previous content.
            Return -1
        End Try

        Return 0
    End Function
    Private Sub cboFunctions_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFunctions.Leave
        ' Leaving the function combo always resets the block number to 1.
        Me.TextBoxBlockNumber.Text = "1"
    End Sub
    ''' <summary>
    ''' One handler serves all four alignment combos. Each combo's Tag (1 to 4) picks the line text
    ''' box it controls.
    ''' </summary>
    Private Sub ComboBoxAlign1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBoxAlign1.SelectedIndexChanged, ComboBoxAlign2.SelectedIndexChanged, ComboBoxAlign3.SelectedIndexChanged, ComboBoxAlign4.SelectedIndexChanged
        Dim aControl As Global.System.Windows.Forms.ComboBox = sender

        Dim Tag As Int32 = CInt(aControl.Tag)
        Dim txtBox As Global.System.Windows.Forms.TextBox

        Select Case Tag
            Case 1
                txtBox = Me.TextBoxLine1
            Case 2
                txtBox = Me.TextBoxLine2
            Case 3
                txtBox = Me.TextBoxLine3
            Case 4
                txtBox = Me.TextBoxLine4
        End Select

        ' Index 1 gives Right and index 3 gives Center. Every other index, such as 0, 2, or -1
        ' with no selection, gives Left, so index 2 is left-aligned.
        Select Case aControl.SelectedIndex
            Case 1
                txtBox.TextAlign = HorizontalAlignment.Right
            Case 3
                txtBox.TextAlign = HorizontalAlignment.Center
            Case Else
                txtBox.TextAlign = HorizontalAlignment.Left
        End Select
        txtBox.Focus()

    End Sub


#End Region
    Private Sub CheckBoxSetPinPadConfiguration2_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBoxSetPinPadConfiguration2.CheckedChanged
        ' The three transaction-step controls for set 2 follow this checkbox. Unchecking it also
        ' clears the enable box, so that box is never left checked while disabled.
        Me.chkEnableTranSteps_2.Enabled = Me.CheckBoxSetPinPadConfiguration2.Checked
        Me.chkMustTranSteps_2.Enabled = Me.CheckBoxSetPinPadConfiguration2.Checked
        Me.txtTranStepsAddress_2.Enabled = Me.CheckBoxSetPinPadConfiguration2.Checked

        If (Not Me.CheckBoxSetPinPadConfiguration2.Checked) Then
            Me.chkEnableTranSteps_2.Checked = False
        End If
    End Sub
    Private Sub CheckBoxGetPinPadConfigurationWithoutTerminalId2_CheckedChanged(ByVal sender As Object, _
ByVal e As EventArgs) Handles CheckBoxGetPinPadConfigurationWithoutTerminalId2.CheckedChanged
        ' Getting the configuration without a terminal id excludes setting it. Checking this box
        ' disables and unchecks the set box, which in turn runs its own handler and clears the
        ' transaction-step enable box. Unchecking this box re-enables the set box but leaves it
        ' unchecked.
        Me.CheckBoxSetPinPadConfiguration2.Enabled = Not Me.CheckBoxGetPinPadConfigurationWithoutTerminalId2.Checked
        If Me.CheckBoxGetPinPadConfigurationWithoutTerminalId2.Checked Then
            Me.CheckBoxSetPinPadConfiguration2.Checked = False
        End If
    End Sub
    Private Sub CheckBoxGetPinPadConfigurationWithoutTerminalId1_CheckedChanged(ByVal sender As Object, _
ByVal e As EventArgs) Handles CheckBoxGetPinPadConfigurationWithoutTerminalId1.CheckedChanged
        ' This is the same exclusion as above, applied to the first pair of checkboxes.
        Me.CheckBoxSetPinPadConfiguration1.Enabled = Not Me.CheckBoxGetPinPadConfigurationWithoutTerminalId1.Checked
        If Me.CheckBoxGetPinPadConfigurationWithoutTerminalId1.Checked Then
            Me.CheckBoxSetPinPadConfiguration1.Checked = False
        End If
    End Sub
    Private Sub chkMustTranSteps_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkMustTranSteps.CheckedChanged, chkMustTranSteps_2.CheckedChanged
    End Sub

#Region "General Handlers"
    Private Sub LabelContinueJ2_Click(ByVal sender As Object, _
ByVal e As EventArgs) Handles LabelContinueJ2.Click
        ' Label clicks forward focus to their combo only when CanFocus is true, which requires the
        ' combo to be visible and enabled.
        If (Me.ComboBoxContinueJ2.CanFocus) Then
            Me.ComboBoxContinueJ2.Focus()
        End If
    End Sub
    Private Sub Label2_Click(ByVal sender As Object, _
    ByVal e As EventArgs) Handles Label2.Click
        If (Me.cboFunctions.CanFocus) Then
            Me.cboFunctions.Focus()
        End If
    End Sub
    Private Sub txtTranStepsAddress_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles txtTranStepsAddress.Leave
        ' The address is trimmed, and anything shorter than 5 characters is discarded. For
        ' example, "  abc " trims to "abc", which has length 3, so it is cleared and transaction
        ' steps are unchecked.
        Me.txtTranStepsAddress.Text = Me.txtTranStepsAddress.Text.Trim()

        If (Me.txtTranStepsAddress.Text.Length < 5) Then
            Me.txtTranStepsAddress.Text = ""
        End If

        If (Me.txtTranStepsAddress.Text = "") Then
            Me.chkEnableTranSteps.Checked = False
        End If
    End Sub
    Private Sub ButtonCardo_Click(ByVal sender As Object, _
ByVal e As EventArgs) Handles ButtonCardo.Click
    End Sub
    Private Sub txtSignatureFilename2_TextChanged(ByVal sender As Object, _
    ByVal e As EventArgs) Handles txtSignatureFilename2.TextChanged

        ' The tooltip shows the full path, which may be too long to read inside the text box.
        MyToolTip.SetToolTip(txtSignatureFilename2, txtSignatureFilename2.Text)
    End Sub
#End Region

End Class
End Namespace
