Imports dalritix.IO.Forms

Public Class frmTextBoxTests

    <Fact>
    Public Sub positionIsRestoredAfterCloseAndReopen()
        Dim first As New frmTextBox
        first.Show()
        ' Bounds set after Show and before Close must be restored when a new instance of the form
        ' is shown.
        first.Bounds = New Rectangle(123, 77, 310, 260)
        first.Close()

        Dim again As New frmTextBox
        again.Show()
        Assert.Equal(New Rectangle(123, 77, 310, 260), again.Bounds)
        again.Close()
    End Sub

End Class
