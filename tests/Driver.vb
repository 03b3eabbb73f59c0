Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Shows Form1 against the travel server stand-in, started once on the address of App.config's
''' apiurl, and answers its modal dialogs from a Windows Forms timer in the order the test queued.
''' </summary>
Public Module Driver
    Public Const AlexKey As String = "5f2b9c71e04a4d8c9a3e6b1d7c0f4e82"
    Public ReadOnly DataFile As String = IO.Path.GetTempFileName()
    Public ReadOnly Dialogs As New List(Of String)
    Private ReadOnly replies As New Queue(Of String())
    Private WithEvents ticker As New Timer With {.Interval = 100}

    Sub New()
        IO.File.Copy(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "travelapi.json"), DataFile, True)
        travelapi.TravelApi.Start(Configuration.ConfigurationManager.AppSettings("apiurl") & "/", DataFile)
    End Sub

    ''' <summary>
    ''' Stores the key (Nothing clears it), queues the answers (a button's text, then the text to
    ''' type, if any), and shows the form, which runs Form1_Load.
    ''' </summary>
    Public Function Open(apiKey As String, ParamArray answers As String()()) As Form1
        Return Open(New Form1(), apiKey, answers)
    End Function

    Public Function Open(form As Form1, apiKey As String, ParamArray answers As String()()) As Form1
        Dim store As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\CountryDayTracker")
        If apiKey Is Nothing Then store.DeleteValue("APIKey", False) Else store.SetValue("APIKey", apiKey)
        Expect(answers)
        form.Show()
        Return form
    End Function

    Public Sub Expect(ParamArray answers As String()())
        Dialogs.Clear()
        replies.Clear()
        For Each answer As String() In answers
            replies.Enqueue(answer)
        Next
        ticker.Start()
    End Sub

    Private Sub Answer(sender As Object, e As EventArgs) Handles ticker.Tick
        For Each dialog As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If TypeOf dialog Is Form1 OrElse Not dialog.Visible Then Continue For
            ' Mono's message box draws its text from this field; an input box shows it in a label.
            Dim message As FieldInfo = dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            Dialogs.Add(If(message IsNot Nothing, CStr(message.GetValue(dialog)), String.Join(" ", dialog.Controls.OfType(Of Label)().Select(Function(l) l.Text))))
            Dim reply As String() = If(replies.Count > 0, replies.Dequeue(), {"OK"})
            For Each box As TextBox In dialog.Controls.OfType(Of TextBox)()
                box.Text = reply.ElementAtOrDefault(1)
            Next
            dialog.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = reply(0)).PerformClick()
        Next
    End Sub

    ''' <summary>
    ''' Points the form at an address where no server listens, as when the server can't be reached.
    ''' </summary>
    Public Function CutOff(form As Form1) As Form1
        GetType(Form1).GetField("apiurl", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(form, "http://127.0.0.1:9")
        Return form
    End Function

    Public Function Find(Of T As Control)(form As Form, name As String) As T
        Return CType(form.Controls.Find(name, True).Single(), T)
    End Function

    Public Sub Click(form As Form, button As String)
        Find(Of Button)(form, button).PerformClick()
    End Sub

    ''' <summary>
    ''' The grid's rows, each as its visible cells joined by "|".
    ''' </summary>
    Public Function Rows(form As Form) As List(Of String)
        Return Find(Of DataGridView)(form, "DataGridView1").Rows.Cast(Of DataGridViewRow)().Select(Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell)().Where(Function(c) c.Visible).Select(Function(c) CStr(c.FormattedValue)))).ToList()
    End Function

    ''' <summary>
    ''' Fills the form with a trip that starts fromDay days from today and lasts the given days.
    ''' </summary>
    Public Sub Fill(form As Form, country As String, fromDay As Integer, days As Integer, notes As String)
        Dim combo As ComboBox = Find(Of ComboBox)(form, "cmbcountry")
        combo.SelectedIndex = combo.FindString(country)
        Find(Of DateTimePicker)(form, "cal_arrival").Value = Date.Now.AddDays(fromDay)
        Find(Of DateTimePicker)(form, "cal_departure").Value = Date.Now.AddDays(fromDay + days - 1)
        Find(Of RichTextBox)(form, "txtNotes").Text = notes
    End Sub

    ''' <summary>
    ''' Adds a trip, then opens it by a double-click on its row of the trip list.
    ''' </summary>
    Public Sub AddAndOpen(form As Form, country As String, notes As String)
        Fill(form, country, -3, 2, notes)
        Click(form, "btnAddTrip")
        OpenRow(form, notes)
    End Sub

    ''' <summary>
    ''' Double-clicks the row of the trip list that holds these notes.
    ''' </summary>
    Public Sub OpenRow(form As Form, notes As String)
        Dim grid As DataGridView = Find(Of DataGridView)(form, "DataGridView1")
        grid.CurrentCell = grid.Rows(Rows(form).FindIndex(Function(r) r.EndsWith("|" & notes))).Cells(1)
        GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(grid, {EventArgs.Empty})
    End Sub
End Module
