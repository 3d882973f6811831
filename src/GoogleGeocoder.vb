' Hosts a generated web page in a WebBrowser control and uses its Google Maps script to turn
' address strings into longitude/latitude pairs. LocateAddress writes the address into a hidden
' form field and raises the form's onsubmit, whose script geocodes it asynchronously into two more
' hidden fields. A timer polls those fields every 50 ms: Clock_Tick parses them into xy and stops
' the timer, and ReportXY, attached to the same Tick later, raises OnDataReceived in that tick.
' The page, timer setup and ReportXY handler exist only when the constructor detects an Internet
' connection.
Imports System.Runtime.InteropServices
Public Class GoogleGeocoder
    Inherits System.Windows.Forms.WebBrowser

    Public Event OnDataReceived(ByVal xy() As Double)
    ''' <summary>
    ''' Built in the field initializer, so Clock_Tick is attached before ReportXY and runs first on
    ''' each tick.
    ''' </summary>
    Dim clock As Timer = CreateClock()
    ''' <summary>
    ''' Last parsed pair, longitude first; Nothing while the page holds no result.
    ''' </summary>
    Dim xy() As Double
    ''' <summary>
    ''' Set only in the constructor, and only when a connection was detected.
    ''' </summary>
    Dim connected As Boolean = False

    Public ReadOnly Property InternetConnected() As Boolean
        Get
            Return connected
        End Get
    End Property

    Public Sub New()
        Dim flags As Integer = 0
        ' A nonzero return means connected; flags receives connection details that are not read.
        If InternetGetConnectedState(flags, 0) Then
            Me.DocumentText = CreateHTML()
            clock.Interval = 50
            clock.Enabled = False
            AddHandler clock.Tick, AddressOf ReportXY
            connected = True
        End If
    End Sub

    Private Sub Clock_Tick(ByVal sender As Object, ByVal e As EventArgs)
        xy = GetCoords()
        ' Stops polling once a result exists; ReportXY still runs in this same tick and reports
        ' it.
        If xy IsNot Nothing Then clock.Enabled = False
    End Sub

    Private Function CreateClock() As Timer
        Dim clock As New Timer
        AddHandler clock.Tick, AddressOf Clock_Tick
        Return clock
    End Function

    Private Sub ReportXY()
        ' Only the tick that found both fields filled raises the event, and the timer stops then,
        ' so each result is reported once.
        If xy IsNot Nothing Then
            RaiseEvent OnDataReceived(xy)
        End If
    End Sub

    Public Function LocateAddress(ByVal addr As String) As Boolean
        ' VB treats Nothing as equal to String.Empty, so a null address also returns False.
        If addr = String.Empty Then Return False
        Dim oDoc As HtmlDocument = Me.Document
        Dim oForm As HtmlElement = oDoc.GetElementsByTagName("Form").Item("frm")
        If oForm Is Nothing Then Return False
        oForm.GetElementsByTagName("input").Item("address").SetAttribute("value", addr)
        ' Clearing x and y first makes GetCoords return Nothing until the script writes the new
        ' result, so the previous pair is not reported again.
        oForm.GetElementsByTagName("input").Item("x").SetAttribute("value", "")
        oForm.GetElementsByTagName("input").Item("y").SetAttribute("value", "")
        oForm.RaiseEvent("onsubmit")
        clock.Enabled = True
        Return True
    End Function

    Private Function GetCoords() As Double()
        Dim oDoc As HtmlDocument = Me.Document
        Dim x As String = oDoc.GetElementsByTagName("input").Item("x").GetAttribute("value")
        Dim y As String = oDoc.GetElementsByTagName("input").Item("y").GetAttribute("value")
        ' Either field still empty means the script has not answered yet.
        If x = String.Empty Or y = String.Empty Then
            Return Nothing
        Else
            Dim xyresult(1) As Double
            ' Script numbers use a period as decimal separator, so parsing uses the invariant
            ' culture whatever the user's locale.
            xyresult(0) = Double.Parse(x, Globalization.CultureInfo.InvariantCulture)
            xyresult(1) = Double.Parse(y, Globalization.CultureInfo.InvariantCulture)
            Return xyresult
        End If
    End Function

    Private Function CreateHTML() As String
        Dim oDoc As String = "<html>"
        oDoc += "<head>"
        oDoc += "<title>Google Geocoder</title>"
        oDoc += "<script src='" & My.Settings.MapsApiUrl & "' type='text/javascript'></script>"
        oDoc += "<script type='text/javascript'>"
        oDoc += "var geocoder = null;"
        ' The geocoder exists only after the page loads; a request raised before that leaves x and
        ' y empty and the timer keeps polling.
        oDoc += "window.onload=initialize;"
        oDoc += "function initialize() {"
        oDoc += "    geocoder = new google.maps.Geocoder();"
        oDoc += "}"
        oDoc += "function LocateAddress(address) {"
        oDoc += "    if (address.length==0) return;"
        oDoc += "    if (geocoder) {"
        oDoc += "        geocoder.geocode( { 'address': address}, function(results, status) {"
        oDoc += "	        if (status == google.maps.GeocoderStatus.OK) {"
        oDoc += "               var loc = results[0].geometry.location;"
        oDoc += "               document.frm.x.value = loc.lng();"
        oDoc += "               document.frm.y.value = loc.lat();"
        oDoc += "           } else {"
        ' A failed lookup writes -9999 to both fields, which still ends polling and reaches the
        ' caller as a coordinate pair.
        oDoc += "               document.frm.x.value = -9999;"
        oDoc += "               document.frm.y.value = -9999;"
        oDoc += "           }"
        oDoc += "        });"
        oDoc += "    }"
        oDoc += "}"
        oDoc += "</script>"
        oDoc += "</head>"
        oDoc += "<body>"
        oDoc += "<form name='frm' id='frm' action='#' onsubmit='LocateAddress(this.address.value);'>"
        oDoc += "<input type='hidden' name='address' id='address' value=''>"
        oDoc += "<input type='hidden' name='x' id='x' value=''>"
        oDoc += "<input type='hidden' name='y' id='y' value=''>"
        oDoc += "</form>"
        oDoc += "</body>"
        oDoc += "</html>"
        Return oDoc
    End Function

    ''' <summary>
    ''' Imported from wininet; the Integer result is used as a Boolean in the constructor.
    ''' </summary>
    Private Declare Function InternetGetConnectedState Lib "wininet" ( _
     ByRef dwflags As Integer, ByVal dwReserved As Integer) As Integer

End Class
