' Shared helpers for arrays, logging, text, album art and option lists. Most functions run under
' On Error Resume Next, so a failing statement is skipped and the function returns whatever it had
' assigned by then. Each resize routine computes a target size for a fixed square box and passes
' it to ImageResize or ImageResizeWithBorder. Those make a thumbnail and save it as JPEG.
' cropName, unCropName and addBackName move a leading "The" to the end of a name and back.
Imports System.Web
Imports System.IO
Imports WMPLib
Module misc
	''' <summary>
	''' IsArray is False for Nothing, so Nothing reports empty; otherwise the result depends on
	''' whether UBound raised an error. Err.Clear keeps that error out of the caller's Err object.
	''' </summary>
	Public Function ArrayIsEmpty(ByVal TheArray As Array) As Boolean
		On Error Resume Next
		Dim nTest1 As Integer
		ArrayIsEmpty = True 'assume array is empty
		If IsArray(TheArray) Then
			nTest1 = UBound(TheArray, 1)
			'if this code is reached, the array is not empty
			ArrayIsEmpty = (Err.Number <> 0)
		End If
		Err.Clear()
	End Function
	Public Function ArrayIsNotEmpty(ByVal TheArray As Array) As Boolean
		On Error Resume Next
		Dim nTest1 As Integer
		ArrayIsNotEmpty = False 'assume array is empty
		If IsArray(TheArray) Then
			nTest1 = UBound(TheArray, 1)
			'if this code is reached, the array is not empty
			ArrayIsNotEmpty = (Err.Number = 0)
		End If
		Err.Clear()
	End Function
    ''' <summary>
    ''' Bubble sort in place: each outer pass moves the largest remaining item up to index Col + 1.
    ''' Arrays are reference types, so the caller's array is reordered too. For {"c","a","b"}, the
    ''' Col = 1 pass gives a,c,b and then a,b,c.
    ''' </summary>
    Public Function arrSort(ByVal myArray As Array) As String()
        On Error Resume Next
        Dim tmpValue As String
        Dim tmpIndex As Integer
        Dim Col As Integer
        If ArrayIsEmpty(myArray) Then
        ElseIf UBound(myArray, 1) < 1 Then
            'just one element, sort is not needed
        Else
            For Col = UBound(myArray) - 1 To 0 Step -1
                For tmpIndex = 0 To Col
                    If myArray(tmpIndex) > myArray(tmpIndex + 1) Then
                        tmpValue = myArray(tmpIndex + 1)
                        myArray(tmpIndex + 1) = myArray(tmpIndex)
                        myArray(tmpIndex) = tmpValue
                    End If
                Next tmpIndex
            Next Col
        End If
        arrSort = myArray
        Err.Clear()
    End Function
	Public Sub LOG(ByVal logmsg As String)
		On Error Resume Next
		If HSPI.LOGGING_ENABLED Then
			HSPI.appdebug(logmsg)
		End If
	End Sub
	Public Function decode(ByVal sText As String) As String
		On Error Resume Next
		Dim i As Integer '(Micorsoft)WAS LONG
		Dim sResult As String = ""
		' DECODE HTML INFORMATION FROM sTEXT
		sText = Replace(sText, "%E2%80%99", "'")
		sText = Replace(sText, "%3A", ":")
		sText = Replace(sText, "&quot;", """")
		' Note: Replace &quot; before "
		sText = Replace(sText, "&lt;", "<")
		sText = Replace(sText, "&gt;", ">")
		' &amp; is replaced after &lt; and &gt;, so "&amp;lt;" ends as "&lt;" rather than "<".
		sText = Replace(sText, "&amp;", "&")
		sText = Replace(sText, "&nbsp;", " ")
		' Only decimal entities from 1 to 255 are handled, each through Chr, so "&#39;" becomes an
		' apostrophe. Codes above 127 map through the system ANSI code page.
		For i = 1 To 255
			sText = Replace(sText, "&#" & i & ";", Chr(i))
		Next
		sResult = sText
		Return sResult
	End Function
	Public Function encode(ByVal val As String) As String
		On Error Resume Next
		Dim encoded As String = ""
		' HttpUtility.UrlEncode writes spaces as "+" and reserved characters as %XX, so "a b&c"
		' becomes "a+b%26c".
		encoded = System.Web.HttpUtility.UrlEncode(val)
		Return encoded
	End Function

	Public Function filecode(ByVal val As String) As String
		On Error Resume Next
		Dim code As String = ""
		Dim i As Integer '(Micorsoft)WAS LONG
		' Keeps Unicode letters and digits only, so "AC/DC: Live!" becomes "ACDCLive".
		For i = 0 To val.Length - 1
			If Char.IsLetterOrDigit(val.Chars(i)) = True Then
				code = code & val.Chars(i).ToString
			End If

		Next
		Return code
	End Function

	Public Sub removePastImages()
		On Error Resume Next
		Dim files() As String = Directory.GetFiles(HSPI.hs.getAppPath & "\html\homeface\modules\music\_images")
		Dim imgfile As String
		' A delete that fails is skipped and the loop moves on to the next file.
		For Each imgfile In files
			File.Delete(imgfile)
		Next
	End Sub
	''' <summary>
	''' Fits the image within 152 by 152 without keeping its aspect ratio. If both sides are over,
	''' the result is a 152 square. If only one side is over, the other side shrinks by the same
	''' number of pixels, so 100 x 200 becomes 48 x 152, but never below one pixel, so 100 x 300
	''' becomes 1 x 152. Images already inside the box are re-saved at their own size.
	''' </summary>
	Public Sub resizeCurrentImage(ByRef img As System.Drawing.Image, ByVal nm As String)
		On Error Resume Next
		Dim newwidth As Integer
		Dim newheight As Integer
		newwidth = 0
		newheight = 0
		If img.Height > 152 Then
			If img.Width > 152 Then
				newwidth = 152
				newheight = 152
			Else
				newwidth = Math.Max(1, img.Width - (img.Height - 152))
				newheight = 152
			End If
		ElseIf img.Width > 152 Then
			newwidth = 152
			newheight = Math.Max(1, img.Height - (img.Width - 152))
		Else
			newwidth = img.Width
			newheight = img.Height
		End If
		ImageResize(img, newwidth, newheight, nm)
	End Sub
	''' <summary>
	''' Same rule as resizeCurrentImage, with a 65-pixel box: 50 x 100 becomes 15 x 65, and 40 x 200
	''' is held at 1 x 65.
	''' </summary>
	Public Sub resizeNextImage(ByRef img As System.Drawing.Image, ByVal nm As String)
		On Error Resume Next
		Dim newwidth As Integer
		Dim newheight As Integer
		newwidth = 0
		newheight = 0
		If img.Height > 65 Then
			If img.Width > 65 Then
				newwidth = 65
				newheight = 65
			Else
				newwidth = Math.Max(1, img.Width - (img.Height - 65))
				newheight = 65
			End If
		ElseIf img.Width > 65 Then
			newwidth = 65
			newheight = Math.Max(1, img.Height - (img.Width - 65))
		Else
			newwidth = img.Width
			newheight = img.Height
		End If
		ImageResize(img, newwidth, newheight, nm)
	End Sub
	Public Sub resizeLargeImage(ByRef img As System.Drawing.Image, ByVal nm As String)
		On Error Resume Next
		Dim newwidth As Integer
		Dim newheight As Integer
		newwidth = 0
		newheight = 0
		If img.Height > 420 Then
			If img.Width > 420 Then
				newwidth = 420
				newheight = 420
			Else
				newwidth = Math.Max(1, img.Width - (img.Height - 420))
				newheight = 420
			End If
		ElseIf img.Width > 420 Then
			newwidth = 420
			newheight = Math.Max(1, img.Height - (img.Width - 420))
		Else
			' Unlike the other box helpers, this one enlarges an image already inside 420. The
			' longer side becomes 420 and the shorter side grows by the same number of pixels, so
			' 300 x 200 becomes 420 x 320. Both sides are at most 420, so the shorter side stays
			' at least 1.
			If img.Width > img.Height Then
				newwidth = 420
				newheight = 420 - (img.Width - img.Height)
			Else
				newheight = 420
				newwidth = 420 - (img.Height - img.Width)
			End If

		End If
		ImageResizeWithBorder(img, newwidth, newheight, nm)
	End Sub

	''' <summary>
	''' Same rules as resizeLargeImage, with a 120 box: 80 x 60 becomes 120 x 100, and 100 x 150
	''' becomes 70 x 120.
	''' </summary>
	Public Sub resizeMidImage(ByRef img As System.Drawing.Image, ByVal nm As String)
		On Error Resume Next
		Dim newwidth As Integer
		Dim newheight As Integer
		newwidth = 0
		newheight = 0
		If img.Height > 120 Then
			If img.Width > 120 Then
				newwidth = 120
				newheight = 120
			Else
				newwidth = Math.Max(1, img.Width - (img.Height - 120))
				newheight = 120
			End If
		ElseIf img.Width > 120 Then
			newwidth = 120
			newheight = Math.Max(1, img.Height - (img.Width - 120))
		Else
			If img.Width > img.Height Then
				newwidth = 120
				newheight = 120 - (img.Width - img.Height)
			Else
				newheight = 120
				newwidth = 120 - (img.Height - img.Width)
			End If

		End If
		ImageResizeWithBorder(img, newwidth, newheight, nm)
	End Sub
	''' <summary>
	''' Same as resizeCurrentImage, with a 120 box: small images keep their size, and 200 x 100
	''' becomes 120 x 20.
	''' </summary>
	Public Sub resizeCenterscreenImage(ByRef img As System.Drawing.Image, ByVal nm As String)
		On Error Resume Next
		Dim newwidth As Integer
		Dim newheight As Integer
		newwidth = 0
		newheight = 0
		If img.Height > 120 Then
			If img.Width > 120 Then
				newwidth = 120
				newheight = 120
			Else
				newwidth = Math.Max(1, img.Width - (img.Height - 120))
				newheight = 120
			End If
		ElseIf img.Width > 120 Then
			newwidth = 120
			newheight = Math.Max(1, img.Height - (img.Width - 120))
		Else
			newwidth = img.Width
			newheight = img.Height
		End If
		ImageResize(img, newwidth, newheight, nm)
	End Sub
	''' <summary>
	''' The source image stays open for the caller, and only the thumbnail is disposed. The
	''' thumbnail is written to nm as JPEG whatever the file extension.
	''' </summary>
	Public Sub ImageResize(ByRef oImg As System.Drawing.Image, ByVal width As Integer, ByVal height As Integer, ByVal nm As String)
		On Error Resume Next
		Dim oImg2 As System.Drawing.Image
		Dim imgCallBack As New System.Drawing.Image.GetThumbnailImageAbort(AddressOf imagecallback)
		oImg2 = oImg.GetThumbnailImage(width, height, imgCallBack, IntPtr.Zero)
		oImg2.Save(nm, System.Drawing.Imaging.ImageFormat.Jpeg)
		oImg2.Dispose()
	End Sub
	Public Sub ImageResizeWithBorder(ByRef oImg As System.Drawing.Image, ByVal width As Integer, ByVal height As Integer, ByVal nm As String)
		On Error Resume Next
		Dim oImg2 As System.Drawing.Image
		Dim g As System.Drawing.Graphics
		Dim imgCallBack As New System.Drawing.Image.GetThumbnailImageAbort(AddressOf imagecallback)
		oImg2 = oImg.GetThumbnailImage(width, height, imgCallBack, IntPtr.Zero)
		' The 8-pixel pen is centred on the rectangle's edges, so about half of it lands inside
		' the thumbnail. This gives a white frame roughly 4 pixels wide.
		g = Graphics.FromImage(oImg2)
		Using e As Pen = New Pen(Color.White, 8)
			g.DrawRectangle(e, New Rectangle(0, 0, oImg2.Width, oImg2.Height))
		End Using
		g.Dispose()

		oImg2.Save(nm, System.Drawing.Imaging.ImageFormat.Jpeg)
		oImg2.Dispose()
	End Sub
	' this is used as a dummy, but needs to be here.
	Public Function imagecallback() As Boolean
		Return False
	End Function
	''' <summary>
	''' Returns 0 to 1000 inclusive. Delta is 1001 and Rnd is in [0, 1), so iRand stays below 1001,
	''' and Int floors it. Randomize reseeds from the system timer on each call.
	''' </summary>
	Public Function RandomNumber() As Integer
		On Error Resume Next
		Dim Min As Object = 0
		Dim Max As Object = 1000
		Dim intRND As Object
		Dim Delta As Object
		Dim iRand As Object
		Randomize()
		Delta = Max - Min + 1
		iRand = (Delta * Rnd()) + Min
		intRND = Int(iRand)
		Return intRND
	End Function
	Public Function cropName(ByVal stree As String) As String
		On Error Resume Next
		Dim newname As String = ""
		' Matching ignores case, but the suffix is always ", The". "the who" becomes "who, The",
		' "The, Who" becomes "Who, The", and "the " alone is returned unchanged.
		If LCase(stree.Substring(0, 4)) = "the " Then
			If stree.Length > 4 Then
				newname = stree.Substring(4) & ", The"
			Else
				newname = stree
			End If

		ElseIf LCase(stree.Substring(0, 5)) = "the, " Then
			If stree.Length > 5 Then
				newname = stree.Substring(5) & ", The"
			Else
				newname = stree
			End If
		Else
			newname = stree
		End If
		Return newname
	End Function
	Public Function unCropName(ByVal stree As String) As String
		Dim newname As String = ""
		' Running cropName first moves a leading "The" to the end, so both "The Who" and "Who,
		' The" come out as "Who". The suffix test is case-sensitive, so ", THE" stays.
		stree = cropName(stree)
		Try
			If stree.EndsWith(", The") Then
				newname = stree.Substring(0, stree.Length - 5)
			ElseIf stree.EndsWith(", the") Then
				newname = stree.Substring(0, stree.Length - 5)
			Else
				newname = stree
			End If
		Catch ex As Exception
			newname = stree
		End Try

		Return newname
	End Function
	Public Function addBackName(ByVal stree As String) As String
		Dim newname As String = ""

		Try
			' Keeps the case of the article: "Beatles, The" becomes "The Beatles", and "beatles,
			' the" becomes "the beatles".
			If stree.EndsWith(", The") Then
				newname = "The " & stree.Substring(0, stree.Length - 5)
			ElseIf stree.EndsWith(", the") Then
				newname = "the " & stree.Substring(0, stree.Length - 5)
			Else
				newname = stree
			End If
		Catch ex As Exception
			newname = stree
		End Try
		Return newname
	End Function
	Public Function isValidLibraryName(ByVal stree As String) As Boolean
		On Error Resume Next
		Dim isvalid As Boolean = False
		' Only "" and a single space are rejected. Nothing compares equal to "" in VB, and two
		' spaces count as valid.
		If Not stree = "" And Not stree = " " Then
			isvalid = True
		End If
		Return isvalid
	End Function

	Public Function groupSpotOptions(ByVal spl As String) As List(Of Object)
		On Error Resume Next
		Dim cindex As Integer = 0

		Dim playlists As New List(Of Object) ' list of playlists
		Dim templists As New List(Of Object) ' list of playlists including ones that have no names
		Dim tmparr(), sysarr() As String

		' build a list of names to integer references
		' in the order they should appear
		' so this can be passed into groupspotoptions that templates can use
		' all made out of one string
		Dim sn As New List(Of String)

		' initialize the numerical list
		If HSPI.playerselection = "itunes" Then
			' For iTunes, items numbered 5, 6 or 7 come ahead of 1 to 4; every other player uses 1
			' to 7 in order.
			sn.Add("5")
			sn.Add("6")
			sn.Add("7")
			sn.Add("1")
			sn.Add("2")
			sn.Add("3")
			sn.Add("4")
		ElseIf HSPI.playerselection = "wmplayer" Then
            sn.Add("1")
            sn.Add("2")
            sn.Add("3")
            sn.Add("4")
            sn.Add("5")
            sn.Add("6")
            sn.Add("7")
		Else
			sn.Add("1")
			sn.Add("2")
			sn.Add("3")
			sn.Add("4")
			sn.Add("5")
			sn.Add("6")
			sn.Add("7")
		End If
		' add in all the filters,sorters, etc 
		playlists.Clear()
		templists.Clear()
		If spl.Contains("$$$$$") Then
			sysarr = spl.Split("$"c)
			playlists.Add(New List(Of String))
			playlists(cindex).Clear()
			For Each selitem As String In sysarr
				' Splitting on a single "$" leaves empty pieces, and this test skips them along
				' with any item that lacks ":::::".
				If selitem.Contains(":::::") Then
					tmparr = selitem.Split(":"c)
					' An item whose text before its first colon is "2" opens a new group. Group 0
					' therefore holds only items that come before the first such item, and it may
					' stay empty.
					If tmparr(0) = "2" Then
						cindex += 1
						playlists.Add(New List(Of String))
						playlists(cindex).Clear()

					End If
					playlists(cindex).Add(selitem)
				End If
			Next
		Else
			playlists.Add(New List(Of String))

			playlists(0).Add(spl)

		End If
		cindex = 0
		' Each group is rebuilt in sn order by the number after the first ":::::". With iTunes,
		' "2:::::1:::::a$$$$$1:::::6:::::b" gives an empty group 0, then group 1 with the "6" item
		' before the "1" item. An item numbered outside 1 to 7 appears in no output group.
		For Each playlist As List(Of String) In playlists
			templists.Add(New List(Of String))
			templists(cindex).Clear()
			For Each st As String In sn
				For Each ls As String In playlist
					tmparr = Split(ls, ":::::")
					If CInt(tmparr(1)) = CInt(st) Then
						templists(cindex).Add(ls)
					End If
				Next
			Next
			cindex += 1
		Next
		Return templists
	End Function

	' This class determines how the items are sorted. 
	Public Class NumberComparer
		Implements System.Collections.Generic.IComparer(Of String)
		Public Function Compare(ByVal A As String, ByVal B As String) As Integer Implements System.Collections.Generic.IComparer(Of String).Compare
			On Error Resume Next
			Dim atask As Integer
			Dim btask As Integer
			Dim achunk() As String
			Dim bchunk() As String
			Dim result As Integer

			'splits the task name into number and string parts
			achunk = Split(A, "!@#$%^&*()")
			atask = (achunk(0))

			bchunk = Split(B, "!@#$%^&*()")
			btask = (bchunk(0))
			' Orders by the integer before the separator, so 3 sorts before 10, unlike a plain
			' string compare. Equal numbers also give equal strings, so the fallback returns 0 and
			' the text after the separator never affects order. A leading part that fails to
			' convert is skipped and counts as 0.
			result = (atask - btask)
			If result < 0 OrElse result > 0 Then
				Return result
			Else
				Return String.Compare(atask.ToString, btask.ToString)
			End If

		End Function
	End Class
End Module
