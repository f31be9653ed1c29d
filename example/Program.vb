' Packs the file named on the command line, prints the packed text, and unpacks it to FILE.unpacked.
Module Program
    Sub Main(ByVal args As String())
        If args.Length = 0 Then
            Console.WriteLine("Usage: mono Example.exe FILE")
            Return
        End If
        Dim t As New UpdatePackerUnpacker.Tools
        Dim packed As String = t.ReadBinaryFileToBz2AndB64(args(0))
        Console.WriteLine(packed)
        System.IO.File.WriteAllBytes(args(0) & ".unpacked", t.BZ2Base64ToByte(packed))
    End Sub
End Module
