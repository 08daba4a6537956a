Imports System.Net
Public Class UPDATER
    ''' <summary>
    ''' Holds the last version string read by checkVersion. It starts empty, so the first check
    ''' always counts as a change.
    ''' </summary>
    Dim foundversion As String
    Dim timer As Timer
    Public Sub New()
        foundversion = ""
    End Sub
    ''' <summary>
    ''' When delayed is False and updates are enabled, this checks once right away and then repeats
    ''' every 30 minutes. When delayed is True, nothing starts until start() is called.
    ''' </summary>
    Public Sub New(ByVal delayed As Boolean)
        foundversion = ""
        On Error Resume Next

        ' Errors are skipped here because of On Error Resume Next, such as a missing showupdate
        ' setting. In that case construction continues without any checking.
        If My.Settings("showupdate") = True Then
            If delayed = False Then


                checkVersion(New Object, New System.EventArgs)
                timer = New Timer
                ' checkVersion takes (Object, EventArgs), which lets it serve both as a Tick
                ' handler and as a direct call.
                AddHandler timer.Tick, AddressOf Me.checkVersion
                timer.Interval = 1800000 '30 min
                timer.Start()

            End If
        End If


    End Sub
    Public Sub start()
        On Error Resume Next
        If My.Settings("showupdate") = True Then
            checkVersion(New Object, New System.EventArgs)
            timer = New Timer
            AddHandler timer.Tick, AddressOf Me.checkVersion
            timer.Interval = 1800000 '30 min
            timer.Start()
        End If
    End Sub
    Private Sub checkVersion(ByVal myObject As Object, ByVal myEventArgs As EventArgs)
        Try
            If My.Settings("showupdate") = True Then

                Dim v As String = getNewVersion()

                If v <> foundversion Then
                    foundversion = v

                    Dim newversion As String = ""

                    Try

                        Dim compversion As Version = Reflection.Assembly.GetExecutingAssembly().GetName().Version
                        newversion = compversion.ToString()

                    Catch ex As Exception

                    End Try

                    ' An empty newversion means the running assembly's version could not be read,
                    ' so no prompt is shown.
                    If newversion <> v And newversion <> "" Then

                        showUpdateScreen()
                    End If
                End If

            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub showUpdateScreen()

        updateshow.Show()

    End Sub
    ''' <summary>
    ''' This starts from the running assembly's version. If the request fails, or returns an empty
    ''' first line, the result equals the local version and no update screen appears.
    ''' </summary>
    Private Function getNewVersion() As String
        Dim v As String = ""

        Try

            Dim compversion As Version = Reflection.Assembly.GetExecutingAssembly().GetName().Version
            v = compversion.ToString()

        Catch ex As Exception

        End Try
        Try
            Dim uri As New Uri(My.Settings.updateaddress)
            Dim Request As HttpWebRequest = WebRequest.Create(uri)
            Request.Timeout = 5000
            Dim Response As HttpWebResponse = Request.GetResponse()
            Dim Reader As New System.IO.StreamReader(Response.GetResponseStream())

            Dim Condition As String = ""
            ' Only the first line of the response is used as the version string.
            Condition = Reader.ReadLine()
            Reader.Close()
            Response.Close()
            Request.Abort()
            If Condition <> "" Then
                Condition = Trim(Replace(Replace(Condition, vbCrLf, ""), vbTab, ""))
                Condition = Replace(Condition, vbCrLf & vbCrLf, "")
                v = Condition

            End If
        Catch ex As Exception

        End Try
        Return v

    End Function
    Private Sub RemoveMenuItems(ByVal window As IntPtr)
        ' The value 1024 makes RemoveMenu treat count - 1 as a position, so the last item of the
        ' window's system menu is removed.
        Dim removeFlag As Integer = 1024
        Dim blnFlag As Integer = 2
        Dim menu As IntPtr = Base.GetSystemMenu(window, 0)
        Dim count As Integer = Base.GetMenuItemCount(menu)
        Base.RemoveMenu(menu, count - 1, blnFlag Or removeFlag)
        Base.DrawMenuBar(window)
    End Sub
End Class


''' <summary>
''' Holds the user32 declarations used by RemoveMenuItems.
''' </summary>
Public Class Base

    Declare Function RemoveMenu Lib "user32" Alias "RemoveMenu" _
    (ByVal systemMenu As Integer, ByVal itemPosition As Integer, ByVal Flag As Integer) As Integer

    Declare Function GetSystemMenu Lib "user32" Alias "GetSystemMenu" _
    (ByVal systemMenu As Integer, ByVal revert As Integer) As Integer

    Declare Function GetMenuItemCount Lib "user32" Alias "GetMenuItemCount" _
    (ByVal systemMenu As Integer) As Integer

    Declare Function DrawMenuBar Lib "user32" Alias "DrawMenuBar" _
    (ByVal currentWindow As Integer) As Integer

End Class
