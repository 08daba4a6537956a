''' <summary>
''' Edits one server address given as "ip:port" and looks up its server name through servercheck.
''' The test button shows the lcirc indicator and asks servercheck to report back through setName.
''' The testing flag stops a second test from starting before the first one answers. OK passes the
''' lookup and the original ip and port to the servers form, then closes this form.
''' </summary>
Public Class editserver
    Inherits System.Windows.Forms.Form

    Dim testing As Boolean = False
    Dim sc As servercheck
    Public olditm As String = ""
    Dim oldip As String = ""
    Dim oldport As String = ""

    Public Sub showOldItem(ByVal itm As String)
        olditm = itm
        ' Expects an "ip:port" string, and br(1) throws if there is no colon; any text after a
        ' second colon is ignored.
        Dim br() As String = Split(olditm, ":")
        ip.Text = br(0)
        port.Text = br(1)
        oldip = br(0)
        oldport = br(1)
    End Sub

    Private Sub editserver_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        lcirc.Active = True
        lcirc.Hide()
    End Sub

    Private Sub okbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okbut.Click
        On Error Resume Next
        ' If either field is empty, no lookup runs and control goes back to servers.
        If ip.Text <> "" And port.Text <> "" Then
            closeAndGetServerName()
        Else
            servers.Show()
            Me.Close()
        End If
    End Sub

    Private Sub cancelbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelbut.Click
        On Error Resume Next
        servers.Show()
        Me.Close()
    End Sub

    Private Sub ip_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ip.TextChanged
        ' Editing either field clears the shown name, so the name always matches the current
        ' address.
        servername.Text = ""
    End Sub

    Private Sub port_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles port.TextChanged
        servername.Text = ""
    End Sub

    Private Sub testbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles testbut.Click
        On Error Resume Next
        servername.Text = ""
        lcirc.BringToFront()
        lcirc.Show()
        getServerName()
    End Sub

    Private Sub closeAndGetServerName()
        servers.Show()
        servers.BringToFront()
        ' servers is set to wait before the background lookup starts, because it receives the
        ' result after this form has closed.
        servers.waitOnName()
        servers.oldip = oldip
        servers.oldport = oldport
        sc = New servercheck()
        sc.getServerNameInBackground(ip.Text, port.Text, servers)
        Me.Close()
    End Sub

    Private Sub getServerName()
        ' Only setName clears testing, so a lookup that never calls back leaves further tests
        ' blocked.
        If Not testing Then
            testing = True
            Try
                If ip.Text <> "" And port.Text <> "" Then
                    sc = New servercheck()
                    sc.getServerName(ip.Text, port.Text, Me)
                Else
                    setName("No Server Found")
                End If
            Catch ex As Exception
                Err.Clear()
                setName("No Server Found")
            End Try
        End If
    End Sub

    Public Sub setName(ByVal nm As String)
        ' servercheck answers from its worker and timer threads.
        If InvokeRequired Then
            Invoke(New Action(Of String)(AddressOf setName), nm)
            Return
        End If
        Try
            ' Releasing sc and resetting testing lets the next test run.
            sc = Nothing
            servername.Text = nm
            lcirc.Hide()
            lcirc.SendToBack()
            testing = False
        Catch ex As Exception
            testing = False
        End Try
    End Sub
End Class
