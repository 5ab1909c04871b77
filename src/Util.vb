Imports System.Web.UI.WebControls
Imports System.IO
Imports System.Text
Imports System.Management
Imports DiscUtils
Imports DiscUtils.Iso9660

Public Class Util
    Public Shared Function FormatFileSize(ByVal FileSizeBytes As Long) As String
        Dim Val As Decimal = FileSizeBytes
        Dim Increments As Integer = 0
        Dim Sizes() As String = New String() {"B", "KB", "MB", "GB"}

        ' Divides by 1024 while the value is above 1024 and rounds to 2 decimals at each step. For
        ' example, 1536 gives "1.5 KB", but exactly 1024 stays "1024 B".
        While Val > 1024
            Val = Decimal.Round(Val / 1024, 2)
            Increments += 1
            ' Stops at GB, so larger sizes are shown as a GB count above 1024.
            If Increments >= Sizes.Length - 1 Then Exit While
        End While

        Return Val.ToString & " " & Sizes(Increments)
    End Function

    Public Shared Function ProcessLogInfoOld(ByVal LogInfo As String) As List(Of System.Web.UI.WebControls.ListItem)
        Dim strValue As String = LogInfo
        Dim strToFilterOut As String = ":0000"

        While strValue.Contains(strToFilterOut)
            Dim FilterPos As Integer = strValue.IndexOf(strToFilterOut)
            strValue = strValue.Remove(FilterPos - 6, 6 + strToFilterOut.Length)
        End While

        Dim TitleCol As New List(Of System.Web.UI.WebControls.ListItem)
        Dim NewTitlePos As Integer = 0

        While (True)
            Dim FilePos = strValue.IndexOf(" File ", NewTitlePos)
            If FilePos = -1 Then Exit While

            Dim strMKVPos = strValue.IndexOf(".m", FilePos)
            If strMKVPos = -1 Then Exit While
            Dim Nombre As String =
            strValue.Substring(FilePos + " File ".Length, strMKVPos - FilePos - " File ".Length)

            Dim NumeroPista As String =
            CInt(strValue.Substring(strValue.IndexOf("was added as title #", FilePos) + "was added as title #".Length, 3)).ToString
            NewTitlePos = FilePos + " File ".Length

            TitleCol.Add(New ListItem(Nombre, NumeroPista))
        End While

        Return TitleCol
    End Function
    Public Shared Function ProcessLogInfo(ByVal LogInfo As String) As List(Of System.Web.UI.WebControls.ListItem)
        Dim strValue As String = LogInfo
        Dim strToFilterOut As String = ":0000"

        ' Each ":0000" is removed together with the 6 characters before it. Every occurrence
        ' therefore needs at least 6 characters ahead of it, or Remove throws.
        While strValue.Contains(strToFilterOut)
            Dim FilterPos As Integer = strValue.IndexOf(strToFilterOut)
            strValue = strValue.Remove(FilterPos - 6, 6 + strToFilterOut.Length)
        End While

        Dim TitleCol As New List(Of System.Web.UI.WebControls.ListItem)
        Dim NewTitlePos As Integer = 0

        While (True)
            ' Each entry starts at " File ". The name runs up to the next ".m" after that point.
            Dim FilePos = strValue.IndexOf(" File ", NewTitlePos)
            If FilePos = -1 Then Exit While

            Dim strMKVPos = strValue.IndexOf(".m", FilePos)
            If strMKVPos = -1 Then Exit While
            ' This keeps 5 characters from the ".m" onward. ProcessLogInfoOld cuts the name just
            ' before ".m".
            Dim Nombre As String =
            strValue.Substring(FilePos + " File ".Length, strMKVPos - FilePos - " File ".Length + 5)

            ' Reads exactly 3 characters after the next "was added as title #" phrase and converts
            ' them to an integer, so "007" becomes "7". Fewer than 3 characters left makes
            ' Substring throw.
            Dim NumeroPista As String =
            CInt(strValue.Substring(strValue.IndexOf("was added as title #", FilePos) + "was added as title #".Length, 3)).ToString
            ' Moves past the current " File " so the next search finds the following entry.
            NewTitlePos = FilePos + " File ".Length

            TitleCol.Add(New ListItem(Nombre, NumeroPista))
        End While

        Return TitleCol
    End Function


    Public Shared Function GetTitleNumberPosByName(ByVal Name As String, ByVal TitleCol As List(Of ListItem)) As Integer
        ' Returns the Value of the first item whose Text matches. If nothing matches, the Integer
        ' default of 0 is returned.
        For i = 0 To TitleCol.Count - 1
            If TitleCol.Item(i).Text = Name Then
                Return TitleCol.Item(i).Value
            End If
        Next
    End Function

    Public Shared Function TitleContainsName(ByVal Name As String, ByVal TitleCol As List(Of ListItem)) As Boolean
        Dim Found As Boolean = False
        For i = 0 To TitleCol.Count - 1
            If TitleCol.Item(i).Text = Name Then
                Found = True
            End If
        Next

        Return Found
    End Function

    ''' <summary>
    ''' Loads the whole file into memory to find only the first occurrence, as ASCII bytes.
    ''' </summary>
    Function ReplaceBinText(ByVal filename As String, ByVal _SearchFor As String, ByVal _ReplaceWith As String)

        ' Create the streams and byte arrays needed

        Dim stream As New FileStream(filename, FileMode.Open)
        Dim binReader As New BinaryReader(stream)
        Dim binfile As Byte() = binReader.ReadBytes(stream.Length)
        binReader.Close()
        stream.Close()
        ' The text you want to look for is converted into a byte array called searchFor
        ' This is the critical bit, binary to ascii, unicode or whatever you need
        Dim searchFor As Byte() = Encoding.ASCII.GetBytes(_SearchFor)

        ' returns the position of the found byte array in the binary file
        ' If it returns -1, there's no match
        Dim pos As Integer = ByteArraySearch(binfile, searchFor)

        If pos <> -1 Then
            stream = New FileStream(filename, FileMode.Open)
            Dim binWriter As New BinaryWriter(stream, System.Text.Encoding.ASCII)
            ' Write the text
            binWriter.Seek(pos, SeekOrigin.Begin)
            binWriter.Write(Encoding.ASCII.GetBytes(_ReplaceWith))
            binWriter.Close()
            stream.Close()
        End If

        ' Returns True whether or not a match was found.
        Return True

    End Function

    Private Function ByteArraySearch(ByVal SearchIn As Byte(), ByVal SearchFor As Byte()) As Integer

        ByteArraySearch = -1

        ' if searchFor is a null reference mark it as the -1, the array is not found
        ' if searchFor is a zero length array mark it as the -1
        ' if searchIn is a null reference mark it as the -1
        ' if searchIn is a zero length array mark it as the -1

        If SearchFor Is Nothing OrElse SearchFor.Length = 0 OrElse SearchIn Is Nothing OrElse SearchIn.Length = 0 Then
            Return ByteArraySearch
        End If

        ' match counts how many bytes of SearchFor have been matched in a row. ByteArraySearch
        ' holds where that run started.
        Dim ix As Integer = 0, match As Integer = 0

        For ix = 0 To SearchIn.Length - 1
            If SearchIn(ix).Equals(SearchFor(match)) Then
                If match = 0 Then
                    ByteArraySearch = ix
                End If
                match += 1
                ' if we reached the end of the searchFor array (all the searchFor
                '  elements were found in consecutive order at searchIn) return the 
                '  match index
                If match = SearchFor.Length Then
                    Return ByteArraySearch
                End If
            Else
                ' A run that fails part-way is tried again from the byte after its start.
                If match > 0 Then ix = ByteArraySearch
                ByteArraySearch = -1
                match = 0
            End If
        Next
        ' A run still partial at the end of SearchIn is no match.
        Return -1
    End Function

    Public Shared Function GetDuration(ByVal movieFullPath As String) As String
        If File.Exists(movieFullPath) Then
            Dim shell = CreateObject("Shell.Application")
            Dim folder = shell.Namespace(Path.GetDirectoryName(movieFullPath))

            For Each item In folder.Items
                If item.Name = Path.GetFileName(movieFullPath) Then
                    Return folder.GetDetailsOf(item, 27).ToString()
                End If
            Next

            ' An empty string means the file is not in the folder listing.
            Return ""
        Else
            Return ""
        End If
    End Function

    Public Shared Function GetTiempoEstimadoEnMinutos() As Integer

    End Function


    Public Shared Function GetIsoBDFiles(ByVal ISO As String, ByVal PathTOGetListOfFile As String) As String()
        Using sourceStream As New FileStream(ISO, FileMode.Open)

            ' The True argument makes CDReader read Joliet names where present.
            Dim isoFile As New CDReader(sourceStream, True)

            Return isoFile.GetFiles(PathTOGetListOfFile)
        End Using
    End Function

    Public Shared Function SecondsToTime(ByVal _Seconds As Double) As String
        Dim T As TimeSpan = TimeSpan.FromSeconds(_Seconds)
        ' Built from the Hours, Minutes and Seconds components, so 3725 seconds gives "01:02:05".
        Return T.Hours.ToString().PadLeft(2, "0") + ":" + T.Minutes.ToString().PadLeft(2, "0") + ":" + T.Seconds.ToString().PadLeft(2, "0")
    End Function

    Public Shared Function TimeToSeconds(ByVal strTime As String) As Integer
        If (strTime = "0") Then Return 0
        Dim sa As String()
        Dim Hours As Integer = 0
        Dim Minutes As Integer = 0
        Dim Seconds As Integer = 0
        sa = strTime.Split(":")

        ' Fields are read from the right. "1:02:05" gives 3725, "2:30" gives 150 and "45" gives
        ' 45. A part that is not a number throws when converted.
        Seconds = sa(sa.Count - 1)
        If (sa.Count >= 2) Then Minutes = sa(sa.Count - 2)
        If (sa.Count >= 3) Then Hours = sa(sa.Count - 3)

        Return Seconds + Minutes * 60 + Hours * 60 * 60
    End Function


End Class
