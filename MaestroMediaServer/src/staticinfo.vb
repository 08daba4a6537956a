' Converts string lists and Hashtables to and from XML text, and reads and writes a flat key/value
' text file at varoutfile. Before XmlSerializer sees a Hashtable, it is flattened into a List(Of
' String) of "key^^^^^value" entries. Each Serialize function therefore pairs with its matching
' Deserialize function, which splits those entries back apart. The text file is loaded by readFile
' into the module-level fileinfo array, and readVar then scans that array.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

Module staticinfo
  ''' <summary>
  ''' Holds the lines of varoutfile from the last readFile call that found the file; readVar reads
  ''' from it.
  ''' </summary>
  Private fileinfo() As String
    Public Function SerializeList(ByVal obj As List(Of String)) As String
        ' The serializer is built from the runtime type of obj, so obj must not be Nothing.
        Dim xs As XmlSerializer = New XmlSerializer(obj.[GetType]())
        Dim writer As StringWriter = New StringWriter()
        Dim xwriter As XmlTextWriter = New XmlTextWriter(writer)

        xs.Serialize(xwriter, obj)
        xwriter.Close()
        Return writer.ToString
    End Function
    Public Function SerializeHash(ByVal obj As Hashtable) As String


        Dim entries As New List(Of String)
        entries.Clear()
        Dim xs As XmlSerializer = New XmlSerializer(entries.[GetType]())

        Dim writer As System.IO.StringWriter = New System.IO.StringWriter()
        Dim xwriter As XmlTextWriter = New XmlTextWriter(writer)
        Dim t As String = ""
        Dim d As String = ""
        For Each t In obj.Keys
            ' Each value is treated as a list whose items are joined with "%%%%%"; for example,
            ' key "a" with items "x" and "y" becomes "a^^^^^x%%%%%y".
            entries.Add(t & "^^^^^" & Join(obj.Item(t).ToArray, "%%%%%"))
        Next

        xs.Serialize(xwriter, entries)
        xwriter.Close()
        Return writer.ToString
    End Function
    Public Function SerializeArtHash(ByVal obj As Hashtable) As String


        Dim entries As New List(Of String)
        entries.Clear()
        Dim xs As XmlSerializer = New XmlSerializer(entries.[GetType]())

        Dim writer As System.IO.StringWriter = New System.IO.StringWriter()
        Dim xwriter As XmlTextWriter = New XmlTextWriter(writer)
        Dim t As String = ""
        Dim d As String = ""
        For Each t In obj.Keys
            ' Unlike SerializeHash, the value is appended as a single string, which
            ' DeserializeArtHash reads back unchanged.
            entries.Add(t & "^^^^^" & obj.Item(t))
        Next

        xs.Serialize(xwriter, entries)
        xwriter.Close()
        Return writer.ToString
    End Function
    Public Function DeserializeList(ByVal obj As String) As List(Of String)
        Dim entries As New List(Of String)
        entries.Clear()
        Try
            ' Empty input skips deserialization, and any failure is only logged, so the caller
            ' gets an empty list in both cases.
            If Len(obj) > 0 Then
                Dim xs As XmlSerializer = New XmlSerializer(GetType(List(Of String)))

                Dim reader As System.IO.StringReader = New System.IO.StringReader(obj)
                entries = CType(xs.Deserialize(reader), List(Of String))
            End If
        Catch ex As Exception
            appdebug("Error in Deserializing a List")
        End Try
        Return entries
    End Function
    Public Function DeserializeHash(ByVal obj As String) As Hashtable
        Dim table As New Hashtable
        Dim entries As New List(Of String)
        table.Clear()
        Try
            If Len(obj) > 0 Then
                Dim xs As XmlSerializer = New XmlSerializer(GetType(List(Of String)))

                Dim reader As System.IO.StringReader = New System.IO.StringReader(obj)
                entries = CType(xs.Deserialize(reader), List(Of String))

            End If
            Dim i As String = ""
            Dim d As String = ""
            For Each i In entries
                Dim t() As String = Split(i, "^^^^^")
                ' An entry is kept only if it splits into exactly two parts, so a key or value
                ' containing "^^^^^" causes the entry to be skipped.
                If UBound(t) = 1 Then
                    Dim j As String = t(0)
                    Dim k As String = t(1)
                    Dim values As New List(Of String)
                    values.Clear()
                    ' Splitting an empty value still yields one empty string, so that key maps to
                    ' a one-item list.
                    For Each d In Split(k, "%%%%%")
                        values.Add(d)
                    Next
                    ' Hashtable.Add throws on a duplicate key; the Catch below then returns the
                    ' table holding only the entries added before it.
                    table.Add(j, values)
                End If
            Next
        Catch ex As Exception
            appdebug("Error in Deserializing a Hash")
        End Try
        Return table
    End Function
    Public Function DeserializeArtHash(ByVal obj As String) As Hashtable
        Dim table As New Hashtable
        Dim entries As New List(Of String)
        table.Clear()
        Try
            If Len(obj) > 0 Then
                Dim xs As XmlSerializer = New XmlSerializer(GetType(List(Of String)))

                Dim reader As System.IO.StringReader = New System.IO.StringReader(obj)
                entries = CType(xs.Deserialize(reader), List(Of String))

            End If
            Dim i As String = ""
            Dim d As String = ""
            For Each i In entries
                Dim t() As String = Split(i, "^^^^^")
                If UBound(t) = 1 Then
                    Dim j As String = t(0)
                    Dim k As String = t(1)

                    table.Add(j, k)
                End If
            Next
        Catch ex As Exception
            appdebug("Error in Deserializing a Hash")
        End Try
        Return table
    End Function
  Public Sub writeFile(val As String) 'just wipes out the file or creates a new file if the file already does not exist
    System.IO.File.WriteAllText(varoutfile, val)
  End Sub
  Public Function readFile() As Boolean
    If IO.File.Exists(varoutfile) Then
      ' If the file does not exist, fileinfo keeps whatever an earlier call loaded, and the result
      ' reflects that.
      fileinfo = IO.File.ReadAllLines(varoutfile)
    End If

    If fileinfo IsNot Nothing AndAlso fileinfo.Length > 0 Then
      Return True
    Else
      Return False
    End If
  End Function
  Public Function readVar(ByVal key) ' you must use the readFile function BEFORE using this function. Readfile holds the variables in memory
    Dim v
    Dim val As Object = ""
    If UBound(fileinfo) >= 0 Then
      For Each line As Object In fileinfo
        ' A line with more than one "||||||||||" splits into more than two parts and is ignored
        ' below.
        v = Split(line, "||||||||||")
        If IsArray(v) = True Then
          If UBound(v) = 1 Then
            ' The loop does not stop at a match, so when a key appears on several lines the last
            ' one wins; if no line matches, "" is returned.
            If v(0) = key Then
              val = v(1)
            End If
          End If
        End If
      Next
    End If
    Return val
  End Function
End Module
