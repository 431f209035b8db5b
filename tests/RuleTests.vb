Imports CorruptedPDFinder.clsFILECOL

''' <summary>The rules that the search, the list and the move rest on.</summary>
Public Class RuleTests
    ''' <summary>
    ''' Each step up divides by 1024 and keeps two decimals: 1536 / 1024 = 1.5 gives "1.50 KB", and
    ''' 2199023255552 = 2 × 1024^4 gives "2.00 TB".
    ''' </summary>
    <Theory>
    <InlineData(500L, "500.00 Bytes")>
    <InlineData(1536L, "1.50 KB")>
    <InlineData(1572864L, "1.50 MB")>
    <InlineData(1073741824L, "1.00 GB")>
    <InlineData(2199023255552L, "2.00 TB")>
    Public Sub FormatFileSizeStepsByPowersOf1024(ByVal size As Long, ByVal expected As String)
        Using form As New frmMAIN
            Assert.Equal(expected, form.FormatFileSize(size))
        End Using
    End Sub

    <Theory>
    <InlineData("C:\docs\sub\broken.pdf")>
    <InlineData("/home/docs/sub/broken.pdf")>
    Public Sub DoRemovePathRetFileNameSplitsOnEitherSeparator(ByVal fullPath As String)
        Using form As New frmMAIN
            Assert.Equal("broken.pdf", form.DoRemovePathRetFileName(fullPath))
        End Using
    End Sub

    <Fact>
    Public Sub IsPDFCorruptGivesNotFoundForAFileThatIsGone()
        Using form As New frmMAIN
            ' The folder is new and empty, so gone.pdf has never existed.
            Assert.Equal(eCORRUPTCODE.NOT_FOUND, form.IsPDFCorrupt(Path.Combine(NewFolder(), "gone.pdf")))
        End Using
    End Sub
End Class
