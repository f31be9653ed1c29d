' Stand-in for the outside library DLGSoftW.BZip2, which no registry serves: only the two members that
' Tools calls, each handing the real bzip2 work to the NuGet package SharpZipLib.
Public Class BzipStream
    Public Shared Function Compress(ByVal Data As Byte()) As Byte()
        Dim output As New System.IO.MemoryStream
        ICSharpCode.SharpZipLib.BZip2.BZip2.Compress(New System.IO.MemoryStream(Data), output, True, 9)
        Return output.ToArray()
    End Function

    Public Shared Function Decompress(ByVal Data As Byte()) As Byte()
        Dim output As New System.IO.MemoryStream
        ICSharpCode.SharpZipLib.BZip2.BZip2.Decompress(New System.IO.MemoryStream(Data), output, True)
        Return output.ToArray()
    End Function
End Class
