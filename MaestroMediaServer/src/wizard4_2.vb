''' <summary>
''' Saves through MMS.wizardSave_Shortcut1_2 when OK is clicked, then closes.
''' </summary>
Public Class wizard4_2
    Private Sub okbut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles okbut.Click
        MMS.wizardSave_Shortcut1_2()
        Me.Close()
    End Sub

End Class
