Public Class Tools

#Region "Funciones generales"
    Public Function GetAppPath() As String
        Try

            Dim tmpPath As String = System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath)
            ' A root directory such as "C:\" already ends in a backslash, so one is added only
            ' when missing. Callers can then append a file name directly.
            If Not tmpPath.EndsWith("\") Then tmpPath &= "\"
            Return tmpPath

        Catch ex As Exception
            Return ""
        End Try
    End Function
    'Funcion GUID()
    'Devuelve un identificador unico.
    Public Function GUID() As String
        Try
            Return System.Guid.NewGuid.ToString()
        Catch ex As Exception
            Return ""
        End Try
    End Function
    'Funcion Base64Encode()
    'Codifica la cadena dada.
    Public Function Base64Encode(ByVal Data As String) As String
        'Codificamos la cadena utilizando la codificación UTF8
        Dim encoding As New System.Text.UTF8Encoding
        'Guardamos la cadena en array de bytes
        Dim byt As Byte() = encoding.GetBytes(Data)

        'Convertimos el array de bytes a la cadena codificada
        Dim EStr As String = ""
        EStr = Convert.ToBase64String(byt)
        Return EStr
    End Function
    'Funcion Base64Decode()
    'Decodifica la cadena dada.
    Public Function Base64Decode(ByVal Data As String) As String
        Dim encoding As New System.Text.UTF8Encoding

        Dim DStr As String = ""
        ' Invalid Base64 throws here, because nothing in this method catches it.
        Dim byt As Byte() = Convert.FromBase64String(Data)
        DStr = encoding.GetString(byt)
        Return DStr
    End Function
    'Funcion StringToBZ2Base64()
    'Codifica la cadena dada.
    Public Function StringToBZ2Base64(ByVal Data As String) As String
        'Codificamos la cadena utilizando la codificación UTF8
        Dim encoding As New System.Text.UTF8Encoding
        'Guardamos la cadena en array de bytes
        Dim byt As Byte() = encoding.GetBytes(Data)
        Dim byte2 As Byte() = DLGSoftW.BZip2.BzipStream.Compress(byt)

        'Convertimos el array de bytes a la cadena codificada
        Dim EStr As String = ""
        EStr = Convert.ToBase64String(byte2)
        Return EStr
    End Function

    'Funcion BZ2Base64ToString()
    'Decodifica la cadena dada.
    Public Function BZ2Base64ToString(ByVal Data As String) As String
        Dim encoding As New System.Text.UTF8Encoding
        Dim DStr As String = ""
        ' Base64 decoding runs before decompression, and a failure in either step reaches the
        ' caller.
        Dim byte1 As Byte() = DLGSoftW.BZip2.BzipStream.Decompress(Convert.FromBase64String(Data))
        DStr = encoding.GetString(byte1)
        Return DStr
    End Function

    'Funcion ByteToBZ2Base64()
    'Codifica bytes a BZ2 y luego a Base64.
    Public Function ByteToBZ2Base64(ByVal Data As Byte()) As String
        'Guardamos los bytes, lo comprimimos a bz2
        Dim byte2 As Byte() = DLGSoftW.BZip2.BzipStream.Compress(Data)
        'Convertimos el array de bytes a la cadena codificada
        Dim EStr As String = ""
        EStr = Convert.ToBase64String(byte2)
        Return EStr
    End Function

    'Funcion BZ2Base64ToByte()
    'Decodifica Base64() luego de Bz2 y obtenemos bytes
    Public Function BZ2Base64ToByte(ByVal Data As String) As Byte()
        Dim DStr As Byte()
        DStr = DLGSoftW.BZip2.BzipStream.Decompress(Convert.FromBase64String(Data))
        Return DStr
    End Function
#End Region

#Region "Funciones de codificación/decodificación"
    ''' Obtiene la codificación hash MD5 de la cadena
    '''     Cadena de texto a procesar
    ''' Cadena con el valor hash MD5 correspondiente a la cadena introducida
    Public Function GetMD5(ByVal str As String) As String
        Dim arr() As Byte
        ' ASCII maps every non-ASCII character to "?", so strings that differ only in such
        ' characters hash the same.
        arr = System.Text.Encoding.ASCII.GetBytes(str)
        Dim md5 As New System.Security.Cryptography.MD5CryptoServiceProvider
        Dim arrHash() As Byte
        arrHash = md5.ComputeHash(arr)
        str = ByteArrayToString(arrHash)
        ' 16 hash bytes give 32 lowercase hex characters.
        Return str.ToLower()
    End Function

    Public Function ByteArrayToString(ByVal arrInput() As Byte) As String
        Dim sb As New System.Text.StringBuilder(arrInput.Length)
        For i As Integer = 0 To arrInput.Length - 1
            ' "X2" writes two uppercase hex digits per byte, so 10 becomes "0A".
            sb.Append(arrInput(i).ToString("X2"))
        Next
        Return sb.ToString()
    End Function

    Public Function ByteArrayToStringAsc(ByVal arrInput() As Byte) As String
        Dim sb As New System.Text.StringBuilder(arrInput.Length)
        For i As Integer = 0 To arrInput.Length - 1
            ' Chr maps bytes above 127 through the current ANSI code page.
            sb.Append(Chr(arrInput(i)))
        Next
        Return sb.ToString()
    End Function

    ''' Compacta datetime.
    ''' La funcion debe obtener un formato como <fecha completa>, como la que devuelve now()
    ''' <param name="datetime">08/03/2008 05:20:01 a.m.</param>
    ''' <returns>Datetime compactado con solo sus digitos, como 08032008052001</returns>
    Public Function CompactDateTime(ByVal datetime As String) As String
        Try
            Dim Compacted As String = ""
            ' Only characters that IsNumeric accepts are kept: "08/03/2008 05:20:01 a.m." gives
            ' "08032008052001". The result keeps the input's field order.
            For i As Integer = 1 To Len(datetime)
                If IsNumeric(Mid(datetime, i, 1)) Then Compacted &= Mid(datetime, i, 1)
            Next
            Return Compacted
        Catch
            Return ""
        End Try
    End Function
    ''' Descompacta datetime.
    ''' La funcion debe ser de la forma CompactDateTime
    ''' <param name="datetime">20080308210510</param>
    ''' <returns>2008/03/08 21:05:10</returns>
    Public Function FragmentaDateTime(ByVal datetime As String) As String
        Try
            Dim Fragmentado As String = ""
            ' The separators go before 1-based positions 5, 7, 9, 11 and 13, so "20080308210510"
            ' becomes "2008/03/08 21:05:10". Characters past position 14 are appended unchanged.
            For i As Integer = 1 To Len(datetime)
                Select Case i
                    Case 5
                        Fragmentado &= "/"
                    Case 7
                        Fragmentado &= "/"
                    Case 9
                        Fragmentado &= " "
                    Case 11
                        Fragmentado &= ":"
                    Case 13
                        Fragmentado &= ":"
                End Select
                Fragmentado &= Mid(datetime, i, 1)
            Next
            Return Fragmentado
        Catch ex As Exception
            Return ""
        End Try
    End Function
#End Region

#Region "Funciones de muestreo de datos en pantalla"
    ''' Muestra mensajes de error correctamente formateados
    '''     Excepcion interceptada
    Public Sub ShowError(ByVal ex As Exception)
        Dim msgError As String 'Mensaje de error a mostrar

        'Construimos el mensaje a mostrar
        msgError = "Se ha producido el siguiente error:" & vbNewLine & vbNewLine & "Error: " & CStr(Err.Number) & vbNewLine & _
                    "Mensaje: " & ex.ToString

        'Lo mostramos
        MsgBox( _
                Prompt:=msgError, _
                Buttons:=MsgBoxStyle.Critical + MsgBoxStyle.SystemModal)
    End Sub

    Public Sub ShowErrorText(ByVal str As String)
        Dim msgError As String 'Mensaje de error a mostrar

        'Construimos el mensaje a mostrar
        msgError = str

        'Lo mostramos
        MsgBox( _
                Prompt:=msgError, _
                Buttons:=MsgBoxStyle.Critical + MsgBoxStyle.SystemModal)
    End Sub

    ''' Muestra mensajes informativos correctamente formateados
    '''     Mensaje a muestrar
    Public Sub ShowMessage(ByVal str As String)
        MsgBox( _
            Prompt:=str, _
            Buttons:=MsgBoxStyle.Information + MsgBoxStyle.SystemModal)
    End Sub

    Public Sub Print(ByVal str As String)
        Try
            Console.WriteLine(str)
        Catch ex As Exception
            ShowError(ex)
        End Try
    End Sub

#End Region

#Region "Manejo de Cadenas"
    '''Duplica las comillas simples para evitar errores en sql
    Public Function ReplaceQuotes(ByVal strData As String) As String
        If Not strData Is Nothing Then
            ' Whitespace-only strings are returned unchanged, and Nothing becomes "". Example:
            ' "O'Brien" becomes "O''Brien".
            If strData.Trim <> "" Then
                'remplaza una comilla por dos comillas
                strData = strData.Replace("'", "''")
            End If
            Return strData
        Else
            Return ""
        End If
    End Function
    ''' Cuenta las palabras de una cadena
    '''     Cadena de texto a procesar
    ''' Número total de palabras en la cadena
    Public Function countWordsFromText(ByVal szData As String) As Integer
        Dim itemCounter As Integer

        'Primero, eliminamos caracteres de nueva linea y espacios innecesarios
        szData = szData.Trim
        While szData.IndexOf(Environment.NewLine) >= 0
            szData = szData.Replace(Environment.NewLine, " ")
        End While
        While szData.IndexOf(vbCrLf) >= 0
            szData = szData.Replace(vbCrLf, " ")
        End While
        While szData.IndexOf(vbCr) >= 0
            szData = szData.Replace(vbCr, " ")
        End While
        While szData.IndexOf(vbLf) >= 0
            szData = szData.Replace(vbLf, " ")
        End While
        ' One Replace pass can leave doubled spaces: four spaces become two, so the loop repeats
        ' until no double space remains.
        While szData.IndexOf("  ") >= 0
            szData = szData.Replace("  ", " ")
        End While
        szData = szData.Trim

        'Obtenemos el numero de palabras
        itemCounter += szData.Split(CChar(" ")).Length - 1
        ' An empty string still splits into one part, so this keeps the count at 0 when there is
        ' no text.
        If itemCounter > 0 Or szData <> "" Then itemCounter += 1

        Return itemCounter 'Devolvemos el resultado del conteo    
    End Function

#End Region

#Region "Manejo de Archivos"

    Public Function ReadBinaryFileToBz2AndB64(ByVal szPathFile As String) As String
        Dim str As String = ""
        ' Any failure, such as a missing file, a locked file or a length too large for CInt,
        ' returns "", the same value as for a failed read.
        Try
            Using FileStr As New System.IO.FileStream(szPathFile, IO.FileMode.Open, IO.FileAccess.Read), br As New System.IO.BinaryReader(FileStr)
                ' The bytes are compressed and then Base64-encoded, so BZ2Base64ToByte reverses this
                ' output.
                Dim Bytes(FileStr.Length - 1) As Byte

                br.Read(Bytes, 0, CInt(FileStr.Length))
                Dim byt As Byte() = DLGSoftW.BZip2.BzipStream.Compress(Bytes)
                str = Convert.ToBase64String(byt)
            End Using

        Catch ex As Exception
            str = ""
        End Try
        Return str
    End Function

#End Region

End Class
