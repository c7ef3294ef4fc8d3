''' <summary>
''' Checks that the started main form is visible and that its grid began with exactly one row: node
''' 3, index 0x1008, type String, read-only.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub StartShowsMainWindowWithBeginnerRow()
        UI.Run(Sub() Assert.True(UI.Main().Visible))
        Assert.Equal(1, UI.StartRows.Count)
        Dim row = UI.StartRows(0)
        Assert.Equal("3", CStr(row(CANOpener.MainForm.DGVColumns.Node)))
        Assert.Equal("0x1008", row(CANOpener.MainForm.DGVColumns.Index))
        Assert.Equal("String", row(CANOpener.MainForm.DGVColumns.Type))
        Assert.Equal("RO", row(CANOpener.MainForm.DGVColumns.Access))
    End Sub

End Class
