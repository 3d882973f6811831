' Loads address lines from a text file into a three-column grid, geocodes them one row at a time
' through the GoogleGeocoder control, and saves the results as comma-separated text.
' btnGeocode_Click sends only the first row's address. Every later request comes from the
' OnDataReceived handler, which writes the returned pair into the row at CurRow, moves CurRow to
' the next non-blank address and requests it. CurRow is shared by the button, the handler and Load
' Data, and only one lookup is outstanding at a time.
Imports System.IO
Public Class Form1

    Private WithEvents Geocoder As GoogleGeocoder
    ''' <summary>
    ''' Index of the row whose coordinates are awaited; the OnDataReceived handler writes into this
    ''' row.
    ''' </summary>
    Dim CurRow As Integer = 0
    ''' <summary>
    ''' How far below the top row the current row may sit before the grid scrolls.
    ''' </summary>
    Dim RowsInView As Integer = 0

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Geocoder = New GoogleGeocoder
        Dim ttBtnLoad As New ToolTip
        ttBtnLoad.SetToolTip(Me.btnLoad, "Load Addresses")
        With Me.dgvAddrs
            .RowHeadersVisible = False
            .AllowUserToResizeRows = False
            .ColumnCount = 3
            .Columns(0).Width = 243
            .Columns(1).Width = 75
            .Columns(2).Width = 75
            .Columns(0).HeaderText = "Address"
            .Columns(1).HeaderText = "Longitude"
            .Columns(2).HeaderText = "Latitude"
        End With
        ' Floor of grid height over row height, less two: a 300-pixel grid with 22-pixel rows
        ' gives 13, so RowsInView is 11.
        RowsInView = Math.Floor(Me.dgvAddrs.Height / Me.dgvAddrs.Rows(0).Height) - 2
    End Sub

    Private Sub Form1_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Geocoder.Dispose()
        Geocoder = Nothing
    End Sub

    Private Sub btnGeocode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGeocode.Click
        If Geocoder.InternetConnected = False Then
            MessageBox.Show("You are not connected to the Internet." & ControlChars.Cr & _
                            "Online geocoding cannot be performed.", _
                            "Google Geocoder", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        CurRow = 0
        Dim addr As String = dgvAddrs.Rows(CurRow).Cells(0).Value
        ' In VB a Nothing string equals an empty one, so a blank or whitespace-only first cell
        ' ends the run before any request is sent.
        If addr <> Nothing Then
            addr = addr.Trim
            If addr = Nothing Then Exit Sub
        Else
            Exit Sub
        End If
        ' A False result means the page's form was not found, and the buttons stay enabled.
        If Not Geocoder.LocateAddress(addr & ", " & txtCityState.Text) Then Exit Sub
        ' Clear and Load Data stay disabled until the handler reaches the last row, so rows are not
        ' removed or replaced while CurRow still points into them.
        btnClear.Enabled = False
        btnLoad.Enabled = False
    End Sub

    Private Sub Geocoder_OnDataReceived(ByVal xy() As Double) Handles Geocoder.OnDataReceived
        ' xy(0) is the longitude and xy(1) the latitude, matching the column headers.
        Me.dgvAddrs.Rows(CurRow).Cells(1).Value = xy(0)
        Me.dgvAddrs.Rows(CurRow).Cells(2).Value = xy(1)
        ' Scrolls so the current row stays RowsInView rows below the top: with RowsInView 11, row
        ' 15 makes row 4 the first one shown.
        If CurRow > RowsInView Then
            Me.dgvAddrs.FirstDisplayedScrollingRowIndex = CurRow - RowsInView
        End If
        Dim addr As String = Nothing
        ' Skips blank cells and stops advancing at the last row index, so CurRow never runs past
        ' the grid.
        Do While addr = Nothing And CurRow < dgvAddrs.Rows.Count - 1
            CurRow += 1
            addr = dgvAddrs.Rows(CurRow).Cells(0).Value
            If addr IsNot Nothing Then addr = addr.Trim
        Loop
        If addr <> Nothing Then Geocoder.LocateAddress(addr & ", " & txtCityState.Text)
        ' Only when no further address was found is the run over and editing allowed again.
        If CurRow = dgvAddrs.RowCount - 1 And addr = Nothing Then
            btnClear.Enabled = True
            btnLoad.Enabled = True
        End If
    End Sub

    Private Sub btnLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoad.Click
        Dim ofdAddrFile As New OpenFileDialog
        ofdAddrFile.Title = "Select an address file"
        ofdAddrFile.Filter = "Text File *.txt|*.txt"
        ofdAddrFile.ShowDialog()
        Dim FileName As String = ofdAddrFile.FileName
        ofdAddrFile.Dispose()
        ' A cancelled dialog leaves FileName empty.
        If FileName = "" Then Exit Sub
        Dim alist As New ArrayList
        Dim rdr As New StreamReader(FileName)
        Do While rdr.EndOfStream = False
            ' Every line, blank ones included, becomes one row; geocoding and saving later skip
            ' the blank ones.
            alist.Add(rdr.ReadLine)
        Loop
        rdr.Close()
        ' Dropping to one row discards the previous table before it is sized to the file's line
        ' count, plus the grid's new row, which keeps no value.
        Me.dgvAddrs.RowCount = 1
        dgvAddrs.RowCount = alist.Count + 1
        For i As Integer = 0 To alist.Count - 1
            dgvAddrs.Rows(i).Cells(0).Value = alist(i)
        Next
        dgvAddrs.ClearSelection()
        CurRow = 0
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' A single row with an empty address means there is nothing to save.
        If dgvAddrs.Rows.Count = 1 Then
            If dgvAddrs.Rows(0).Cells(0).Value = Nothing Then Exit Sub
        End If
        Dim sfdResult As New SaveFileDialog
        sfdResult.Title = "Save geocoding results"
        sfdResult.Filter = "Text file *.txt|*.txt"
        sfdResult.ShowDialog()
        Dim FileName As String = sfdResult.FileName
        If FileName = Nothing Then Exit Sub
        Dim wtr As IO.StreamWriter
        wtr = New IO.StreamWriter(FileName)
        wtr.WriteLine("Address,Longitude,Latitude")
        For i As Integer = 0 To dgvAddrs.Rows.Count - 1
            ' Rows without an address, such as blank lines from the loaded file, are left out of
            ' the output.
            If dgvAddrs.Rows(i).Cells(0).Value = Nothing Then Continue For
            ' Quotes the address so commas inside it stay in one field: a row holding A, 1.5 and
            ' 2.5 is written as "A",1.5,2.5.
            wtr.WriteLine("""" & dgvAddrs.Rows(i).Cells(0).Value & _
                          """" & "," & dgvAddrs.Rows(i).Cells(1).Value & _
                          "," & dgvAddrs.Rows(i).Cells(2).Value)
        Next
        wtr.Close()
        wtr = Nothing
    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        ' Leaves one empty row, the same grid shown at start.
        Me.dgvAddrs.RowCount = 1
        Me.dgvAddrs.Rows(0).Cells(0).Value = Nothing
        Me.dgvAddrs.Rows(0).Cells(1).Value = Nothing
        Me.dgvAddrs.Rows(0).Cells(2).Value = Nothing
        Me.dgvAddrs.ClearSelection()
    End Sub

    Private Sub Form1_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            ' Column 0 takes the form width less 211 pixels: a 454-pixel form gives 243, the width
            ' set in Load.
            dgvAddrs.Columns(0).Width = Me.Width - 211
            ' Recomputed so auto-scrolling follows the new grid height.
            RowsInView = Math.Floor(Me.dgvAddrs.Height / Me.dgvAddrs.Rows(0).Height) - 2
        Catch ex As Exception
        End Try
    End Sub
End Class
