''' <summary>
''' Cases for the mends of the image download's own files (036): calls the host may make before
''' setFolders has registered a cache.
''' </summary>
Public Class DownloadMendTests

    <Fact>
    Public Sub DocStatusAskedBeforeTheCacheIsSetAnswersUnknown()
        Dim c As QualeVo.ComInterface = CType(CreateObject("QualeVo.ComInterface"), QualeVo.ComInterface)
        ' the status a cache gives when it cannot tell (OS_UNKNOWN), not an exception to the host
        Assert.Equal(0, c.getLcDocStatus("EP", "1000001", "A1"))
    End Sub

End Class
