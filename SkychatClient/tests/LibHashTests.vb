''' <summary>
''' Checks libHash's single and double hashes against fixed expected digests, comparing them as
''' lowercase hex text that Hex builds from the returned bytes.
''' </summary>
Public Class LibHashTests

    <Fact>
    Public Sub HashesMatchKnownSha1Values()
        Dim hasher As New libHash.libHash
        Assert.Equal("a94a8fe5ccb19ba61c4c0873d391e987982fbbd3", Hex(hasher.SHA1SingleHash("test")))
        Assert.Equal("f8db701319771be83975047ffb1d5eb2d8b23949", Hex(hasher.SHA1DoubleHash("test", 1, 2)))
        Assert.Equal("158f70610d8673a82243dd6ef625408f7f7c1421", Hex(hasher.SHA1DoubleHash("test", -5, 123456789)))
    End Sub

    Private Shared Function Hex(bytes As Byte()) As String
        Return BitConverter.ToString(bytes).Replace("-", "").ToLowerInvariant()
    End Function

End Class
