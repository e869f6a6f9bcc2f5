<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' These tests set shared globals such as DefaultLanguage and HasError, which is why the assembly
''' attribute turns off parallel runs.
''' </summary>
Public Class Module1Tests

    <Theory>
    <InlineData("FRANÇAIS", "Fichier $ reçu : £ octets")>
    <InlineData("ENGLISH", "File $ received: £ bytes")>
    <InlineData("ITALIANO", "File $ ricevuto: £ byte")>
    <InlineData("ESPAÑOL", "Archivo $ recibido: £ bytes")>
    <InlineData("DEUTSCH", "Datei $ empfangen: £ Bytes")>
    <InlineData("KLINGON", "File $ received: £ bytes")>
    <InlineData(Nothing, "File $ received: £ bytes")>
    Public Sub GetTextReadsTheTableOfTheLanguage(ByVal Language As String, ByVal Expected As String)
        ' An unknown name and Nothing both fall back to the English table, as the last two cases
        ' show.
        DefaultLanguage = Language
        Assert.Equal(Expected, GetText(8))
        Assert.NotEqual("", GetText(17))
    End Sub

    <Fact>
    Public Sub FormatFileSizeChoosesTheUnitAtItsBounds()
        ' Fixing the culture keeps the decimal separator a point in the expected strings.
        Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
        DefaultLanguage = "ENGLISH"
        Assert.Equal("1023 bytes", WebFileDownloader.FormatFileSize(1023))
        Assert.Equal("1.00 KB", WebFileDownloader.FormatFileSize(1024))
        ' 1024000 / 1048576 is about 0.977, shown as 0.98 MB, and 1024000000 / 1073741824 is about
        ' 0.954.
        Assert.Equal("0.98 MB", WebFileDownloader.FormatFileSize(1024000))
        Assert.Equal("0.95 GB", WebFileDownloader.FormatFileSize(1024000000))
        DefaultLanguage = "FRANÇAIS"
        ' Unit names follow DefaultLanguage, and 1536 / 1024 gives 1.50.
        Assert.Equal("12 octets", WebFileDownloader.FormatFileSize(12))
        Assert.Equal("1.50 Ko", WebFileDownloader.FormatFileSize(1536))
    End Sub

    <Fact>
    Public Sub DownloadOfAnUnansweredUrlFails()
        ' Closes the message box that reports the failure.
        Dim Closer As New Windows.Forms.Timer With {.Interval = 200}
        ' The newest open form is the message box that reports the failure. Closing it lets the
        ' blocking call return.
        AddHandler Closer.Tick, Sub() Application.OpenForms(Application.OpenForms.Count - 1).Close()
        Closer.Start()
        HasError = False
        Dim Target As String = Path.GetTempFileName()

        ' Nothing is expected to listen on loopback port 1, so the request fails.
        Assert.False(New WebFileDownloader().DownloadFileWithProgress("http://127.0.0.1:1/none", Target))
        Assert.True(HasError)
        ' The failed download has closed the file it opened.
        File.Open(Target, FileMode.Open, FileAccess.ReadWrite, FileShare.None).Close()
        Closer.Dispose()
        File.Delete(Target)
    End Sub

End Class
