''' <summary>
''' Covers loading, saving and clearing the grid and its column sizing; file tests answer the file
''' dialog with a fresh temporary path.
''' </summary>
Public Class TableTests
    Private Shared Function NewFile() As String
        ' A GUID name keeps each file apart.
        Return Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".txt")
    End Function

    <Fact>
    Sub LoadDataPutsEachLineInARowOfItsOwnOverTheEarlierTable()
        Dim file As String = NewFile()
        IO.File.WriteAllLines(file, {"1 First St", "", "3 Third St"})
        Using form As Form1 = Open()
            Fill(form, {"9 Old St", 1.5, 2.5}, {}, {}, {}, {"8 Old St"})
            ' Set before the click, since PerformClick blocks while the dialog is open and the
            ' timer answers it from within.
            AnswerDialog(file)
            form.btnLoad.PerformClick()
            ' The five prefilled rows give way to the file's three lines, blank included, plus the
            ' grid's new row.
            Assert.Equal({"1 First St", "", "3 Third St", Nothing}, form.dgvAddrs.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value))
            Assert.Null(form.dgvAddrs.Rows(0).Cells(1).Value)
        End Using
    End Sub

    <Fact>
    Sub SaveResultsWritesARowForEachAddress()
        Dim file As String = NewFile()
        Using form As Form1 = Open()
            Fill(form, {"500 Market St, Suite 2", -122.5, 37.75}, {}, {"1 Nowhere Rd", -9999.0, -9999.0})
            AnswerDialog(file)
            form.btnSave.PerformClick()
        End Using
        ' Each address is quoted, -9999.0 is written as -9999, and the blank row gives no line.
        Assert.Equal({"Address,Longitude,Latitude", """500 Market St, Suite 2"",-122.5,37.75", """1 Nowhere Rd"",-9999,-9999"}, IO.File.ReadAllLines(file))
    End Sub

    <Fact>
    Sub ClearTableLeavesOneEmptyRow()
        Using form As Form1 = Open()
            Fill(form, {"500 Market St", -122.5, 37.75}, {})
            form.btnClear.PerformClick()
            Assert.Equal(1, form.dgvAddrs.RowCount)
            Assert.Null(form.dgvAddrs.Rows(0).Cells(0).Value)
            Assert.Null(form.dgvAddrs.Rows(0).Cells(1).Value)
        End Using
    End Sub

    <Fact>
    Sub ResizingGivesTheAddressColumnTheWidthThatTheFormLeaves()
        Using form As Form1 = Open()
            form.Width = 600
            ' At width 600 the address column is 389 wide.
            Assert.Equal(form.Width - 211, form.dgvAddrs.Columns(0).Width)
        End Using
    End Sub
End Class
