''' <summary>Each example program's Form1 driving HostLink_1 against the stand-in PLC.</summary>
Public Class ExampleTests
    Inherits UiTest

    Private Shared Sub ConnectsReadsWritesAndDisconnects(ByVal form As Form)
        form.Show()
        Dim find As Func(Of String, Control) = Function(name) form.Controls.Find(name, True)(0)
        Dim link As HostLink_ = CType(find("HostLink_1"), HostLink_)
        Dim grid As DataGridView = CType(find("DataGridView1"), DataGridView)
        Using plc As New Plc("serial")
            LinkTests.FillMemory(plc)
            link.LoadSettings_ = LinkTests.Project(LinkTests.SerialNetwork(plc))
            CType(find("Button24"), Button).PerformClick()
            Assert.True(WaitFor(Function() grid.RowCount = 12 AndAlso CStr(grid.Rows(11).Cells(6).Value) = "42"))
            Assert.False(find("Button24").Enabled)
            Assert.True(find("Button25").Enabled)

            ' a value typed in the Write Value column is written to the PLC
            grid.CurrentCell = grid.Rows(0).Cells(7)
            grid.Rows(0).Cells(7).Value = "77"
            ' The form's own CellEndEdit handler is called, as after a user edits the Write Value
            ' cell.
            CallPrivate(form, "DataGridView1_CellEndEdit", grid, New DataGridViewCellEventArgs(7, 0))
            Assert.True(WaitFor(Function() CStr(grid.Rows(0).Cells(6).Value) = "77"))
            ' 77 is hex 4D, so D 100 now answers 004D.
            Assert.Equal("004D", plc.Send("get D 100"))

            CType(find("Button25"), Button).PerformClick()
            Assert.True(find("Button24").Enabled)
            Assert.False(link.Connect_)
        End Using
        form.Close()
    End Sub

    <Fact>
    Public Sub Vb2008ExampleDrivesTheLink()
        ' Both example programs go through the same steps.
        ConnectsReadsWritesAndDisconnects(New Vb2008HostLinkExample.Form1())
    End Sub

    <Fact>
    Public Sub Vb2005ExampleDrivesTheLink()
        ConnectsReadsWritesAndDisconnects(New Vb2005HostLinkExample.Form1())
    End Sub

End Class
