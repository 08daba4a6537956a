' OK calls MMS.wizardSave_Startup and Cancel calls MMS.wizardShowLibraryLoad; either button then
' closes the form.
Imports DeployLX.Licensing.v3
Public Class wizard6

    Private Sub wizard6_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


    End Sub

    Private Sub okbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okbut.Click
        MMS.wizardSave_Startup()
        Me.Close()

    End Sub

    Private Sub cancelbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelbut.Click
        ' Cancel skips wizardSave_Startup but still calls wizardShowLibraryLoad before closing.
        MMS.wizardShowLibraryLoad()
        Me.Close()
    End Sub
End Class
