''' <summary>
''' Holds one trip record as seven auto-implemented String properties, so dates are kept as unparsed
''' text.
''' </summary>
Public Class trip
    Public Property tripid As String
    Public Property arrive_date As String
    Public Property depart_date As String
    Public Property country As String
    Public Property notes As String
    Public Property date_created As String
    Public Property date_lastupdated As String
End Class
