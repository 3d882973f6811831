' Opens Geocoder's main form as the program does, with the browser-engine and Maps API stand-ins.
Module Program
    Function Open() As Form1
        Environment.SetEnvironmentVariable("MONO_BROWSER_ENGINE", "webkit")
        Global.Geocoder.My.MySettings.Default("MapsApiUrl") = New Uri(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "maps.js")).AbsoluteUri
        Dim form As New Form1
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>Fills the grid with a row for each array of cell values, then the grid's new row.</summary>
    Sub Fill(ByVal form As Form1, ByVal ParamArray rows As Object()())
        form.dgvAddrs.RowCount = rows.Length + 1
        For i As Integer = 0 To rows.Length - 1
            For j As Integer = 0 To rows(i).Length - 1
                form.dgvAddrs.Rows(i).Cells(j).Value = rows(i)(j)
            Next
        Next
    End Sub

    Function GeocoderOf(ByVal form As Form1) As GoogleGeocoder
        Return CType(GetType(Form1).GetProperty("Geocoder", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(form), GoogleGeocoder)
    End Function

    ''' <summary>Runs the message loop until done answers True, for the given seconds at most.</summary>
    Function Pump(ByVal done As Func(Of Boolean), Optional ByVal seconds As Integer = 5) As Boolean
        Dim until As Date = Now.AddSeconds(seconds)
        Do Until done() OrElse Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Return done()
    End Function

    ''' <summary>Answers the next file dialog with fileName, as a user types it and presses OK.</summary>
    Sub AnswerDialog(ByVal fileName As String)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                For Each dialog As Form In Application.OpenForms
                    Dim box As ComboBox = FindNameBox(dialog)
                    If box Is Nothing OrElse dialog.AcceptButton Is Nothing Then Continue For
                    timer.Stop()
                    box.Text = fileName
                    CType(dialog.AcceptButton, Button).PerformClick()
                    Exit For
                Next
            End Sub
        timer.Start()
    End Sub

    Private Function FindNameBox(ByVal parent As Control) As ComboBox
        For Each c As Control In parent.Controls
            If TypeOf c Is ComboBox AndAlso CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown Then Return CType(c, ComboBox)
            Dim found As ComboBox = FindNameBox(c)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function
End Module
