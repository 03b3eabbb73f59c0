' Stand-in for the travel web server that Country Day Tracker talks to, which can't be had.
' A small HTTP server on HttpListener: each user's trips are kept in memory; the users (API key,
' name, e-mail) and the latest version number are read from travelapi.json at each request.
' Status 200 answers a success and 201 a failure, as Form1 reads them.
Imports System.Globalization
Imports System.Net
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

''' <summary>
''' Start stores the data path and opens an HttpListener whose one background thread takes requests
''' one after another, builds each reply in Answer while holding a lock on the trip list, and writes
''' it as UTF-8 text. Answer routes on the URL path: the version request needs no key, and every
''' other request looks up its user by the apikey header. Trip requests then parse the url-encoded
''' body and see only trips owned by that key. Listings keep trips departing on or after today minus
''' the days field, and new trips take ids from a counter that deletion never lowers.
''' </summary>
Public Module TravelApi
    Private Class StoredTrip
        Public Id As Integer
        Public Owner As String
        Public Country As String
        Public Arrival As Date
        Public Departure As Date
        Public Notes As String
        Public Created As String
        Public LastUpdated As String
    End Class

    Private ReadOnly trips As New List(Of StoredTrip)
    Private lastId As Integer = 0
    Private dataFile As String

    ''' <summary>
    ''' Arguments: the address to listen on, then the data file (travelapi.json beside the program).
    ''' </summary>
    Sub Main(args As String())
        Dim prefix As String = If(args.Length > 0, args(0), "http://127.0.0.1:5080/")
        Start(prefix, If(args.Length > 1, args(1), IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "travelapi.json")))
        Console.WriteLine("travelapi listening on " & prefix)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    Public Sub Start(prefix As String, dataPath As String)
        dataFile = dataPath
        Dim listener As New HttpListener()
        listener.Prefixes.Add(prefix)
        listener.Start()
        Dim serving As New Threading.Thread(Sub() Serve(listener)) With {.IsBackground = True}
        serving.Start()
    End Sub

    Private Sub Serve(listener As HttpListener)
        While listener.IsListening
            Dim context As HttpListenerContext = listener.GetContext()
            Dim status As Integer = 200
            Dim body As String
            Try
                SyncLock trips
                    body = Answer(context.Request)
                End SyncLock
            Catch ex As ArgumentException
                status = 201
                body = ex.Message
            End Try
            Dim bytes As Byte() = Text.Encoding.UTF8.GetBytes(body)
            context.Response.StatusCode = status
            context.Response.ContentType = "text/plain; charset=utf-8"
            context.Response.OutputStream.Write(bytes, 0, bytes.Length)
            context.Response.Close()
        End While
    End Sub

    ''' <summary>
    ''' The reply to one request. A refusal throws an ArgumentException, whose text is sent with
    ''' status 201.
    ''' </summary>
    Private Function Answer(request As HttpListenerRequest) As String
        Dim data As JObject = JObject.Parse(IO.File.ReadAllText(dataFile))
        Dim path As String = request.Url.AbsolutePath
        If path = "/latestversion" Then Return CStr(data("latestversion"))

        Dim user As JToken = data("users").FirstOrDefault(Function(u) CStr(u("apikey")) = request.Headers("apikey"))
        If path = "/api/get_userinfoAPI" Then
            If user Is Nothing Then Return "No results found"
            Return New JObject(New JProperty("name", user("name")), New JProperty("email", user("email"))).ToString(Formatting.None)
        End If
        If user Is Nothing Then Throw New ArgumentException("Unknown API key")

        Dim form As New Specialized.NameValueCollection
        Using reader As New IO.StreamReader(request.InputStream)
            For Each pair As String() In reader.ReadToEnd().Split("&"c).Select(Function(p) p.Split("="c))
                form(WebUtility.UrlDecode(pair(0))) = WebUtility.UrlDecode(pair.ElementAtOrDefault(1))
            Next
        End Using
        Dim mine As List(Of StoredTrip) = trips.Where(Function(t) t.Owner = CStr(user("apikey"))).ToList()
        Dim trip As StoredTrip = mine.FirstOrDefault(Function(t) CStr(t.Id) = form("tripid"))
        Dim since As Date = Date.Today.AddDays(-Val(form("days")))
        Dim window As IEnumerable(Of StoredTrip) = mine.Where(Function(t) t.Departure >= since)

        Select Case path
            Case "/api/create_user_trip", "/api/update_usertrip"
                If path = "/api/update_usertrip" AndAlso trip Is Nothing Then Throw New ArgumentException("No such trip")
                If String.IsNullOrEmpty(form("country")) Then Throw New ArgumentException("No country given")
                Dim arrival As Date = ParseDate(form("arrival"))
                Dim departure As Date = ParseDate(form("departure"))
                Dim now As String = Format(Date.Now, "yyyy-MM-dd HH:mm:ss")
                If trip Is Nothing Then
                    lastId += 1
                    trip = New StoredTrip With {.Id = lastId, .Owner = CStr(user("apikey")), .Created = now}
                    trips.Add(trip)
                End If
                trip.Country = form("country")
                trip.Arrival = arrival
                trip.Departure = departure
                trip.Notes = If(form("notes"), "")
                trip.LastUpdated = now
                Return "Trip saved"
            Case "/api/get_usertrips"
                Return JsonConvert.SerializeObject(window.Select(Function(t) New With {
                    .tripid = t.Id, .country = CountryName(t.Country), .arrival = Format(t.Arrival, "yyyy-MM-dd"),
                    .departure = Format(t.Departure, "yyyy-MM-dd"), .days = (t.Departure - t.Arrival).Days + 1, .notes = t.Notes}))
            Case "/api/get_userdays"
                Return JsonConvert.SerializeObject(window.GroupBy(Function(t) CountryName(t.Country)).Select(Function(g) New With {
                    .country = g.Key, .days = g.Sum(Function(t) (t.Departure - If(t.Arrival > since, t.Arrival, since)).Days + 1)}))
            Case "/api/get_tripinfo"
                Return JsonConvert.SerializeObject(mine.Where(Function(t) t Is trip).Select(Function(t) New With {
                    .tripid = CStr(t.Id), .arrive_date = Format(t.Arrival, "yyyy-MM-dd"), .depart_date = Format(t.Departure, "yyyy-MM-dd"),
                    .country = CountryName(t.Country), .notes = t.Notes, .date_created = t.Created, .date_lastupdated = t.LastUpdated}))
            Case "/api/delete_trip"
                If trip Is Nothing Then Throw New ArgumentException("No such trip")
                trips.Remove(trip)
                Return "Trip deleted"
        End Select
        Throw New ArgumentException("Unknown request " & path)
    End Function

    Private Function ParseDate(value As String) As Date
        Dim result As Date
        If Not Date.TryParseExact(value, "yyyy-MM-dd", CultureInfo.InvariantCulture, DateTimeStyles.None, result) Then
            Throw New ArgumentException("Dates must be yyyy-MM-dd")
        End If
        Return result
    End Function

    ''' <summary>
    ''' The program sends a two-letter code but shows and searches the country's name.
    ''' </summary>
    Private Function CountryName(code As String) As String
        Try
            Return New RegionInfo(code).EnglishName
        Catch ex As ArgumentException
            Return code
        End Try
    End Function
End Module
