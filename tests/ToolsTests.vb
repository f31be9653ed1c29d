' One test a job of ../shared/JOBS.md, then the rules and error paths they rest on. One class, so that
' the message boxes and the redirected console never run side by side.
Public Class ToolsTests
    Private ReadOnly t As New Tools

    <Fact> Sub AppPathIsAnExistingFolderEndingInBackslash()
        Dim path As String = t.GetAppPath()
        Assert.EndsWith("\", path)
        Assert.True(IO.Directory.Exists(path.TrimEnd("\"c)))
    End Sub

    <Fact> Sub GuidIsNewEachCall()
        Dim first As String = t.GUID()
        ' Parsing and reformatting the GUID gives back the same text, so the returned string is
        ' already in the default lowercase, hyphenated form.
        Assert.Equal(first, Guid.Parse(first).ToString())
        Assert.NotEqual(first, t.GUID())
    End Sub

    <Fact> Sub Base64OfUtf8AndBack()
        Assert.Equal("w7FhbmTDug==", t.Base64Encode("ñandú"))
        Assert.Equal("ñandú", t.Base64Decode("w7FhbmTDug=="))
        Assert.Throws(Of FormatException)(Function() t.Base64Decode("no es base64!"))
    End Sub

    <Fact> Sub TextPacksToBzip2AndBack()
        Dim packed As String = t.StringToBZ2Base64("ñandú")
        ' Base64-decoding the packed text must give bytes that start with the bzip2 stream
        ' signature "BZh", which shows the payload is real bzip2.
        Assert.Equal("BZh", Text.Encoding.ASCII.GetString(Convert.FromBase64String(packed), 0, 3))
        Assert.Equal("ñandú", t.BZ2Base64ToString(packed))
        ' Written by Debian's bzip2 from "hola".
        Assert.Equal("hola", t.BZ2Base64ToString("QlpoOTFBWSZTWbr2HRYAAACBACBEoAAhmmgzTTC8XckU4UJC69h0WA=="))
        ' ThrowsAny is used because the exception type for valid Base64 that is not bzip2 comes
        ' from the decompressor.
        Assert.ThrowsAny(Of Exception)(Function() t.BZ2Base64ToString(t.Base64Encode("no es bzip2")))
        ' Invalid Base64 fails with FormatException before any decompression starts.
        Assert.Throws(Of FormatException)(Function() t.BZ2Base64ToString("no es base64!"))
    End Sub

    <Fact> Sub BytesPackAndBack()
        Dim data As Byte() = {0, 1, 127, 128, 255}
        Assert.Equal(data, t.BZ2Base64ToByte(t.ByteToBZ2Base64(data)))
    End Sub

    <Fact> Sub FilePacksToExactlyItsBytes()
        ' The same file each time: the method closes it, so it can be written again at once.
        Dim path As String = IO.Path.GetTempFileName()
        ' An empty file and a three-byte file both must come back byte for byte, so zero-length
        ' input is covered.
        For Each data As Byte() In {New Byte() {}, New Byte() {&H61, &H62, &H63}}
            IO.File.WriteAllBytes(path, data)
            Assert.Equal(data, t.BZ2Base64ToByte(t.ReadBinaryFileToBz2AndB64(path)))
        Next
        ' A missing file yields an empty string instead of an exception.
        Assert.Equal("", t.ReadBinaryFileToBz2AndB64(path & ".missing"))
    End Sub

    <Fact> Sub Md5AndHex()
        Assert.Equal("900150983cd24fb0d6963f7d28e17f72", t.GetMD5("abc"))
        ' Each byte becomes two uppercase hex digits: 10 gives "0A" and 255 gives "FF".
        Assert.Equal("0AFF", t.ByteArrayToString(New Byte() {10, 255}))
    End Sub

    <Fact> Sub BytesAsCharacters()
        Assert.Equal("Hi!", t.ByteArrayToStringAsc(New Byte() {72, 105, 33}))
    End Sub

    <Fact> Sub DateTimeCompactsAndFragments()
        ' The date and time digits are kept in order, and slashes, colons, spaces and the a.m.
        ' marker are dropped.
        Assert.Equal("08032008052001", t.CompactDateTime("08/03/2008 05:20:01 a.m."))
        ' Fourteen digits are read as year, month, day, hour, minute and second, then rejoined
        ' with slashes, a space and colons.
        Assert.Equal("2008/03/08 21:05:10", t.FragmentaDateTime("20080308210510"))
    End Sub

    ' A Windows Forms timer, started before the call, closes the box that the call opens.
    Private Function BoxShown(ByVal show As Action) As Boolean
        Dim shown As Boolean = False
        Dim timer As New Timer With {.Interval = 300}
        AddHandler timer.Tick, Sub()
                                   ' The timer keeps ticking until a form is open.
                                   If Application.OpenForms.Count = 0 Then Return
                                   shown = True
                                   ' The timer is stopped before the close, so a later tick cannot
                                   ' close anything else.
                                   timer.Stop()
                                   Application.OpenForms(0).Close()
                               End Sub
        timer.Start()
        show()
        ' By the time show returns the box is closed, so the timer can be disposed.
        timer.Dispose()
        Return shown
    End Function

    <Fact> Sub MessageBoxesAreShown()
        Assert.True(BoxShown(Sub() t.ShowMessage("Listo")))
        Assert.True(BoxShown(Sub() t.ShowErrorText("Falló")))
        Assert.True(BoxShown(Sub() t.ShowError(New IO.IOException("disco lleno"))))
    End Sub

    <Fact> Sub PrintWritesLines()
        Dim original As IO.TextWriter = Console.Out
        Dim out As New IO.StringWriter
        Console.SetOut(out)
        Try
            t.Print("Empaquetando update.bin")
            t.Print("Listo")
        Finally
            ' Restoring the console in Finally keeps later output on the real console even if
            ' Print throws.
            Console.SetOut(original)
        End Try
        Assert.Equal("Empaquetando update.bin" & Environment.NewLine & "Listo" & Environment.NewLine, out.ToString())
    End Sub

    <Fact> Sub QuotesDoubledForSql()
        Assert.Equal("O''Brien", t.ReplaceQuotes("O'Brien"))
        ' Nothing gives an empty string, and whitespace-only input comes back unchanged.
        Assert.Equal("", t.ReplaceQuotes(Nothing))
        Assert.Equal("  ", t.ReplaceQuotes("  "))
    End Sub

    <Fact> Sub WordsCountedAcrossSpacesAndLineBreaks()
        ' Runs of spaces, CRLF and LF each count as one separator, and leading and trailing blanks
        ' add no words.
        Assert.Equal(4, t.countWordsFromText("  uno dos" & vbCrLf & "tres    " & vbLf & "cuatro "))
        Assert.Equal(0, t.countWordsFromText(" " & vbCrLf & " "))
    End Sub
End Class
