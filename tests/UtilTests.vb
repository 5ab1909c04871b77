Imports System.Web.UI.WebControls

Public Class UtilTests

    ''' <summary>
    ''' Each call makes a new, empty folder named by a GUID, so tests never share files; the
    ''' returned file path itself is not created.
    ''' </summary>
    Private Shared Function TempFile(name As String) As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Directory.CreateDirectory(folder)
        Return Path.Combine(folder, name)
    End Function

    <Theory>
    <InlineData(1024L, "1024 B")>
    <InlineData(1536L, "1.5 KB")>
    <InlineData(5497558138880L, "5120 GB")>
    Public Sub FormatFileSizeScalesUpToGB(bytes As Long, expected As String)
        ' 1536 / 1024 gives 1.5 KB, and 5497558138880 is 5120 × 1024³, so GB is the largest unit
        ' and bigger sizes stay in GB.
        Assert.Equal(expected, Util.FormatFileSize(bytes))
    End Sub

    <Fact>
    Public Sub ProcessLogInfoReadsTitlesFromALog()
        Dim log As String = "001234:0000 File 00001.mpls was added as title #000" & vbLf &
                            "001235:0000 File 00002.m2ts was added as title #007" & vbLf
        ' Text is the file name after "File" and Value is the title number after '#' without its
        ' leading zeros, so "#007" gives "7".
        Dim titles As List(Of ListItem) = Util.ProcessLogInfo(log)
        Assert.Equal({"00001.mpls", "00002.m2ts"}, titles.Select(Function(t) t.Text))
        Assert.Equal({"0", "7"}, titles.Select(Function(t) t.Value))
        ' The old parser keeps only the name, without its extension.
        Assert.Equal({"00001", "00002"}, Util.ProcessLogInfoOld(log).Select(Function(t) t.Text))
    End Sub

    <Fact>
    Public Sub TitleLookUpsByName()
        Dim titles As New List(Of ListItem) From {New ListItem("00001.mpls", "0"), New ListItem("00002.m2ts", "7")}
        ' A name's Value comes back as a number, and an unknown name gives 0 just like title #000,
        ' so TitleContainsName is what tells the two apart.
        Assert.Equal(7, Util.GetTitleNumberPosByName("00002.m2ts", titles))
        Assert.Equal(0, Util.GetTitleNumberPosByName("00003.m2ts", titles))
        Assert.True(Util.TitleContainsName("00002.m2ts", titles))
        Assert.False(Util.TitleContainsName("00003.m2ts", titles))
    End Sub

    <Theory>
    <InlineData("MMyBDMyBD", "MZZZZMyBD")>
    <InlineData("xxMyB", "xxMyB")>
    Public Sub ReplaceBinTextWritesOverTheFirstOccurrence(content As String, expected As String)
        Dim file As String = TempFile("movie.bin")
        IO.File.WriteAllText(file, content)
        ' ReplaceBinText returns True in both cases, even when nothing was replaced.
        Assert.True(New Util().ReplaceBinText(file, "MyBD", "ZZZZ"))
        ' In "MMyBDMyBD" the leading 'M' is a false start, the match at offset 1 is replaced and
        ' the later one kept; "xxMyB" ends one character short of a match, so the file is
        ' unchanged.
        Assert.Equal(expected, IO.File.ReadAllText(file))
    End Sub

    <Fact>
    Public Sub GetDurationReadsTheLengthOfAMovie()
        ' Two seconds of 8 kHz, 8-bit mono WAV.
        Dim movie As String = TempFile("movie.wav")
        Using writer As New BinaryWriter(File.Create(movie))
            ' The RIFF size 36 + 16000 covers the rest of the header plus the data; at 8000 bytes
            ' per second the 16000 data bytes last exactly two seconds.
            writer.Write("RIFF".ToCharArray()) : writer.Write(36 + 16000) : writer.Write("WAVEfmt ".ToCharArray())
            writer.Write(16) : writer.Write(1S) : writer.Write(1S) : writer.Write(8000) : writer.Write(8000) : writer.Write(1S) : writer.Write(8S)
            writer.Write("data".ToCharArray()) : writer.Write(16000) : writer.Write(New Byte(15999) {})
        End Using
        Assert.Equal("00:00:02", Util.GetDuration(movie))
        ' TempFile creates the folder but not the file, so this asks for a name that does not
        ' exist and gets "".
        Assert.Equal("", Util.GetDuration(TempFile("missing.wav")))
    End Sub

    <Fact>
    Public Sub GetIsoBDFilesListsAFolderOfTheImage()
        Dim iso As String = TempFile("disc.iso")
        Dim builder As New DiscUtils.Iso9660.CDBuilder With {.UseJoliet = True}
        builder.AddFile("BDMV\STREAM\00000.m2ts", New Byte() {1})
        builder.AddFile("BDMV\PLAYLIST\00000.mpls", New Byte() {2})
        builder.Build(iso)
        ' Paths come back rooted with '\' and carry the ISO 9660 ";1" version suffix, and only
        ' files directly in the named folder are listed, not the PLAYLIST file; a folder absent
        ' from the image throws.
        Assert.Equal({"\BDMV\STREAM\00000.m2ts;1"}, Util.GetIsoBDFiles(iso, "\BDMV\STREAM"))
        Assert.Throws(Of DirectoryNotFoundException)(Function() Util.GetIsoBDFiles(iso, "\BDMV\BACKUP"))
        Assert.Equal({"\BDMV\PLAYLIST\00000.mpls;1"}, Util.GetIsoBDFiles(iso, "\BDMV\PLAYLIST"))
    End Sub

    <Fact>
    Public Sub SecondsToTimeGivesHoursMinutesSeconds()
        ' 3725 = 1×3600 + 2×60 + 5, each field padded to two digits.
        Assert.Equal("01:02:05", Util.SecondsToTime(3725))
    End Sub

    <Theory>
    <InlineData("1:02:05", 3725)>
    <InlineData("2:30", 150)>
    <InlineData("45", 45)>
    <InlineData("0", 0)>
    Public Sub TimeToSecondsReadsFieldsFromTheRight(time As String, seconds As Integer)
        ' The rightmost field is seconds, the next minutes and the next hours, so "2:30" is 2×60 +
        ' 30 = 150.
        Assert.Equal(seconds, Util.TimeToSeconds(time))
    End Sub

    <Fact>
    Public Sub SortComparerSortsRowsByAColumn()
        Dim list As New ListView()
        list.Columns.Add(New ColHeader("Title", 100, HorizontalAlignment.Left, True))
        list.Columns.Add(New ColHeader("Length", 60, HorizontalAlignment.Right, True))
        list.Items.Add(New ListViewItem({"a", "3"}))
        list.Items.Add(New ListViewItem({"b", "1"}))
        list.Items.Add(New ListViewItem({"c", "2"}))
        Dim header As ColHeader = CType(list.Columns(1), ColHeader)
        Dim rows As New ArrayList()
        For Each item As ListViewItem In list.Items
            ' Each wrapper sorts its row by the text in column 1, the Length column.
            rows.Add(New SortWrapper(item, 1))
        Next
        ' Column 1 holds 3, 1, 2 for a, b, c; header.ascending is True here, so this order gives
        ' b, c, a and the reversed comparer gives a, c, b.
        rows.Sort(New SortWrapper.SortComparer(header.ascending))
        Assert.Equal({"b", "c", "a"}, rows.Cast(Of SortWrapper).Select(Function(row) row.sortItem.Text))
        rows.Sort(New SortWrapper.SortComparer(Not header.ascending))
        Assert.Equal({"a", "c", "b"}, rows.Cast(Of SortWrapper).Select(Function(row) row.sortItem.Text))
    End Sub

End Class
