''' <summary>
''' Checks that ClsCrypt turns mixed-script text into something different and back again with the
''' same key, while a different key either throws, leaving Nothing, or returns other text.
''' </summary>
Public Class CryptTests
    <Fact>
    Public Sub EncryptThenDecryptGivesTextBackOnlyWithSameKey()
        Dim text As String = "数据库 Server=127.0.0.1;Password=秘密"
        Dim sealed As String = New ClsCrypt("abcdefgh").EncryptString(text)
        Assert.NotEqual(text, sealed)
        Assert.Equal(text, New ClsCrypt("abcdefgh").DecryptString(sealed))
        Dim other As String = Nothing
        Try
            other = New ClsCrypt("hgfedcba").DecryptString(sealed)
        Catch ex As Exception
        End Try
        Assert.NotEqual(text, other)
    End Sub
End Class
