''' <summary>
''' Checks that Open shows the form with its three grid columns in order and that the geocoder
''' reports an internet connection.
''' </summary>
Public Class MainFormTests
    <Fact>
    Sub OpensWithItsColumnsAndAConnectedGeocoder()
        Using form As Form1 = Open()
            Assert.True(form.Visible)
            Assert.Equal({"Address", "Longitude", "Latitude"}, form.dgvAddrs.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.HeaderText))
            Assert.True(GeocoderOf(form).InternetConnected)
        End Using
    End Sub
End Class
