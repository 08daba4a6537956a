''' <summary>
''' The certificate-list control on a form, as a form would use it, with a certificate file the
''' test makes with openssl.
''' </summary>
Public Class CertificateListTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own form, control and certificate, because xUnit builds a new instance of
    ''' the class for every test and calls Dispose after it.
    ''' </summary>
    Private ReadOnly form As New Form()
    Private ReadOnly list As New AxCertificateList()
    ''' <summary>
    ''' The private key is written beside the certificate, at the same path plus .key, and Dispose
    ''' deletes both files.
    ''' </summary>
    Private ReadOnly file As String = Path.Combine(Path.GetTempPath(), "mms-example.pem")
    Private ReadOnly made As X509Certificate2

    Public Sub New()
        ' openssl makes a self-signed certificate with the common name Example-Server, valid for
        ' two days, and -nodes leaves its key unencrypted. Standard error is read to its end
        ' before WaitForExit, so the child process cannot block on a full pipe.
        Dim p As Process = Process.Start(New ProcessStartInfo("openssl", "req -x509 -newkey rsa:2048 -nodes -keyout " & file & ".key -out " & file & " -subj /CN=Example-Server -days 2") With {.UseShellExecute = False, .RedirectStandardError = True})
        p.StandardError.ReadToEnd()
        p.WaitForExit()
        ' This certificate, read back from the PEM file, is the one the tests add to the store and
        ' whose serial number they compare against.
        made = New X509Certificate2(file)
        form.Controls.Add(list)
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
        IO.File.Delete(file)
        IO.File.Delete(file & ".key")
    End Sub

    Private Function Names() As String()
        ' The names are read through the control's Certificates collection each time, so every
        ' assertion sees what the control lists at that moment.
        Return list.Certificates.Cast(Of Certificate)().Select(Function(c) c.Name).ToArray()
    End Function

    <Fact>
    Public Sub AStoresCertificatesAreListed()
        ' The certificate goes into a current-user store named MMS-Test. The Finally block removes
        ' it again, so the store is left as it was found even when an assertion fails.
        Dim store As New X509Store("MMS-Test", StoreLocation.CurrentUser)
        store.Open(OpenFlags.ReadWrite)
        store.Add(made)
        store.Close()
        list.StoreLocation = StoreLocationConstants.locationCurrentUser
        list.StoreName = "MMS-Test"
        Try
            Assert.Contains("Example-Server", Names())
            ' Switching StoreName to a store with nothing in it empties the list, which shows that
            ' the list follows the store name.
            list.StoreName = "MMS-Empty"
            Assert.Empty(Names())
        Finally
            store.Open(OpenFlags.ReadWrite)
            store.Remove(made)
            store.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AFileIsLoadedFoundAndSelected()
        ' Starting from the empty store means the one name that gets listed can only come from the
        ' loaded file.
        list.StoreName = "MMS-Empty"
        list.Load(file)
        Assert.Equal({"Example-Server"}, Names())
        Dim found As Certificate = Nothing
        ' Find fills found by reference. A matching serial number returns the made certificate,
        ' while the unknown name two lines below leaves found as Nothing.
        list.Find("Example-Server", StoreLocationConstants.locationCurrentUser, "Example-Server", made.SerialNumber, found)
        Assert.Equal(made.SerialNumber, found.SerialNumber)
        list.Find("Example-Server", StoreLocationConstants.locationCurrentUser, "Someone Else", "", found)
        Assert.Null(found)
        ' A certificate without key usage extensions is listed under any filter.
        list.KeyUsageSelect = KeyUsageConstants.usageServerAuthentication
        Assert.Single(Names())
        Dim clicks As Integer = 0
        AddHandler list.ClickEvent, Sub(s, e) clicks += 1
        ' Setting SelectedIndex raises ClickEvent once. An index past the single entry throws, and
        ' Refresh clears the selection back to -1.
        list.SelectedIndex = 0
        Assert.Equal(0, list.SelectedIndex)
        Assert.Equal(1, clicks)
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() list.SelectedIndex = 1)
        list.Refresh()
        Assert.Equal(-1, list.SelectedIndex)
    End Sub

    <Fact>
    Public Sub TheControlsEventsReachTheFormsHandlers()
        Dim seen As New List(Of String)
        AddHandler list.DblClick, Sub(s, e) seen.Add("double")
        AddHandler list.RightClick, Sub(s, e) seen.Add("right")
        AddHandler list.KeyDownEvent, Sub(s, e) seen.Add("key " & e.keyCode & " " & e.shift)
        ' The control's private eventMulticaster field is read by reflection, so its event
        ' interface can be called directly, without real mouse or key input.
        Dim events As _ICertificateListEvents = CType(GetType(AxCertificateList).GetField("eventMulticaster", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(list), _ICertificateListEvents)
        events.DblClick()
        events.RightClick()
        events.KeyDown(13, 1)
        ' The handlers run in call order, and KeyDown's two numbers arrive as keyCode and shift.
        Assert.Equal({"double", "right", "key 13 1"}, seen.ToArray())
    End Sub
End Class
