''' <summary>
''' One test for each thing that Form1 does, then the rules that it rests on. Each shows Form1
''' against the travel server stand-in and reads the result from the window or the dialogs.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of this class for each test, so this field holds only that
    ''' test's form until Dispose closes it.
    ''' </summary>
    Private form As Form1

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The null check covers a test that fails before Open returns and so never assigns the
        ' form.
        form?.Dispose()
    End Sub

    <Fact>
    Public Sub WithNoKeyStoredAsksAndSavesA32CharacterKey()
        ' Nothing deletes the stored key, so loading prompts for one; the first reply types the
        ' key into the prompt and presses OK, and the second closes the saved notice.
        form = Open(Nothing, {"OK", AlexKey}, {"OK"})
        Assert.Equal({"Enter your API key:", "API Key Saved: " & AlexKey}, Dialogs)
        Assert.Equal(AlexKey, My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\CountryDayTracker", "APIKey", Nothing))
        Assert.Contains("Alex Traveller", Find(Of Label)(form, "lblCurrentUser").Text)
    End Sub

    <Fact>
    Public Sub StoredKeyShowsTheRegisteredUserWithoutAsking()
        form = Open(AlexKey)
        ' The stub answers with the user's JSON object; the label is expected to hold that object
        ' without its outer braces.
        Assert.Equal("""name"":""Alex Traveller"",""email"":""alex@example.com""", Find(Of Label)(form, "lblCurrentUser").Text)
        ' Open cleared Dialogs, so an empty list means loading showed neither a key prompt nor a
        ' version notice.
        Assert.Empty(Dialogs)
    End Sub

    <Fact>
    Public Sub KeyTheServerDoesNotKnowIsClearedAndAskedAgain()
        ' Three replies for three dialogs in order: the invalid-key notice, the prompt where the
        ' valid key is typed, and the saved notice.
        form = Open(New String("0"c, 32), {"OK"}, {"OK", AlexKey}, {"OK"})
        Assert.Equal({"Invalid or Expired API Key ", "Enter your API key:", "API Key Saved: " & AlexKey}, Dialogs)
        Assert.Equal(AlexKey, My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\CountryDayTracker", "APIKey", Nothing))
    End Sub

    <Fact>
    Public Sub UnreachableServerStillOpensTheForm()
        ' CutOff comes before Open, so Form1_Load itself calls an address where nothing listens,
        ' and the user label keeps its placeholder.
        form = Open(CutOff(New Form1()), AlexKey)
        Assert.True(form.Visible)
        Assert.Equal("---", Find(Of Label)(form, "lblCurrentUser").Text)
    End Sub

    <Fact>
    Public Sub NewerVersionOnTheServerIsAnnounced()
        Dim data As String = IO.File.ReadAllText(DataFile)
        Try
            ' The stub rereads the data file on every request, so this edit reaches the version
            ' check without a restart.
            IO.File.WriteAllText(DataFile, data.Replace("""1.00""", """1.05"""))
            form = Open(AlexKey)
        Finally
            ' Every test shares this file, so Finally restores it even if Open throws; the form
            ' has already loaded by then.
            IO.File.WriteAllText(DataFile, data)
        End Try
        Assert.Equal({"A Newer Version Available" & Environment.NewLine & "Current Version: 1" & Environment.NewLine & "Latest Version: 1.05"}, Dialogs)
    End Sub

    <Fact>
    Public Sub CountriesCompleteAndDaysCountInclusively()
        form = Open(AlexKey)
        Dim combo As ComboBox = Find(Of ComboBox)(form, "cmbcountry")
        Assert.Equal(AutoCompleteMode.SuggestAppend, combo.AutoCompleteMode)
        Assert.Equal("", combo.Text)
        ' Fill picks the first item that starts with "Norw", with arrival 10 days ago and
        ' departure 8 days ago; counting both ends gives 3.
        Fill(form, "Norw", -10, 3, "")
        Assert.Equal("NO", combo.SelectedValue)
        Assert.Equal("3", Find(Of Label)(form, "lblDays").Text)
    End Sub

    <Fact>
    Public Sub DepartureIsMovedUpToALaterArrival()
        form = Open(AlexKey)
        Dim departure As DateTimePicker = Find(Of DateTimePicker)(form, "cal_departure")
        Fill(form, "Norway", -10, 3, "")
        ' Fill left departure 8 days ago; moving arrival to 5 days ago passes it, so departure
        ' must follow to that same day, a 1-day trip.
        Find(Of DateTimePicker)(form, "cal_arrival").Value = Date.Now.AddDays(-5)
        Assert.Equal(Date.Today.AddDays(-5), departure.Value.Date)
        Assert.Equal("1", Find(Of Label)(form, "lblDays").Text)
    End Sub

    <Fact>
    Public Sub AddedTripClearsTheFormAndIsListed()
        form = Open(AlexKey)
        Fill(form, "Portugal", -20, 4, "added")
        Click(form, "btnAddTrip")
        Assert.Equal("", Find(Of RichTextBox)(form, "txtNotes").Text)
        Assert.Equal("", Find(Of ComboBox)(form, "cmbcountry").Text)
        ' Arrival 20 days ago and departure 17 days ago give 4 days inclusive; Rows joins only
        ' visible cells, so the hidden first column is absent.
        Assert.Contains($"Portugal|{Date.Today.AddDays(-20):yyyy-MM-dd}|{Date.Today.AddDays(-17):yyyy-MM-dd}|4|added", Rows(form))
        Assert.Empty(Dialogs)
    End Sub

    <Fact>
    Public Sub TripWithoutCountryIsRefused()
        form = Open(AlexKey)
        Find(Of RichTextBox)(form, "txtNotes").Text = "no country"
        ' No country chosen, as when the user clears the box.
        Find(Of ComboBox)(form, "cmbcountry").SelectedIndex = -1
        Click(form, "btnAddTrip")
        ' The only dialog is the save failure, and the notes stay in place for another attempt.
        Assert.Equal({"Unable To Save Trip"}, Dialogs)
        Assert.Equal("no country", Find(Of RichTextBox)(form, "txtNotes").Text)
    End Sub

    <Fact>
    Public Sub TripTheServerDoesNotAddStaysInTheForm()
        ' CutOff after Open, so loading reached the stub but the add goes to an address where
        ' nothing listens.
        form = CutOff(Open(AlexKey))
        Fill(form, "Spain", -5, 2, "add not sent")
        Click(form, "btnAddTrip")
        Assert.Equal({"Unable To Save Trip"}, Dialogs)
        Assert.Equal("add not sent", Find(Of RichTextBox)(form, "txtNotes").Text)
    End Sub

    <Fact>
    Public Sub TripListsKeepToTheirWindow()
        form = Open(AlexKey)
        ' The stub keeps trips across tests, so these notes mark this test's rows; the three trips
        ' end 399, 299 and 29 days ago.
        For Each fromDay As Integer In {-400, -300, -30}
            Fill(form, "Chile", fromDay, 2, "window " & fromDay)
            Click(form, "btnAddTrip")
        Next
        Dim listed = Function(button As String) As String
                         Click(form, button)
                         Return String.Join(",", Rows(form).Where(Function(r) r.Contains("window ")).Select(Function(r) r.Split("|"c).Last()))
                     End Function
        Assert.Equal("window -400,window -300,window -30", listed("btnListTrips"))
        ' The stub lists trips in the order they were added, and each shorter window drops the
        ' trips that ended earliest.
        Assert.Equal("window -300,window -30", listed("btnListTrips1Year"))
        Assert.Equal("window -30", listed("BtnListTrips6Months"))
        Assert.False(Find(Of DataGridView)(form, "DataGridView1").Columns(0).Visible)
    End Sub

    <Fact>
    Public Sub DaysAbroadAreTotalledInTheirWindow()
        form = Open(AlexKey)
        ' Iceland appears in no other test, so the total holds only these three 10-day trips,
        ' ending 391, 191 and 1 day ago.
        For Each fromDay As Integer In {-400, -200, -10}
            Fill(form, "Iceland", fromDay, 10, "")
            Click(form, "btnAddTrip")
        Next
        Dim iceland = Function(button As String) As String
                          Click(form, button)
                          Return Rows(form).Single(Function(r) r.StartsWith("Iceland|"))
                      End Function
        ' All three count, 3 × 10 = 30; the one-year window drops the oldest trip (20), and the
        ' six-month window keeps only the last (10).
        Assert.Equal("Iceland|30", iceland("btn_daysabroad"))
        Assert.Equal("Iceland|20", iceland("daysabroad_1year"))
        Assert.Equal("Iceland|10", iceland("daysabroad_6months"))
    End Sub

    <Fact>
    Public Sub DoubleClickedTripFillsTheFormForEditing()
        form = Open(AlexKey)
        ' AddAndOpen saves a trip from 3 days ago to 2 days ago, then double-clicks its row, so
        ' the form is refilled from the server's copy.
        AddAndOpen(form, "Kenya", "opened")
        Assert.Equal("Kenya", Find(Of ComboBox)(form, "cmbcountry").Text)
        Assert.Equal("opened", Find(Of RichTextBox)(form, "txtNotes").Text)
        Assert.Equal(Date.Today.AddDays(-3), Find(Of DateTimePicker)(form, "cal_arrival").Value.Date)
        Assert.Equal(Date.Today.AddDays(-2), Find(Of DateTimePicker)(form, "cal_departure").Value.Date)
        Assert.StartsWith("Added: " & Format(Date.Today, "yyyy-MM-dd"), Find(Of Label)(form, "lbladded").Text)
        ' The stub stamps a new trip's created and last-updated times from the same moment, so no
        ' last-updated line is shown.
        Assert.False(Find(Of Label)(form, "lbllastmodified").Visible)
        Assert.True(Find(Of Button)(form, "btnUpdate").Visible And Find(Of Button)(form, "btnDiscard").Visible And Find(Of Button)(form, "btnDeleteTrip").Visible)
        Assert.False(Find(Of Panel)(form, "pnl_actionbuttons").Enabled)
        ' A server that can't be reached sends no reply to read.
        OpenRow(CutOff(form), "opened")
        ' With no reply to read, the fields keep what the first open loaded.
        Assert.Equal("opened", Find(Of RichTextBox)(form, "txtNotes").Text)
    End Sub

    <Fact>
    Public Sub UpdatedTripIsSavedAndShowsWhenItWasUpdated()
        form = Open(AlexKey)
        AddAndOpen(form, "Peru", "before update")
        ' The stub stamps times to the second, so waiting over a second makes the last-updated
        ' time differ from the created one.
        Threading.Thread.Sleep(1100)
        ' New dates run from 6 days ago to 2 days ago, 5 days inclusive.
        Fill(form, "Peru", -6, 5, "after update")
        Click(form, "btnUpdate")
        Assert.True(Find(Of Button)(form, "btnAddTrip").Visible)
        Assert.True(Find(Of Panel)(form, "pnl_actionbuttons").Enabled)
        Assert.Contains($"Peru|{Date.Today.AddDays(-6):yyyy-MM-dd}|{Date.Today.AddDays(-2):yyyy-MM-dd}|5|after update", Rows(form))
        OpenRow(form, "after update")
        Assert.StartsWith("Last Updated: ", Find(Of Label)(form, "lbllastmodified").Text)
        Assert.True(Find(Of Label)(form, "lbllastmodified").Visible)
    End Sub

    <Fact>
    Public Sub UpdateSendsNothingWhileTheCountryIsEmpty()
        form = Open(AlexKey)
        AddAndOpen(form, "Ghana", "empty country")
        Find(Of ComboBox)(form, "cmbcountry").Text = ""
        Find(Of RichTextBox)(form, "txtNotes").Text = "change not sent"
        Click(form, "btnUpdate")
        ' With the country empty, the trip stays open for editing, and the server's row still
        ' holds the old notes.
        Assert.True(Find(Of Button)(form, "btnUpdate").Visible)
        Click(form, "btnDiscard")
        Assert.Contains(Rows(form), Function(r) r.EndsWith("|empty country"))
    End Sub

    <Fact>
    Public Sub UpdateTheServerDoesNotTakeStaysInTheForm()
        form = Open(AlexKey)
        AddAndOpen(form, "Cuba", "before failed update")
        ' CutOff only after the trip is opened, so only the update goes to the address where
        ' nothing listens.
        Find(Of RichTextBox)(CutOff(form), "txtNotes").Text = "update not sent"
        Click(form, "btnUpdate")
        Assert.Equal({"Unable To Save Trip"}, Dialogs)
        Assert.Equal("update not sent", Find(Of RichTextBox)(form, "txtNotes").Text)
    End Sub

    <Fact>
    Public Sub DiscardLeavesTheServersCopyAsItWas()
        form = Open(AlexKey)
        AddAndOpen(form, "Nepal", "kept on discard")
        ' The change exists only in the form; discarding must leave the server's notes as they
        ' were.
        Find(Of RichTextBox)(form, "txtNotes").Text = "discarded change"
        Click(form, "btnDiscard")
        Assert.True(Find(Of Button)(form, "btnAddTrip").Visible)
        Assert.False(Find(Of Button)(form, "btnUpdate").Visible)
        Assert.True(Find(Of Panel)(form, "pnl_actionbuttons").Enabled)
        Assert.Contains(Rows(form), Function(r) r.EndsWith("|kept on discard"))
        Assert.DoesNotContain(Rows(form), Function(r) r.EndsWith("|discarded change"))
    End Sub

    <Fact>
    Public Sub DeleteAsksAndNoKeepsTheTripWhileYesDeletesIt()
        form = Open(AlexKey)
        AddAndOpen(form, "Malta", "to delete")
        ' Expect clears Dialogs and queues this reply after AddAndOpen, so only the delete
        ' question is recorded.
        Expect({"No"})
        Click(form, "btnDeleteTrip")
        Assert.Equal({"Are You Sure You Want To Delete Trip?"}, Dialogs)
        Assert.True(Find(Of Button)(form, "btnDeleteTrip").Visible)
        ' Yes reaches a server that still holds the trip: no "Error" follows the question.
        Expect({"Yes"})
        Click(form, "btnDeleteTrip")
        Assert.Equal({"Are You Sure You Want To Delete Trip?"}, Dialogs)
        Assert.True(Find(Of Button)(form, "btnAddTrip").Visible)
        Assert.DoesNotContain(Rows(form), Function(r) r.EndsWith("|to delete"))
    End Sub

    <Fact>
    Public Sub DeleteTheServerDoesNotTakeKeepsTheTripOpen()
        form = Open(AlexKey)
        AddAndOpen(form, "Fiji", "delete not sent")
        ' The reply is queued before the click because the question is modal and the timer answers
        ' it.
        Expect({"Yes"})
        Click(CutOff(form), "btnDeleteTrip")
        ' The question comes first, then an error notice, and the trip stays open for editing.
        Assert.Equal({"Are You Sure You Want To Delete Trip?", "Error"}, Dialogs)
        Assert.True(Find(Of Button)(form, "btnDeleteTrip").Visible)
    End Sub
End Class
