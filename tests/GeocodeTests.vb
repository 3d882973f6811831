''' <summary>
''' Drives geocoding through the main form, placing addresses with Fill and waiting with Pump, which
''' keeps the message loop running. Two tests click btnGeocode and check which rows get coordinates;
''' the third calls LocateAddress directly and counts OnDataReceived reports.
''' </summary>
Public Class GeocodeTests
    <Fact>
    Sub GeocodeFillsEachAddressSkipsBlankRowsAndMarksFailures()
        Using form As Form1 = Open()
            Fill(form, {"500 Market St"}, {}, {"1 Nowhere Rd"})
            form.txtCityState.Text = "San Francisco, CA"
            form.btnGeocode.PerformClick()
            ' Load and Clear stay disabled until the run ends; Pump waits up to five seconds for
            ' that.
            Assert.False(form.btnClear.Enabled)
            Assert.False(form.btnLoad.Enabled)
            Assert.True(Pump(Function() form.btnClear.Enabled))
            Assert.True(form.btnLoad.Enabled)
            Dim rows As DataGridViewRowCollection = form.dgvAddrs.Rows
            Assert.Equal(-122.4023, CDbl(rows(0).Cells(1).Value), 6)
            Assert.Equal(37.7882, CDbl(rows(0).Cells(2).Value), 6)
            ' The blank middle row stays empty, yet the row after it is still processed.
            Assert.Null(rows(1).Cells(1).Value)
            Assert.Null(rows(1).Cells(2).Value)
            Assert.Equal(-9999.0, rows(2).Cells(1).Value)
            Assert.Equal(-9999.0, rows(2).Cells(2).Value)
        End Using
    End Sub

    <Fact>
    Sub ABlankFirstRowEndsTheRunWithoutARequest()
        Using form As Form1 = Open()
            Fill(form, {}, {"500 Market St"})
            form.txtCityState.Text = "San Francisco, CA"
            form.btnGeocode.PerformClick()
            ' With one second given, False means no coordinates appeared for the later row.
            Assert.False(Pump(Function() form.dgvAddrs.Rows(1).Cells(1).Value IsNot Nothing, 1))
            Assert.True(form.btnClear.Enabled)
        End Using
    End Sub

    <Fact>
    Sub LocateAddressRefusesAnEmptyAddressAndReportsNothing()
        Using form As Form1 = Open()
            Dim reports As Integer = 0
            AddHandler GeocoderOf(form).OnDataReceived, Sub(xy) reports += 1
            Assert.False(GeocoderOf(form).LocateAddress(""))
            Assert.False(Pump(Function() reports > 0, 1))
        End Using
    End Sub
End Class
