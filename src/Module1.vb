' Holds shared state, looks up localized messages, downloads a file over HTTP with progress
' reporting, formats byte counts, and reads and writes INI values through the Windows profile
' functions. Messages come from one of several list boxes on WebServerMessage, chosen by
' DefaultLanguage, and the size formatter also depends on that language. The downloader writes the
' module-level FileSize, reads TheFileNumber, sets HasError on failure, and updates
' WebServerMessage controls directly, so that form must exist when it runs. Every IniFile write is
' followed by a flush of the profile cache.
Imports System.IO
Imports System.Net
Imports System.Runtime.InteropServices
Imports System.Text

Module Module1

    ''' <summary>
    ''' Compared against exact uppercase names; any other value, including Nothing, makes GetText
    ''' use English and FormatFileSize use "bytes" and "B".
    ''' </summary>
    Public DefaultLanguage As String
    Public WinVerNo As Byte
    ''' <summary>
    ''' Set by DownloadFileWithProgress to the response's ContentLength as text, then substituted
    ''' into the completion message.
    ''' </summary>
    Public FileSize As String
    Public TheFileNumber As Byte
    ''' <summary>
    ''' Set to True by the downloader's failure path; nothing here resets it.
    ''' </summary>
    Public HasError As Boolean

    ''' <summary>
    ''' Blocks the calling thread for the given number of milliseconds.
    ''' </summary>
    Public Declare Sub Sleep Lib "kernel32.dll" (ByVal WaitTime As Integer)

    ''' <summary>
    ''' LineNo is a zero-based index into the current language's list box, so every list box must
    ''' hold the same message at the same index; an index past the end throws.
    ''' </summary>
    Function GetText(ByVal LineNo As Integer)
        Dim TheText As String
        TheText = ""
        'Traduction des messages
        If DefaultLanguage = "FRANÇAIS" Then
            TheText = CStr(WebServerMessage.ListBox_FR.Items.Item(LineNo))
        ElseIf DefaultLanguage = "ENGLISH" Then
            TheText = CStr(WebServerMessage.ListBox_EN.Items.Item(LineNo))
        ElseIf DefaultLanguage = "ITALIANO" Then
            TheText = CStr(WebServerMessage.ListBox_IT.Items.Item(LineNo))
        ElseIf DefaultLanguage = "ESPAÑOL" Then
            TheText = CStr(WebServerMessage.ListBox_ES.Items.Item(LineNo))
        ElseIf DefaultLanguage = "DEUTSCH" Then
            TheText = CStr(WebServerMessage.ListBox_DE.Items.Item(LineNo))
        Else
            TheText = CStr(WebServerMessage.ListBox_EN.Items.Item(LineNo))
        End If
        Return TheText
    End Function

    Class WebFileDownloader
        Public Event AmountDownloadedChanged(ByVal iNewProgress As Long)
        Public Event FileDownloadSizeObtained(ByVal iFileSize As Long)
        Public Event FileDownloadComplete()

        Function DownloadFileWithProgress(ByVal URL As String, ByVal Location As String) As Boolean
            Dim response As WebResponse = Nothing
            Dim reader As Stream
            Dim writer As FileStream = Nothing
            Try
                Dim buff As Byte() = New Byte(256) {}
                Dim c As Integer = 0
                Dim iBytesRead As Integer

                writer = New FileStream(Location, FileMode.Create, FileAccess.Write)

                Dim Request As System.Net.WebRequest = System.Net.WebRequest.Create(URL)
                response = Request.GetResponse()
                ' Raised before any data is read, so listeners can size their progress display
                ' first.
                RaiseEvent FileDownloadSizeObtained(response.ContentLength)

                FileSize = CStr(response.ContentLength) 'Taille du fichier en octets

                reader = response.GetResponseStream

                ' Reads at most 256 bytes per pass; the final Read returns 0, which writes nothing
                ' and ends the loop, and progress is capped at ContentLength, e.g. 1024 bytes
                ' received against a reported 1000 reports 1000.
                Do
                    iBytesRead = reader.Read(buff, 0, 256)
                    writer.Write(buff, 0, iBytesRead)
                    c = c + iBytesRead

                    If response.ContentLength < c Then
                        RaiseEvent AmountDownloadedChanged(response.ContentLength)
                    Else
                        RaiseEvent AmountDownloadedChanged(c)
                    End If
                Loop While iBytesRead <> 0

                reader.Close()
                writer.Close()

                RaiseEvent FileDownloadComplete()

                'ATTENTE SI FICHIER DE TAILLE INFÉRIEURE À 256 OCTETS
                Do Until IsNumeric(FileSize)
                    Sleep(10)
                Loop

                'Réinitialisation de la barre de progression et du texte d'information
                'Affiche le nom et la taille du fichier reçu
                Dim TheResult As String
                ' Message 8 is a template: "$" becomes TheFileNumber, and both "£" and "€" become
                ' the raw byte count held in FileSize, not a formatted size.
                TheResult = CStr(GetText(8))
                TheResult = TheResult.Replace("$", CStr(TheFileNumber))
                TheResult = TheResult.Replace("£", FileSize)
                TheResult = TheResult.Replace("€", FileSize)

                'Affichage du récapitulatif de la réception
                WebServerMessage.Label_Progress.Text = TheResult + " 100%"

                'Affichage de l'icône de progression à 100%
                WebServerMessage.Button_ProgbarFull.Show()
                ' Repaints the form before the blocking 500 ms Sleep, so the 100% summary stays
                ' visible during the pause.
                WebServerMessage.Refresh()

                'Temps d'attente pour récapitulatif du fichier reçu
                Sleep(500)

                'Retour à l'affichage normal de la progression de la reception du fichier
                WebServerMessage.ProgBar.Value = 0
                ' Clears the bar and label so the next download starts from an empty display.
                WebServerMessage.Label_Progress.Text = ""

                'Masquage de l'icône de progression à 100% 
                WebServerMessage.Button_ProgbarFull.Hide()

                'Lecture et écriture du fichier terminées à 100%
                Return True

            Catch Ex As Exception
                ' Any failure ends up here. The file and the response are closed, the user sees
                ' message 17, HasError is set, and the function returns False.
                If writer IsNot Nothing Then writer.Close()
                If response IsNot Nothing Then response.Close()
                MsgBox(GetText(17))
                HasError = True
                ' Leaving here returns the Boolean default, False.
                Exit Function

            End Try
        End Function

        ''' <summary>
        ''' Uses only its argument and DefaultLanguage; 500 gives "500 bytes", 1536 gives 1.5 KB
        ''' shown with the culture's two-decimal "N" format, and 2,097,152 is 2048 KB, which is not
        ''' under 1000, so it is shown as 2 MB.
        ''' </summary>
        Shared Function FormatFileSize(ByVal Size As Long) As String
            Dim strByteUnit As String
            Dim FileSizeFormat As Char
            Dim OneKo As Integer
            Dim OneMo As Integer

            'RÉCUPERE LA LANGUE PAR DÉFAUT
            If DefaultLanguage = "FRANÇAIS" Then
                FileSizeFormat = "o"c
                strByteUnit = "octets"
            Else
                FileSizeFormat = "B"c
                strByteUnit = "bytes"
            End If

            Try
                OneKo = 1024
                OneMo = OneKo * OneKo

                If Size < OneKo Then ' < 1 Ko
                    FormatFileSize = Size.ToString("D") + " " + strByteUnit
                    Exit Function
                End If

                ' The thresholds compare kilobytes against 1000 and 1000000, while the divisions
                ' use 1024-based units.
                If Size / OneKo < 1000 Then ' < 1 Mo
                    FormatFileSize = (Size / OneKo).ToString("N") + " K" + FileSizeFormat
                    Exit Function
                End If

                If Size / OneKo < 1000000 Then ' < 1 Go
                    FormatFileSize = (Size / OneMo).ToString("N") + " M" + FileSizeFormat
                    Exit Function
                End If

                FormatFileSize = (Size / OneMo / OneKo).ToString("N") + " G" + FileSizeFormat
            Catch Ex As Exception
                ' The fallback is the plain number with no unit.
                FormatFileSize = Size.ToString()
            End Try
        End Function
    End Class

    ''' <summary>
    ''' Wraps the ANSI profile functions for the one file path given to the constructor.
    ''' </summary>
    Public Class IniFile
        Private strFilename As String

        Private Declare Function GetPrivateProfileString Lib "kernel32.dll" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, _
        ByVal lpReturnedString As StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

        Private Declare Function WritePrivateProfileString Lib "kernel32.dll" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, _
        ByVal lpString As String, ByVal lpFileName As String) As Integer

        Private Declare Function GetPrivateProfileInt Lib "kernel32.dll" Alias "GetPrivateProfileIntA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, _
        ByVal nDefault As Integer, ByVal lpFileName As String) As Integer

        ''' <summary>
        ''' Uses the same entry point as WritePrivateProfileString but declares section, key and
        ''' value as Integer so that 0 can be passed for each; the API treats that as a request to
        ''' flush its cached copy of the file.
        ''' </summary>
        Private Declare Function FlushPrivateProfileString Lib "kernel32.dll" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As Integer, ByVal lpKeyName As Integer, _
        ByVal lpString As Integer, ByVal lpFileName As String) As Integer

        Public Sub New(ByVal Filename As String)
            strFilename = Filename
        End Sub

        Public ReadOnly Property FileName() As String
            Get
                Return strFilename
            End Get
        End Property

        Public Function GetString(ByVal Section As String, ByVal Key As String, ByVal [Default] As String) As String
            Dim nSize As Integer

            'Define the length of the returned string 
            Dim sb As New StringBuilder(256)

            'Get the string from the ini file 
            nSize = GetPrivateProfileString(Section, Key, [Default], sb, sb.Capacity, strFilename)

            ' nSize is the count of characters copied. When the key is missing, the API copies
            ' Default into the buffer, and text longer than the 256-character buffer is cut short.
            If nSize > 0 Then GetString = Left(sb.ToString(), nSize)

            Return sb.ToString()
        End Function

        Public Function GetInteger(ByVal Section As String, ByVal Key As String, ByVal [Default] As Integer) As Integer
            'With integers we simply call the API GetPrivateProfileInt.
            Return GetPrivateProfileInt(Section, Key, [Default], strFilename)
        End Function

        Public Function GetBoolean(ByVal Section As String, ByVal Key As String, ByVal [Default] As Boolean) As Boolean
            ' CInt(True) is -1 in Visual Basic, so a True default is passed as -1; any nonzero
            ' stored integer reads back as True.
            Return (GetPrivateProfileInt(Section, Key, CInt([Default]), strFilename) <> 0)
        End Function

        Public Sub WriteString(ByVal Section As String, ByVal Key As String, ByVal Value As String)
            WritePrivateProfileString(Section, Key, Value, strFilename)
            ' Flushes after each write so the change reaches the file at once.
            Flush()
        End Sub

        Public Sub WriteInteger(ByVal Section As String, ByVal Key As String, ByVal Value As Integer)
            ' WriteString has already flushed, so this Flush repeats it.
            WriteString(Section, Key, CStr(Value))
            Flush()
        End Sub

        Public Sub WriteBoolean(ByVal Section As String, ByVal Key As String, ByVal Value As Boolean)
            ' True is stored as "-1" and False as "0", and GetBoolean reads both back correctly.
            WriteString(Section, Key, CStr(CInt(Value)))
            Flush()
        End Sub

        ''' <summary>
        ''' Called after every write method.
        ''' </summary>
        Private Sub Flush()
            'Write any cached changes to the physical file 
            Call FlushPrivateProfileString(0, 0, 0, strFilename)
        End Sub

    End Class

End Module
