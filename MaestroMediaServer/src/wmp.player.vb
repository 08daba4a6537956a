Imports WMPLib

Partial Module wmp

    Partial Public Class playerfunctions
        Public spot_rtng As Hashtable

#Region "Public Member Functions"

        ''''''' API ''''''
        Public Function setRating(ByVal sngid As String, ByVal rt As String) As String
            ' Errors are skipped; an id that matches no track reports failure.
            On Error Resume Next

            Dim retdata As String = ""

            Dim rtng As Integer = 0

            ' WMP stores UserRating on a 0-99 scale, so 0-5 stars map to 0, 1, 25, 50, 75, 99; any
            ' other value leaves 0.
            If rt = 0 Then
                rtng = 0
            ElseIf rt = 1 Then
                rtng = 1
            ElseIf rt = 2 Then
                rtng = 25
            ElseIf rt = 3 Then
                rtng = 50
            ElseIf rt = 4 Then
                rtng = 75
            ElseIf rt = 5 Then
                rtng = 99
            End If

            Dim song As IWMPMedia = getSongById(sngid)
            If song Is Nothing Then Return "&sendstatus=failure"

            song.setItemInfo("UserRating", rtng.ToString)
            ' The cache keeps the star value as given, not the 0-99 value written to the player.
            spot_rtng(sngid) = rt


            retdata = "&sendstatus=success"

            Return retdata
        End Function

        ''' <summary>
        ''' This function will change the current posotion of the player and play at that position.
        ''' </summary>
        ''' <param name="ps">position to move the player to before playing at that position.</param>
        ''' <returns>Page data</returns>
        Public Function setPlayerPosition(ByVal ps As String) As String
            On Error Resume Next
            If Not IsNumeric(ps) Then Return "&sendstatus=failure"

            ' currentPosition is in seconds.
            itapp.controls.currentPosition = CDbl(ps)

            itapp.controls.play()

            Dim retdata As String = "&sendstatus=success"

            Return retdata
        End Function

        ''' <summary>
        ''' Return the running status (0 = running, 1 = not running)
        ''' </summary>
        ''' <returns>Page Data</returns>
        Public Function isRunning() As String
            On Error Resume Next

            Dim retdata As String = ""

            'Find the WMP App and bring it to focus.
            FindWindow()

            'Check if 'Window Media Player' is in the current window list and return the result
            Dim procCol() As Process = Process.GetProcessesByName("Wmplayer")
            ' 0 means running and 1 means not running, which is the reverse of a true/false flag.
            If procCol.Length > 0 Then
                retdata = "&running=0"
            Else
                retdata = "&running=1"
            End If

            Return retdata
        End Function

#End Region

    End Class


End Module
