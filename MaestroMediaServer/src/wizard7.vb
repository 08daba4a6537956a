''' <summary>
''' Reports the user's choice to MMS.wizardEnd, passing True for OK and False for Cancel, then
''' closes the form.
''' </summary>
Public Class wizard7

    Private Sub okbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okbut.Click
        MMS.wizardEnd(True)
        Me.Close()
    End Sub

    Private Sub cancelbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelbut.Click
        MMS.wizardEnd(False)
        Me.Close()
    End Sub

End Class
