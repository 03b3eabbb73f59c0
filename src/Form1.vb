' Keeps a per-user record of trips abroad on a remote web API, with a form for entering, listing,
' editing and deleting trips and for showing days spent abroad. On load the API key is read from
' the current user's registry or asked for, and startup continues only with a 32-character key;
' every later request sends it as the apikey header. Each request builds a fresh RestClient, runs
' ExecuteAsync and blocks on Result, so the form waits on the network. The grid holds either a
' days summary or a trip list, tracked in rowmode. Double-clicking a trip row loads it into the
' inputs and stores its id in currenttripid, which update and delete then use before it is reset
' to 0.
Imports RestSharp
Imports Newtonsoft.Json

Public Class Form1
    ''' <summary>
    ''' Set before each list request is sent, so it reflects the last list asked for even if that
    ''' request fails.
    ''' </summary>
    Dim rowmode As String = "" ' days or trips
    ''' <summary>
    ''' Sent as the apikey header on every request; startup goes on only when it is exactly 32
    ''' characters long.
    ''' </summary>
    Dim savedapikey As String = ""
    ''' <summary>
    ''' Id of the trip loaded for editing, set by a grid double-click; 0 means none is loaded, and
    ''' delete does nothing while it is 0.
    ''' </summary>
    Dim currenttripid As Integer = 0
    ''' <summary>
    ''' Full path including the hive, as My.Computer.Registry.GetValue and SetValue take it.
    ''' </summary>
    Dim registryKeyPath As String = "HKEY_CURRENT_USER\Software\CountryDayTracker"
    Dim apiKeyRegistryValue As String = "APIKey"
    ''' <summary>
    ''' Compared with the number the server returns from /latestversion.
    ''' </summary>
    Dim currentversion As Decimal = 1.00
    ' The server's address, from the apiurl setting of App.config.
    Dim apiurl As String = Configuration.ConfigurationManager.AppSettings("apiurl")

    ''' <summary>
    ''' Order matters: the key must be set before any request, since each one sends savedapikey.
    ''' With a key of any other length a message is shown and End stops the application at once.
    ''' That includes a wrong entry at the prompt and a stored value that is not 32 characters.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Check if API key is stored in the registry
        CheckRegistryForAPIKey()

        If Len(savedapikey) = 32 Then
            PopulateCountries()
            CalculateDays()
            ' Keeps the departure picker from going earlier than arrival; the arrival ValueChanged
            ' handler keeps this bound in step afterwards.
            cal_departure.MinDate = cal_arrival.Value
            LoadAPI()
            ' Same value as btn_daysabroad, so the grid starts in days mode with the widest window
            ' the form offers.
            LoadDaysAbroad(99999)
            ' Clears the text the data-bound combo shows after binding, so no country appears
            ' chosen at start.
            cmbcountry.Text = ""
            CheckLatestVersion()
        Else
            MsgBox("API KEY ERROR")
            End
        End If
    End Sub

    ''' <summary>
    ''' Asks the server for the newest version number and tells the user if it is above
    ''' currentversion; e.g. content "1.01" gives 1.01 &gt; 1.00 and a message. Content that CDec
    ''' cannot parse under the current culture, or a failed request, raises an exception that the
    ''' empty Catch swallows, so such a reply does not reach Form1_Load.
    ''' </summary>
    Private Sub CheckLatestVersion()
        Dim uri As New System.Uri(apiurl & "/latestversion")
        Dim request As New RestRequest(uri, Method.Get)
        Dim client As New RestClient()
        ' The task is only awaited through Result inside the Try below, so an exception from the
        ' request surfaces there and is swallowed.
        Dim response As Task(Of RestResponse) = client.ExecuteAsync(request)
        Try
            ' Here, as in the other reads, only status 201 (Created) is treated as failure. Every
            ' other status goes on to read the content.
            If response.Result.StatusCode <> Net.HttpStatusCode.Created Then
                Dim latestversionNumber As Decimal = CDec(response.Result.Content)
                If latestversionNumber > currentversion Then
                    MsgBox("A Newer Version Available" & System.Environment.NewLine & "Current Version: " & currentversion & System.Environment.NewLine & "Latest Version: " & latestversionNumber)
                End If
            Else
                MsgBox("Error Checking Latest")
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Loads the stored key into savedapikey and prompts only when none is stored, meaning a
    ''' missing value or an empty string; a stored key is used as is, whatever its length. A typed
    ''' 32-character key is written back and enables the form. Anything else disables the form and
    ''' leaves savedapikey without a key, including the empty string InputBox returns on Cancel.
    ''' </summary>
    Private Sub CheckRegistryForAPIKey()
        ' Check if the API key is already stored in the registry
        Dim apiKey As String = My.Computer.Registry.GetValue(registryKeyPath, apiKeyRegistryValue, Nothing)
        savedapikey = apiKey
        If String.IsNullOrEmpty(apiKey) Then
            ' Prompt the user for the API key
            apiKey = InputBox("Enter your API key:", "API Key Required")

            ' Save the API key to the registry
            If apiKey.Length = 32 Then
                ' Stored in the same value LoadAPI clears when the server rejects the key, so the
                ' prompt appears again after that.
                My.Computer.Registry.SetValue(registryKeyPath, apiKeyRegistryValue, apiKey)
                MessageBox.Show("API Key Saved: " & apiKey)
                savedapikey = apiKey
                Me.Enabled = True
            Else
                MsgBox("Invalid API Key")
                Me.Enabled = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shows the user info returned for the key in lblCurrentUser and handles a rejected key. A
    ''' reply containing "{" has its braces removed and the rest shown as is; e.g. {"user":"x"}
    ''' becomes "user":"x". A reply of exactly "No results found" clears the stored key, disables
    ''' the form and prompts for a new one. Form1_Load then goes on with whatever key that prompt
    ''' left in savedapikey.
    ''' </summary>
    Private Sub LoadAPI()

        Dim uri As New System.Uri(apiurl & "/api/get_userinfoAPI")
        Dim request As New RestRequest(uri, Method.Post)
        request.AddHeader("apikey", savedapikey)
        Dim client As New RestClient()
        Dim response As Task(Of RestResponse) = client.ExecuteAsync(request)
        If response.Result.StatusCode <> Net.HttpStatusCode.Created Then
            ' ?. yields Nothing when Content is Nothing, and If treats that as False, so an empty
            ' body leaves the label unchanged.
            If response.Result.Content?.Contains("{") Then
                Dim cleaneddata As String = response.Result.Content
                cleaneddata = Replace(cleaneddata, "{", "")
                cleaneddata = Replace(cleaneddata, "}", "")

                lblCurrentUser.Text = cleaneddata
            End If

            If response.Result.Content = "No results found" Then
                Me.Enabled = False
                ' Writing an empty string makes CheckRegistryForAPIKey below see no key and
                ' prompt.
                My.Computer.Registry.SetValue(registryKeyPath, apiKeyRegistryValue, "")
                MsgBox("Invalid or Expired API Key ")
                CheckRegistryForAPIKey()
            End If

        Else
            ' Reached only on status 201.
            lblCurrentUser.Text = "Not Set"
        End If
    End Sub
    ''' <summary>
    ''' Sends the country code, not the display name, and dates without time of day. The form is
    ''' reset only on a successful status other than 201.
    ''' </summary>
    Private Sub AddTrip()
        Dim uri As New System.Uri(apiurl & "/api/create_user_trip")
        Dim request As New RestRequest(uri, Method.Post)
        request.AddHeader("apikey", savedapikey)
        ' SelectedValue comes from the id column of the country table, so choosing France sends
        ' FR.
        request.AddParameter("country", CStr(cmbcountry.SelectedValue))
        request.AddParameter("arrival", Format(cal_arrival.Value, "yyyy-MM-dd"))
        request.AddParameter("departure", Format(cal_departure.Value, "yyyy-MM-dd"))
        request.AddParameter("notes", txtNotes.Text)
        Dim client As New RestClient()
        Dim response As Task(Of RestResponse) = client.ExecuteAsync(request)
        If response.Result.IsSuccessful AndAlso response.Result.StatusCode <> Net.HttpStatusCode.Created Then
            txtNotes.Text = ""
            ' Resetting the pickers fires their ValueChanged handlers, which recompute the day
            ' count and move departure's MinDate.
            cal_arrival.Value = Date.Now
            cal_departure.Value = Date.Now
            cmbcountry.Text = ""
        Else
            MsgBox("Unable To Save Trip")
        End If
    End Sub
    ''' <summary>
    ''' Counts days inclusively, so a same-day trip counts as 1: arrival on day 1 and departure on
    ''' day 3 gives a span of 2 days and a label of 3. The pickers' Text is parsed with
    ''' Convert.ToDateTime under the current culture, and TimeSpan.Days keeps only whole days.
    ''' </summary>
    Private Sub CalculateDays()
        Dim arr As DateTime = Convert.ToDateTime(cal_arrival.Text)
        Dim dep As DateTime = Convert.ToDateTime(cal_departure.Text)
        Dim totaldays As TimeSpan = dep.Subtract(arr)
        ' The Integer becomes the label's text by implicit conversion.
        lblDays.Text = totaldays.Days + 1
    End Sub
    ''' <summary>
    ''' Builds the country list the combo box binds to: id holds the two-letter code sent to the
    ''' server and country holds the name shown. ValueMember and DisplayMember name these columns,
    ''' and DataSource is set last, after every row is added. SuggestAppend with ListItems completes
    ''' typed text from the shown names.
    ''' </summary>
    Private Sub PopulateCountries()
        Dim _mydatatable As New DataTable

        cmbcountry.ValueMember = "id"
        cmbcountry.DisplayMember = "country"

        cmbcountry.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        cmbcountry.AutoCompleteSource = AutoCompleteSource.ListItems
        _mydatatable.Columns.Add("id", GetType(String))
        _mydatatable.Columns.Add("country", GetType(String))

        ' The combo shows rows in the order they are added here, since the table is not sorted.
        _mydatatable.Rows.Add("AF", "Afghanistan")
        _mydatatable.Rows.Add("AX", "Åland Islands")
        _mydatatable.Rows.Add("AL", "Albania")
        _mydatatable.Rows.Add("DZ", "Algeria")
        _mydatatable.Rows.Add("AS", "American Samoa")
        _mydatatable.Rows.Add("AD", "Andorra")
        _mydatatable.Rows.Add("AO", "Angola")
        _mydatatable.Rows.Add("AI", "Anguilla")
        _mydatatable.Rows.Add("AQ", "Antarctica")
        _mydatatable.Rows.Add("AG", "Antigua & Barbuda")
        _mydatatable.Rows.Add("AR", "Argentina")
        _mydatatable.Rows.Add("AM", "Armenia")
        _mydatatable.Rows.Add("AW", "Aruba")
        _mydatatable.Rows.Add("AU", "Australia")
        _mydatatable.Rows.Add("AT", "Austria")
        _mydatatable.Rows.Add("AZ", "Azerbaijan")
        _mydatatable.Rows.Add("BS", "Bahamas")
        _mydatatable.Rows.Add("BH", "Bahrain")
        _mydatatable.Rows.Add("BD", "Bangladesh")
        _mydatatable.Rows.Add("BB", "Barbados")
        _mydatatable.Rows.Add("BY", "Belarus")
        _mydatatable.Rows.Add("BE", "Belgium")
        _mydatatable.Rows.Add("BZ", "Belize")
        _mydatatable.Rows.Add("BJ", "Benin")
        _mydatatable.Rows.Add("BM", "Bermuda")
        _mydatatable.Rows.Add("BT", "Bhutan")
        _mydatatable.Rows.Add("BO", "Bolivia")
        _mydatatable.Rows.Add("BA", "Bosnia & Herzegovina")
        _mydatatable.Rows.Add("BW", "Botswana")
        _mydatatable.Rows.Add("BV", "Bouvet Island")
        _mydatatable.Rows.Add("BR", "Brazil")
        _mydatatable.Rows.Add("IO", "British Indian Ocean Territory")
        _mydatatable.Rows.Add("VG", "British Virgin Islands")
        _mydatatable.Rows.Add("BN", "Brunei")
        _mydatatable.Rows.Add("BG", "Bulgaria")
        _mydatatable.Rows.Add("BF", "Burkina Faso")
        _mydatatable.Rows.Add("BI", "Burundi")
        _mydatatable.Rows.Add("KH", "Cambodia")
        _mydatatable.Rows.Add("CM", "Cameroon")
        _mydatatable.Rows.Add("CA", "Canada")
        _mydatatable.Rows.Add("CV", "Cape Verde")
        _mydatatable.Rows.Add("BQ", "Caribbean Netherlands")
        _mydatatable.Rows.Add("KY", "Cayman Islands")
        _mydatatable.Rows.Add("CF", "Central African Republic")
        _mydatatable.Rows.Add("TD", "Chad")
        _mydatatable.Rows.Add("CL", "Chile")
        _mydatatable.Rows.Add("CN", "China")
        _mydatatable.Rows.Add("CX", "Christmas Island")
        _mydatatable.Rows.Add("CC", "Cocos (Keeling) Islands")
        _mydatatable.Rows.Add("CO", "Colombia")
        _mydatatable.Rows.Add("KM", "Comoros")
        _mydatatable.Rows.Add("CG", "Congo - Brazzaville")
        _mydatatable.Rows.Add("CD", "Congo - Kinshasa")
        _mydatatable.Rows.Add("CK", "Cook Islands")
        _mydatatable.Rows.Add("CR", "Costa Rica")
        _mydatatable.Rows.Add("CI", "Côte d’Ivoire")
        _mydatatable.Rows.Add("HR", "Croatia")
        _mydatatable.Rows.Add("CU", "Cuba")
        _mydatatable.Rows.Add("CW", "Curaçao")
        _mydatatable.Rows.Add("CY", "Cyprus")
        _mydatatable.Rows.Add("CZ", "Czechia")
        _mydatatable.Rows.Add("DK", "Denmark")
        _mydatatable.Rows.Add("DJ", "Djibouti")
        _mydatatable.Rows.Add("DM", "Dominica")
        _mydatatable.Rows.Add("DO", "Dominican Republic")
        _mydatatable.Rows.Add("EC", "Ecuador")
        _mydatatable.Rows.Add("EG", "Egypt")
        _mydatatable.Rows.Add("SV", "El Salvador")
        _mydatatable.Rows.Add("GQ", "Equatorial Guinea")
        _mydatatable.Rows.Add("ER", "Eritrea")
        _mydatatable.Rows.Add("EE", "Estonia")
        _mydatatable.Rows.Add("SZ", "Eswatini")
        _mydatatable.Rows.Add("ET", "Ethiopia")
        _mydatatable.Rows.Add("FK", "Falkland Islands")
        _mydatatable.Rows.Add("FO", "Faroe Islands")
        _mydatatable.Rows.Add("FJ", "Fiji")
        _mydatatable.Rows.Add("FI", "Finland")
        _mydatatable.Rows.Add("FR", "France")
        _mydatatable.Rows.Add("GF", "French Guiana")
        _mydatatable.Rows.Add("PF", "French Polynesia")
        _mydatatable.Rows.Add("TF", "French Southern Territories")
        _mydatatable.Rows.Add("GA", "Gabon")
        _mydatatable.Rows.Add("GM", "Gambia")
        _mydatatable.Rows.Add("GE", "Georgia")
        _mydatatable.Rows.Add("DE", "Germany")
        _mydatatable.Rows.Add("GH", "Ghana")
        _mydatatable.Rows.Add("GI", "Gibraltar")
        _mydatatable.Rows.Add("GR", "Greece")
        _mydatatable.Rows.Add("GL", "Greenland")
        _mydatatable.Rows.Add("GD", "Grenada")
        _mydatatable.Rows.Add("GP", "Guadeloupe")
        _mydatatable.Rows.Add("GU", "Guam")
        _mydatatable.Rows.Add("GT", "Guatemala")
        _mydatatable.Rows.Add("GG", "Guernsey")
        _mydatatable.Rows.Add("GN", "Guinea")
        _mydatatable.Rows.Add("GW", "Guinea-Bissau")
        _mydatatable.Rows.Add("GY", "Guyana")
        _mydatatable.Rows.Add("HT", "Haiti")
        _mydatatable.Rows.Add("HM", "Heard & McDonald Islands")
        _mydatatable.Rows.Add("HN", "Honduras")
        _mydatatable.Rows.Add("HK", "Hong Kong SAR China")
        _mydatatable.Rows.Add("HU", "Hungary")
        _mydatatable.Rows.Add("IS", "Iceland")
        _mydatatable.Rows.Add("IN", "India")
        _mydatatable.Rows.Add("ID", "Indonesia")
        _mydatatable.Rows.Add("IR", "Iran")
        _mydatatable.Rows.Add("IQ", "Iraq")
        _mydatatable.Rows.Add("IE", "Ireland")
        _mydatatable.Rows.Add("IM", "Isle of Man")
        _mydatatable.Rows.Add("IL", "Israel")
        _mydatatable.Rows.Add("IT", "Italy")
        _mydatatable.Rows.Add("JM", "Jamaica")
        _mydatatable.Rows.Add("JP", "Japan")
        _mydatatable.Rows.Add("JE", "Jersey")
        _mydatatable.Rows.Add("JO", "Jordan")
        _mydatatable.Rows.Add("KZ", "Kazakhstan")
        _mydatatable.Rows.Add("KE", "Kenya")
        _mydatatable.Rows.Add("KI", "Kiribati")
        _mydatatable.Rows.Add("KW", "Kuwait")
        _mydatatable.Rows.Add("KG", "Kyrgyzstan")
        _mydatatable.Rows.Add("LA", "Laos")
        _mydatatable.Rows.Add("LV", "Latvia")
        _mydatatable.Rows.Add("LB", "Lebanon")
        _mydatatable.Rows.Add("LS", "Lesotho")
        _mydatatable.Rows.Add("LR", "Liberia")
        _mydatatable.Rows.Add("LY", "Libya")
        _mydatatable.Rows.Add("LI", "Liechtenstein")
        _mydatatable.Rows.Add("LT", "Lithuania")
        _mydatatable.Rows.Add("LU", "Luxembourg")
        _mydatatable.Rows.Add("MO", "Macao SAR China")
        _mydatatable.Rows.Add("MG", "Madagascar")
        _mydatatable.Rows.Add("MW", "Malawi")
        _mydatatable.Rows.Add("MY", "Malaysia")
        _mydatatable.Rows.Add("MV", "Maldives")
        _mydatatable.Rows.Add("ML", "Mali")
        _mydatatable.Rows.Add("MT", "Malta")
        _mydatatable.Rows.Add("MH", "Marshall Islands")
        _mydatatable.Rows.Add("MQ", "Martinique")
        _mydatatable.Rows.Add("MR", "Mauritania")
        _mydatatable.Rows.Add("MU", "Mauritius")
        _mydatatable.Rows.Add("YT", "Mayotte")
        _mydatatable.Rows.Add("MX", "Mexico")
        _mydatatable.Rows.Add("FM", "Micronesia")
        _mydatatable.Rows.Add("MD", "Moldova")
        _mydatatable.Rows.Add("MC", "Monaco")
        _mydatatable.Rows.Add("MN", "Mongolia")
        _mydatatable.Rows.Add("ME", "Montenegro")
        _mydatatable.Rows.Add("MS", "Montserrat")
        _mydatatable.Rows.Add("MA", "Morocco")
        _mydatatable.Rows.Add("MZ", "Mozambique")
        _mydatatable.Rows.Add("MM", "Myanmar (Burma)")
        _mydatatable.Rows.Add("NA", "Namibia")
        _mydatatable.Rows.Add("NR", "Nauru")
        _mydatatable.Rows.Add("NP", "Nepal")
        _mydatatable.Rows.Add("NL", "Netherlands")
        _mydatatable.Rows.Add("NC", "New Caledonia")
        _mydatatable.Rows.Add("NZ", "New Zealand")
        _mydatatable.Rows.Add("NI", "Nicaragua")
        _mydatatable.Rows.Add("NE", "Niger")
        _mydatatable.Rows.Add("NG", "Nigeria")
        _mydatatable.Rows.Add("NU", "Niue")
        _mydatatable.Rows.Add("NF", "Norfolk Island")
        _mydatatable.Rows.Add("KP", "North Korea")
        _mydatatable.Rows.Add("MK", "North Macedonia")
        _mydatatable.Rows.Add("MP", "Northern Mariana Islands")
        _mydatatable.Rows.Add("NO", "Norway")
        _mydatatable.Rows.Add("OM", "Oman")
        _mydatatable.Rows.Add("PK", "Pakistan")
        _mydatatable.Rows.Add("PW", "Palau")
        _mydatatable.Rows.Add("PS", "Palestinian Territories")
        _mydatatable.Rows.Add("PA", "Panama")
        _mydatatable.Rows.Add("PG", "Papua New Guinea")
        _mydatatable.Rows.Add("PY", "Paraguay")
        _mydatatable.Rows.Add("PE", "Peru")
        _mydatatable.Rows.Add("PH", "Philippines")
        _mydatatable.Rows.Add("PN", "Pitcairn Islands")
        _mydatatable.Rows.Add("PL", "Poland")
        _mydatatable.Rows.Add("PT", "Portugal")
        _mydatatable.Rows.Add("PR", "Puerto Rico")
        _mydatatable.Rows.Add("QA", "Qatar")
        _mydatatable.Rows.Add("RE", "Réunion")
        _mydatatable.Rows.Add("RO", "Romania")
        _mydatatable.Rows.Add("RU", "Russia")
        _mydatatable.Rows.Add("RW", "Rwanda")
        _mydatatable.Rows.Add("WS", "Samoa")
        _mydatatable.Rows.Add("SM", "San Marino")
        _mydatatable.Rows.Add("ST", "São Tomé & Príncipe")
        _mydatatable.Rows.Add("SA", "Saudi Arabia")
        _mydatatable.Rows.Add("SN", "Senegal")
        _mydatatable.Rows.Add("RS", "Serbia")
        _mydatatable.Rows.Add("SC", "Seychelles")
        _mydatatable.Rows.Add("SL", "Sierra Leone")
        _mydatatable.Rows.Add("SG", "Singapore")
        _mydatatable.Rows.Add("SX", "Sint Maarten")
        _mydatatable.Rows.Add("SK", "Slovakia")
        _mydatatable.Rows.Add("SI", "Slovenia")
        _mydatatable.Rows.Add("SB", "Solomon Islands")
        _mydatatable.Rows.Add("SO", "Somalia")
        _mydatatable.Rows.Add("ZA", "South Africa")
        _mydatatable.Rows.Add("GS", "South Georgia & South Sandwich Islands")
        _mydatatable.Rows.Add("KR", "South Korea")
        _mydatatable.Rows.Add("SS", "South Sudan")
        _mydatatable.Rows.Add("ES", "Spain")
        _mydatatable.Rows.Add("LK", "Sri Lanka")
        _mydatatable.Rows.Add("BL", "St. Barthélemy")
        _mydatatable.Rows.Add("SH", "St. Helena")
        _mydatatable.Rows.Add("KN", "St. Kitts & Nevis")
        _mydatatable.Rows.Add("LC", "St. Lucia")
        _mydatatable.Rows.Add("MF", "St. Martin")
        _mydatatable.Rows.Add("PM", "St. Pierre & Miquelon")
        _mydatatable.Rows.Add("VC", "St. Vincent & Grenadines")
        _mydatatable.Rows.Add("SD", "Sudan")
        _mydatatable.Rows.Add("SR", "Suriname")
        _mydatatable.Rows.Add("SJ", "Svalbard & Jan Mayen")
        _mydatatable.Rows.Add("SE", "Sweden")
        _mydatatable.Rows.Add("CH", "Switzerland")
        _mydatatable.Rows.Add("SY", "Syria")
        _mydatatable.Rows.Add("TW", "Taiwan")
        _mydatatable.Rows.Add("TJ", "Tajikistan")
        _mydatatable.Rows.Add("TZ", "Tanzania")
        _mydatatable.Rows.Add("TH", "Thailand")
        _mydatatable.Rows.Add("TL", "Timor-Leste")
        _mydatatable.Rows.Add("TG", "Togo")
        _mydatatable.Rows.Add("TK", "Tokelau")
        _mydatatable.Rows.Add("TO", "Tonga")
        _mydatatable.Rows.Add("TT", "Trinidad & Tobago")
        _mydatatable.Rows.Add("TN", "Tunisia")
        _mydatatable.Rows.Add("TR", "Turkey")
        _mydatatable.Rows.Add("TM", "Turkmenistan")
        _mydatatable.Rows.Add("TC", "Turks & Caicos Islands")
        _mydatatable.Rows.Add("TV", "Tuvalu")
        _mydatatable.Rows.Add("UM", "U.S. Outlying Islands")
        _mydatatable.Rows.Add("VI", "U.S. Virgin Islands")
        _mydatatable.Rows.Add("UG", "Uganda")
        _mydatatable.Rows.Add("UA", "Ukraine")
        _mydatatable.Rows.Add("AE", "United Arab Emirates")
        _mydatatable.Rows.Add("GB", "United Kingdom")
        _mydatatable.Rows.Add("US", "United States")
        _mydatatable.Rows.Add("UY", "Uruguay")
        _mydatatable.Rows.Add("UZ", "Uzbekistan")
        _mydatatable.Rows.Add("VU", "Vanuatu")
        _mydatatable.Rows.Add("VA", "Vatican City")
        _mydatatable.Rows.Add("VE", "Venezuela")
        _mydatatable.Rows.Add("VN", "Vietnam")
        _mydatatable.Rows.Add("WF", "Wallis & Futuna")

        _mydatatable.Rows.Add("EH", "Western Sahara")
        _mydatatable.Rows.Add("YE", "Yemen")
        _mydatatable.Rows.Add("ZM", "Zambia")
        _mydatatable.Rows.Add("ZW", "Zimbabwe")


        ' Binding fills the combo; LoadTrip's FindString later searches these display names.
        cmbcountry.DataSource = _mydatatable
    End Sub
    ''' <summary>
    ''' AddTrip resets the inputs only on success, but the trip list is reloaded either way, which
    ''' switches the grid to trips mode.
    ''' </summary>
    Private Sub btnAddTrip_Click(sender As Object, e As EventArgs) Handles btnAddTrip.Click
        AddTrip()
        ListTrips(9999)
    End Sub
    ''' <summary>
    ''' Each arrival change recomputes the day count and moves departure's lower bound to the new
    ''' arrival.
    ''' </summary>
    Private Sub cal_arrival_ValueChanged(sender As Object, e As EventArgs) Handles cal_arrival.ValueChanged
        CalculateDays()
        cal_departure.MinDate = cal_arrival.Value
    End Sub
    ''' <summary>
    ''' Departure needs no bound change, only a fresh count.
    ''' </summary>
    Private Sub cal_departure_ValueChanged(sender As Object, e As EventArgs) Handles cal_departure.ValueChanged
        CalculateDays()
    End Sub
    ''' <summary>
    ''' Fills the grid with the days summary from get_userdays, sending _days as the days parameter;
    ''' the buttons pass 99999, 365 or 183. Any JSON that Newtonsoft can read as a DataTable, an
    ''' array of flat objects, is bound as is. Any exception, from the request or from parsing,
    ''' empties the grid.
    ''' </summary>
    Private Sub LoadDaysAbroad(_days As Integer)
        ' Set before the request, so double-clicks are ignored in days mode even if loading fails.
        rowmode = "days"
        Dim uri As New System.Uri(apiurl & "/api/get_userdays")
        Dim request As New RestRequest(uri, Method.Post)
        request.AddHeader("apikey", savedapikey)
        request.AddParameter(Of Integer)("days", _days)
        Dim client As New RestClient()
        Dim response As Task(Of RestResponse) = client.ExecuteAsync(request)

        Try
            If response.Result.StatusCode <> Net.HttpStatusCode.Created Then
                Dim model As DataTable = JsonConvert.DeserializeObject(Of DataTable)(response.Result.Content)
                DataGridView1.DataSource = model

            Else
                MsgBox("Error")
            End If
        Catch ex As Exception
            ' DataSource must be cleared first, because Rows.Clear is not allowed on a data-bound
            ' grid.
            DataGridView1.DataSource = Nothing
            DataGridView1.Rows.Clear()
            DataGridView1.Refresh()

        End Try

    End Sub
    Private Sub btnListTrips_Click(sender As Object, e As EventArgs) Handles btnListTrips.Click
        ListTrips(99999)
    End Sub

    ''' <summary>
    ''' Fills the grid with trips from get_usertrips, sending _days as the days parameter. The first
    ''' column must be the trip id: it is hidden here and read by the double-click handler to load a
    ''' trip. On success the country text is cleared too, which btnDiscard_Click relies on since it
    ''' does not clear it itself.
    ''' </summary>
    Private Sub ListTrips(_days As Integer)
        rowmode = "trips"
        Dim uri As New System.Uri(apiurl & "/api/get_usertrips")
        Dim request As New RestRequest(uri, Method.Post)
        request.AddHeader("apikey", savedapikey)
        request.AddParameter(Of Integer)("days", _days)
        Dim client As New RestClient()
        Dim response As Task(Of RestResponse) = client.ExecuteAsync(request)
        Try
            If response.Result.StatusCode <> Net.HttpStatusCode.Created Then
                Dim model As DataTable = JsonConvert.DeserializeObject(Of DataTable)(response.Result.Content)
                DataGridView1.DataSource = model
                ' Columns(0) throws when the reply has no columns, e.g. an empty JSON array; the
                ' Catch then clears the grid.
                DataGridView1.Columns(0).Visible = False
                cmbcountry.Text = ""
            Else
                MsgBox("Error")
            End If
        Catch ex As Exception
            DataGridView1.DataSource = Nothing
            DataGridView1.Rows.Clear()
            DataGridView1.Refresh()

        End Try
    End Sub

    ''' <summary>
    ''' Loads the trip under the cursor into the inputs, but only while the grid shows trips, since
    ''' in days mode the first cell is not a trip id. currenttripid is set after LoadTrip returns,
    ''' from the same cell value.
    ''' </summary>
    Private Sub DataGridView1_DoubleClick(sender As Object, e As EventArgs) Handles DataGridView1.DoubleClick
        If DataGridView1.CurrentRow Is Nothing Then Exit Sub
        Dim cellValue As Object = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value
        If rowmode = "trips" Then
            If cellValue IsNot "" And Not IsDBNull(cellValue) Then
                ' The cell's Object is converted to Integer implicitly for the call.
                LoadTrip(cellValue)
                currenttripid = cellValue
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fetches one trip by id and shows it in edit mode: Add is hidden, Update, Discard and Delete
    ''' are shown, and pnl_actionbuttons is disabled until update, discard or a successful delete
    ''' enables it again. A 201 shows an error, but parsing still goes on. A body of four characters
    ''' or fewer is skipped with no message, including an empty or Nothing body, for which Len gives
    ''' 0.
    ''' </summary>
    Private Sub LoadTrip(_tripid As Integer)
        Dim uri As New System.Uri(apiurl & "/api/get_tripinfo")
        Dim request As New RestRequest(uri, Method.Post)
        request.AddHeader("apikey", savedapikey)
        request.AddParameter(Of Integer)("tripid", _tripid)
        Dim client As New RestClient()
        Dim response As Task(Of RestResponse) = client.ExecuteAsync(request)
        If response.Result.StatusCode = Net.HttpStatusCode.Created Then
            MsgBox("Error")
        End If

        If Len(response.Result.Content) > 4 Then
            ' Deserialize the JSON response into a List(Of trip)
            Dim deserializedTrips As List(Of trip) = JsonConvert.DeserializeObject(Of List(Of trip))(response.Result.Content)

            ' Take the first trip returned
            Dim matchingTrip As trip = deserializedTrips.FirstOrDefault()

            ' Check if the trip was found
            If matchingTrip IsNot Nothing Then
                txtNotes.Text = matchingTrip.notes
                ' set country combo to country and show it as selected.
                cmbcountry.SelectedIndex = cmbcountry.FindString(matchingTrip.country)
                ' Arrival is set before departure, so departure's MinDate already follows the
                ' loaded arrival; each set also recomputes the day count through ValueChanged.
                cal_arrival.Value = matchingTrip.arrive_date
                cal_departure.Value = matchingTrip.depart_date

                lbladded.Text = "Added: " & matchingTrip.date_created
                ' The last-updated label shows only when the two stored values differ, i.e. the
                ' trip was changed after being added.
                If matchingTrip.date_lastupdated <> matchingTrip.date_created Then
                    lbllastmodified.Text = "Last Updated: " & matchingTrip.date_lastupdated
                    lbllastmodified.Visible = True
                Else
                    lbllastmodified.Visible = False
                End If

                btnAddTrip.Visible = False
                btnUpdate.Visible = True
                btnDiscard.Visible = True
                btnDeleteTrip.Visible = True
                lbladded.Visible = True
                pnl_actionbuttons.Enabled = False
                If cmbcountry.Text = "" Then
                    cmbcountry.Text = matchingTrip.country
                End If
            Else
                ' Trip not found
                MsgBox("No trip data found.")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sends the edited inputs for currenttripid to update_usertrip, but only when the country text
    ''' is not empty; otherwise the click does nothing. Unlike delete, edit mode is left and the
    ''' list reloaded whatever the server answered, with currenttripid back at 0.
    ''' </summary>
    Private Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles btnUpdate.Click
        If cmbcountry.Text <> "" Then
            Dim uri As New System.Uri(apiurl & "/api/update_usertrip")
            Dim request As New RestRequest(uri, Method.Post)
            request.AddHeader("apikey", savedapikey)
            ' As in AddTrip, the code from the id column is sent, not the shown name.
            request.AddParameter("country", CStr(cmbcountry.SelectedValue))
            request.AddParameter("arrival", Format(cal_arrival.Value, "yyyy-MM-dd"))
            request.AddParameter("departure", Format(cal_departure.Value, "yyyy-MM-dd"))
            request.AddParameter("notes", txtNotes.Text)
            request.AddParameter(Of Integer)("tripid", currenttripid)
            Dim client As New RestClient()
            Dim response As Task(Of RestResponse) = client.ExecuteAsync(request)
            If response.Result.IsSuccessful AndAlso response.Result.StatusCode <> Net.HttpStatusCode.Created Then
                txtNotes.Text = ""
                cal_arrival.Value = Date.Now
                cal_departure.Value = Date.Now
                cmbcountry.Text = ""
            Else
                MsgBox("Unable To Save Trip")
            End If
            currenttripid = 0
            pnl_actionbuttons.Enabled = True
            btnAddTrip.Visible = True
            btnDiscard.Visible = False
            btnDeleteTrip.Visible = False
            btnUpdate.Visible = False
            lbllastmodified.Visible = False
            lbladded.Visible = False
            ListTrips(99999)
        End If
    End Sub

    ''' <summary>
    ''' Leaves edit mode without sending anything. The country text is cleared by ListTrips, which
    ''' also reloads the grid in trips mode.
    ''' </summary>
    Private Sub btnDiscard_Click(sender As Object, e As EventArgs) Handles btnDiscard.Click
        btnAddTrip.Visible = True
        btnDiscard.Visible = False
        btnDeleteTrip.Visible = False
        btnUpdate.Visible = False
        currenttripid = 0
        pnl_actionbuttons.Enabled = True
        lbllastmodified.Visible = False
        lbladded.Visible = False
        txtNotes.Text = ""
        cal_arrival.Value = Date.Now
        cal_departure.Value = Date.Now
        ListTrips(9999)
    End Sub

    ''' <summary>
    ''' The days-summary buttons pass 99999, 365 or 183 as the days value.
    ''' </summary>
    Private Sub btn_daysabroad_Click(sender As Object, e As EventArgs) Handles btn_daysabroad.Click
        LoadDaysAbroad(99999)
    End Sub

    Private Sub daysabroad_1year_Click(sender As Object, e As EventArgs) Handles daysabroad_1year.Click
        LoadDaysAbroad(365)
    End Sub

    Private Sub daysabroad_6months_Click(sender As Object, e As EventArgs) Handles daysabroad_6months.Click
        LoadDaysAbroad(183)
    End Sub

    ''' <summary>
    ''' Asks for confirmation, then deletes currenttripid. With no trip loaded (id 0), a
    ''' confirmation does nothing. Any answer other than No goes on.
    ''' </summary>
    Private Sub btnDeleteTrip_Click(sender As Object, e As EventArgs) Handles btnDeleteTrip.Click
        Dim msg As MsgBoxResult = MsgBox("Are You Sure You Want To Delete Trip?", MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation)
        If msg <> MsgBoxResult.No Then
            If currenttripid > 0 Then
                Dim uri As New System.Uri(apiurl & "/api/delete_trip")
                Dim request As New RestRequest(uri, Method.Post)
                request.AddHeader("apikey", savedapikey)
                request.AddParameter(Of Integer)("tripid", currenttripid)
                Dim client As New RestClient()
                Dim response As Task(Of RestResponse) = client.ExecuteAsync(request)
                ' Edit mode is reset only on success. On a 201 or failed status the trip stays loaded
                ' so the user can retry or discard.
                If response.Result.IsSuccessful AndAlso response.Result.StatusCode <> Net.HttpStatusCode.Created Then
                    btnAddTrip.Visible = True
                    btnDiscard.Visible = False
                    btnDeleteTrip.Visible = False
                    btnUpdate.Visible = False
                    currenttripid = 0
                    pnl_actionbuttons.Enabled = True
                    lbllastmodified.Visible = False
                    lbladded.Visible = False
                    txtNotes.Text = ""
                    cal_arrival.Value = Date.Now
                    cal_departure.Value = Date.Now

                    ListTrips(9999)
                Else
                    MsgBox("Error")
                End If


            End If
        End If
    End Sub

    ''' <summary>
    ''' The same 365 and 183 values as the days buttons, applied to the trip list.
    ''' </summary>
    Private Sub btnListTrips1Year_Click(sender As Object, e As EventArgs) Handles btnListTrips1Year.Click
        ListTrips(365)
    End Sub

    Private Sub BtnListTrips6Months_Click(sender As Object, e As EventArgs) Handles BtnListTrips6Months.Click
        ListTrips(183)
    End Sub
End Class
