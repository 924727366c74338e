Imports System.Collections.Concurrent
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs test bodies on one UI thread that holds the single main window of the run, made as the
''' start makes it and never closed (disposing it ends the process).
''' </summary>
Public Module MainWindow
    Private ReadOnly Work As New BlockingCollection(Of Action)
    Private _uiThread As Thread

    Public ReadOnly Property Main As FrmMain
        Get
            Return Classes.Globals.Opener
        End Get
    End Property

    ''' <summary>The program's folder, where the INI, Qa.XML and the other files lie.</summary>
    Public ReadOnly Property Folder As String = Path.GetDirectoryName(GetType(MainWindow).Assembly.Location)

    Public Sub Run(body As Action)
        If _uiThread Is Nothing Then
            Directory.SetCurrentDirectory(Folder)
            _uiThread = New Thread(Sub()
                                       For Each item In Work.GetConsumingEnumerable()
                                           item()
                                       Next
                                   End Sub)
            _uiThread.SetApartmentState(ApartmentState.STA)
            _uiThread.IsBackground = True
            _uiThread.Start()
            Post(Sub()
                     Classes.Globals.Opener = New FrmMain()
                     Classes.Globals.Opener.Show()
                     Application.DoEvents()
                 End Sub)
        End If
        Post(body)
    End Sub

    Private Sub Post(body As Action)
        Dim failure As Exception = Nothing
        Using done As New ManualResetEventSlim()
            Work.Add(Sub()
                         Try
                             body()
                         Catch ex As Exception
                             failure = ex
                         Finally
                             done.Set()
                         End Try
                     End Sub)
            done.Wait()
        End Using
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    ''' <summary>
    ''' Closes the next modal window that opens (a dialog or message box) with the given result,
    ''' and returns the texts of its labels and boxes as they were.
    ''' </summary>
    Public Function CloseNextDialog(Optional result As DialogResult = DialogResult.OK, Optional fill As Action(Of Form) = Nothing) As List(Of String)
        Dim seen As New List(Of String)
        Dim known = Application.OpenForms.Cast(Of Form)().ToList()
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   For Each f In Application.OpenForms.Cast(Of Form)().ToList()
                                       If Not known.Contains(f) AndAlso f.Modal Then
                                           timer.Stop()
                                           seen.Add(f.Text)
                                           seen.AddRange(AllTexts(f))
                                           ' Mono's message box draws its text itself and keeps it in a field.
                                           Dim boxText = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                           If boxText IsNot Nothing Then seen.Add(CStr(boxText.GetValue(f)))
                                           fill?.Invoke(f)
                                           f.DialogResult = result
                                           f.Close()
                                           Return
                                       End If
                                   Next
                               End Sub
        timer.Start()
        Return seen
    End Function

    Public Function AllTexts(parent As Control) As IEnumerable(Of String)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c.Text}.Concat(AllTexts(c)))
    End Function

    ''' <summary>The value of the first element of that name in the XML text; Nothing if none.</summary>
    Public Function Tag(xml As String, name As String) As String
        Dim m = Text.RegularExpressions.Regex.Match(xml, "<" & name & ">([^<]*)</" & name & ">")
        Return If(m.Success, m.Groups(1).Value, Nothing)
    End Function

    ''' <summary>Runs a transaction of the amount from the Main tab, as Regular.</summary>
    Public Sub Sale(amount As String)
        Main.MyTabControl.SelectedTab = Main.TabMain
        Main.cboFunctions.SelectedItem = CEnums.Functions.PerformingTransaction
        Main.comboBox_Mti_Language.SelectedValue = CEnums.Mti.Regular
        Main.txtAmount.Text = amount
        Main.ButtonGo1.PerformClick()
    End Sub

    ''' <summary>Picks a function in the main list and presses Go.</summary>
    Public Sub RunFunction(code As CEnums.Functions)
        Main.cboFunctions.SelectedItem = code
        Main.ButtonGo1.PerformClick()
    End Sub

    ''' <summary>Sets an INI key ahead of the file's own for the body, then puts the file back.</summary>
    Public Sub WithIni(key As String, value As String, body As Action)
        Dim path = IO.Path.Combine(Folder, "SmartRetailTester.ini")
        Dim before = File.ReadAllText(path)
        File.WriteAllText(path, key & "=" & value & Environment.NewLine & before)
        Try
            body()
        Finally
            File.WriteAllText(path, before)
        End Try
    End Sub
End Module
