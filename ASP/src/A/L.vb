Namespace A
Friend Module L
    ''' <summary>
    ''' The first byte is a flag set: bit 1 marks encrypted, bit 2 compressed; decryption is always
    ''' undone before decompression.
    ''' </summary>
    Friend Function A(ByVal source As System.IO.Stream) As Byte()
        'Looks at the data and decides whether it's encrypted and/or compressed which way round and takes care of it
        Dim lFlags As Byte = source.ReadByte()

        ' Holds the rest of the stream after the flag byte, which assumes the stream starts at
        ' position 0 with a known Length.
        Dim lData(source.Length - 2) As Byte
        Dim lReadLen As Integer = source.Read(lData, 0, lData.Length)

        Dim lEncrypted As Boolean = lFlags And 1
        If lEncrypted Then
            Dim lInfo As New Security.Cryptography.DESCryptoServiceProvider
            Dim b(7) As Byte
            ' Encrypted data carries an 8-byte IV and then an 8-byte key ahead of the ciphertext,
            ' so decryption starts at offset 16.
            Buffer.BlockCopy(lData, 0, b, 0, 8)
            lInfo.IV = b
            Dim lKeyArray() As Byte
            ReDim lKeyArray(7)
            Buffer.BlockCopy(lData, 8, lKeyArray, 0, 8)

            Dim BytesAreZero As Boolean = True
            For i As Integer = 0 To lKeyArray.Length - 1
                If lKeyArray(i) <> 0 Then
                    BytesAreZero = False
                    Exit For
                End If
            Next i
            ' When the key field is all zeros, the assembly's public key token is used as the key.
            If BytesAreZero Then
                lKeyArray = System.Reflection.Assembly.GetExecutingAssembly.GetName.GetPublicKeyToken()
            End If
            lInfo.Key = lKeyArray
            Dim ict As Security.Cryptography.ICryptoTransform = lInfo.CreateDecryptor()
            lData = ict.TransformFinalBlock(lData, 16, lData.Length - 16)
        End If

        Dim lCompressed As Boolean = lFlags And 2
        If lCompressed Then
            Try
                Dim InStream As New System.IO.MemoryStream(lData)
                Dim DS As New System.IO.Compression.DeflateStream(InStream, System.IO.Compression.CompressionMode.Decompress)
                Dim OutStream As New System.IO.MemoryStream(InStream.Length * 2)
                Dim bufsize As Integer = 1000
                Dim readBuffer(bufsize - 1) As Byte
                Dim numRead As Integer
                Do
                    numRead = DS.Read(readBuffer, 0, bufsize)
                    If numRead > 0 Then
                        OutStream.Write(readBuffer, 0, numRead)
                    End If
                Loop While numRead >= bufsize
                lData = OutStream.ToArray
            Catch ex As Exception
            End Try
        End If

        Return lData

    End Function
End Module
End Namespace
