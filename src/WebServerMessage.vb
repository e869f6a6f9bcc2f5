''' <summary>
''' Downloads a numbered list of URLs read from WebServerMessage.ini in the current directory and
''' saves each file there, showing progress. Load picks the bar image and reads the language, and
''' Shown then walks File1, File2 and so on through Downloader. The downloader's size and progress
''' events drive the bar and the label. TheFileNumber, set by the loop, is the number the size
''' handler prints.
''' </summary>
Public Class WebServerMessage

    Private WithEvents Downloader As New WebFileDownloader
    Private Settings As IniFile

    Private Sub WebServerMessage_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        'Version de Windows : 5 pour XP, 7 pour Vista et 7, 8 pour 8 et suivantes
        With Environment.OSVersion.Version
            ' Version 6.1 gives 7, while 6.2 or any later major version gives 8.
            WinVerNo = If(.Major < 6, 5, If(.Major = 6 And .Minor < 2, 7, 8))
        End With
        Button_ProgbarFull.Image = If(WinVerNo = 5, My.Resources.progbarXPpink, If(WinVerNo = 7, My.Resources.progbar7pink, My.Resources.progbar8pink))

        'Lecture des réglages dans le dossier de démarrage
        Settings = New IniFile(Path.Combine(CurDir(), "WebServerMessage.ini"))
        DefaultLanguage = Settings.GetString("Settings", "Language", "ENGLISH")
    End Sub

    Private Sub WebServerMessage_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        'Réception des fichiers File1, File2, ... jusqu'au premier absent ou à la première erreur
        Dim URL As String
        TheFileNumber = 1
        URL = Settings.GetString("Files", "File1", "")
        ' If File3 is missing, File4 and later keys are never read.
        Do Until URL = "" Or HasError
            ' The name after the last slash becomes the local file name, so a URL ending in /a.bin
            ' is saved as a.bin.
            Downloader.DownloadFileWithProgress(URL, Path.Combine(CurDir(), URL.Substring(URL.LastIndexOf("/") + 1)))
            TheFileNumber += 1
            URL = Settings.GetString("Files", "File" & TheFileNumber, "")
        Loop
    End Sub

    Private Sub Downloader_FileDownloadSizeObtained(ByVal iFileSize As Long) Handles Downloader.FileDownloadSizeObtained
        ProgBar.Maximum = iFileSize
        Label_Progress.Text = GetText(7).Replace("$", CStr(TheFileNumber)).Replace("£", WebFileDownloader.FormatFileSize(iFileSize))
        Application.DoEvents()
    End Sub

    Private Sub Downloader_AmountDownloadedChanged(ByVal iNewProgress As Long) Handles Downloader.AmountDownloadedChanged
        ProgBar.Value = iNewProgress
        Application.DoEvents()
    End Sub

End Class
