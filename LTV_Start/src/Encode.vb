''' <summary>
''' Wraps the native Encode and Decode routines from Encode.DLL, which transform a byte buffer in
''' place using a password-derived key buffer. The string helpers convert text to UTF-16 bytes and
''' back around the byte-level functions. encData and decData copy their input and pass it to the
''' native routine in 300000-byte chunks. Each transformed chunk is written back into the copy at
''' the same offset.
''' </summary>
Module Encode
    Private Declare Sub Encode Lib "Encode.DLL" Alias "Encode" (datBuf As Byte(), datLen As Integer, keyBuf As Byte(), keyLen As Integer)
    Private Declare Sub Decode Lib "Encode.DLL" Alias "Decode" (datBuf As Byte(), datLen As Integer, keyBuf As Byte(), keyLen As Integer)
    Private Declare Sub tmptmp Lib "Encode.DLL" Alias "tmptmp" (datLen As Integer, keyLen As Integer)
    Public Sub encInit()
        Call tmptmp(5147, 92501)
    End Sub
    Public Function encStr(pw As String, srcData As String) As Object
        Dim srcbData As Byte()
        ' GetBytes adds no byte-order mark, so decStr's GetString with the same encoding restores
        ' the original text.
        srcbData = Text.Encoding.GetEncoding("UTF-16").GetBytes(srcData)
        encStr = encData(pw, srcbData)
    End Function
    Public Function encData(pw As String, srcData As Byte()) As Object
        Dim pwb(255) As Byte, cnt As Long, srcData2() As Byte
        Dim srcLen As Long, splitSize As Long, encSize As Integer, encRem As Long
        Dim encBuf() As Byte, i As Integer
        ' Each character's Asc code fills one key byte, and the native call receives the count, so
        ' only the first cnt bytes of pwb are used.
        cnt = Len(pw)
        Dim k As Integer
        For k = 0 To cnt - 1
            pwb(k) = Asc(Mid(pw, (k + 1), 1))
        Next

        ' The native routines overwrite the buffer they receive, so work happens on a copy and the
        ' caller's array stays unchanged.
        ReDim srcData2(UBound(srcData))
        Buffer.BlockCopy(srcData, 0, srcData2, 0, UBound(srcData) + 1)
        srcLen = UBound(srcData2) + 1
        splitSize = 300000
        ' For example, 700000 bytes gives encSize 2 and encRem 100000: chunks start at offsets 0
        ' and 300000, and the remainder starts at 600000.
        encSize = srcLen \ splitSize
        encRem = srcLen Mod splitSize
        If encSize >= 1 Then
            ' One scratch buffer is reused for every chunk, including the remainder.
            ReDim encBuf(splitSize)
            For i = 0 To encSize - 1
                Buffer.BlockCopy(srcData, i * splitSize, encBuf, 0, splitSize)
                Call Encode(encBuf, splitSize, pwb, cnt)
                Buffer.BlockCopy(encBuf, 0, srcData2, i * splitSize, splitSize)
            Next
            If encRem Then
                Buffer.BlockCopy(srcData, encSize * splitSize, encBuf, 0, encRem)
                Call Encode(encBuf, encRem, pwb, cnt)
                Buffer.BlockCopy(encBuf, 0, srcData2, encSize * splitSize, encRem)
            End If
        Else
            ' Inputs shorter than 300000 bytes are transformed directly in the copy.
            Call Encode(srcData2, srcLen, pwb, cnt)
        End If
        encData = srcData2
    End Function

    Public Function decStr(pw As String, encData As Object) As String
        Dim srcData As Byte()
        srcData = decData(pw, encData)
        decStr = Text.Encoding.GetEncoding("UTF-16").GetString(srcData)
    End Function
    Public Function decData(pw As String, encData As Byte()) As Byte()
        Dim pwb(255) As Byte, cnt As Long, encData2() As Byte
        Dim encLen As Long, splitSize As Long, encSize As Integer, encRem As Long
        Dim srcData() As Byte, i As Integer
        cnt = Len(pw)
        Dim k As Integer
        For k = 0 To cnt - 1
            pwb(k) = Asc(Mid(pw, (k + 1), 1))
        Next

        ' Splits at the same 300000-byte boundaries as encData, so each chunk decoded lines up
        ' with the chunk that was encoded.
        ReDim encData2(UBound(encData))
        Buffer.BlockCopy(encData, 0, encData2, 0, UBound(encData) + 1)
        encLen = UBound(encData2) + 1
        splitSize = 300000
        encSize = encLen \ splitSize
        encRem = encLen Mod splitSize
        If encSize >= 1 Then
            ReDim srcData(splitSize)
            For i = 0 To encSize - 1
                Buffer.BlockCopy(encData, i * splitSize, srcData, 0, splitSize)
                Call Decode(srcData, splitSize, pwb, cnt)
                Buffer.BlockCopy(srcData, 0, encData2, i * splitSize, splitSize)
            Next
            If encRem Then
                Buffer.BlockCopy(encData, encSize * splitSize, srcData, 0, encRem)
                Call Decode(srcData, encRem, pwb, cnt)
                Buffer.BlockCopy(srcData, 0, encData2, encSize * splitSize, encRem)
            End If
        Else
            Call Decode(encData2, encLen, pwb, cnt)
        End If
        decData = encData2
    End Function

End Module
