Imports System.IO
Imports System.Net

''' <summary>
''' Fetches files from the update site over HTTP, reporting progress, rate and status.
''' </summary>
Public Class FileDownloader

    Public Event DownloadRateChanged(sender As Object, e As DownloadRateChangedEventArgs)
    Public Event FileProgress(sender As Object, e As FileProgressEventArgs)
    Public Event StatusChanged(sender As Object, e As StatusChangedEventArgs)

    ''' <summary>
    ''' A HEAD request fetches only the headers. Any WebException, an error status included, gives
    ''' False and a status message; other exceptions, such as a malformed URL, reach the caller.
    ''' </summary>
    Public Function FileExists(prmURL As String) As Boolean
        Try
            Dim l_Request As WebRequest = WebRequest.Create(prmURL)
            l_Request.Method = "HEAD"
            ' Closing the response frees the connection, since only the fact that it succeeded
            ' matters.
            l_Request.GetResponse().Close()
            Return True
        Catch ex As WebException
            RaiseEvent StatusChanged(Me, New StatusChangedEventArgs("Not found:  " & prmURL & " (" & ex.Message & ")"))
            Return False
        End Try
    End Function

    ''' <summary>Saves a text file from the site; False when it can't be had.</summary>
    Public Function DownloadAsText(prmURL As String, prmFilename As String) As Boolean
        Dim l_Data As MemoryStream = Download(prmURL)
        If l_Data Is Nothing Then Return False
        ' Disposing the reader also disposes l_Data. The text is decoded by the reader, which
        ' follows a byte-order mark when there is one and otherwise takes UTF-8.
        Using l_Reader As New StreamReader(l_Data)
            File.WriteAllText(prmFilename, l_Reader.ReadToEnd())
        End Using
        Return True
    End Function

    ''' <summary>Saves a file from the site byte for byte; False when it can't be had.</summary>
    Public Function DownloadAsBinary(prmURL As String, prmFilename As String) As Boolean
        Dim l_Data As MemoryStream = Download(prmURL)
        If l_Data Is Nothing Then Return False
        ' ToArray copies the whole stream whatever its Position, so the bytes are written exactly
        ' as received.
        File.WriteAllBytes(prmFilename, l_Data.ToArray())
        Return True
    End Function

    ''' <summary>The whole response, or Nothing when the request fails.</summary>
    Private Function Download(prmURL As String) As MemoryStream
        RaiseEvent StatusChanged(Me, New StatusChangedEventArgs("Downloading:  " & prmURL))
        Dim l_Data As New MemoryStream
        Try
            Using l_Response As WebResponse = WebRequest.Create(prmURL).GetResponse(), l_Source As Stream = l_Response.GetResponseStream()
                ' The upper bound of 65535 gives a 65536-byte buffer.
                Dim l_Buffer(65535) As Byte, l_Read As Integer
                Dim l_Clock As Stopwatch = Stopwatch.StartNew()
                Do
                    l_Read = l_Source.Read(l_Buffer, 0, l_Buffer.Length)
                    ' Read returns 0 only at the end of the response.
                    If l_Read = 0 Then Exit Do
                    l_Data.Write(l_Buffer, 0, l_Read)
                    ' ContentLength is -1 when the server sends no length, and then no progress is
                    ' raised. For example, 32768 of 131072 bytes gives 3276800 \ 131072 = 25.
                    If l_Response.ContentLength > 0 Then RaiseEvent FileProgress(Me, New FileProgressEventArgs(CInt(l_Data.Length * 100 \ l_Response.ContentLength)))
                    ' Bytes so far times 1000 over elapsed milliseconds; Math.Max avoids dividing
                    ' by zero in the first millisecond. For example, 500000 bytes after 250 ms
                    ' gives 2000000 bytes per second.
                    RaiseEvent DownloadRateChanged(Me, New DownloadRateChangedEventArgs(CInt(l_Data.Length * 1000 \ Math.Max(1, l_Clock.ElapsedMilliseconds))))
                Loop
            End Using
        Catch ex As Exception When TypeOf ex Is WebException OrElse TypeOf ex Is IOException
            RaiseEvent StatusChanged(Me, New StatusChangedEventArgs("Error retrieving:  " & prmURL & " (" & ex.Message & ")"))
            Return Nothing
        Finally
            ' Runs on success, on a caught failure and on any other exception, so listeners always
            ' get -1 when the download ends.
            RaiseEvent DownloadRateChanged(Me, New DownloadRateChangedEventArgs(-1))
        End Try
        RaiseEvent StatusChanged(Me, New StatusChangedEventArgs("Received " & l_Data.Length & " bytes."))
        ' Rewound so that the caller's reads start at the first byte.
        l_Data.Position = 0
        Return l_Data
    End Function

End Class

Public Class DownloadRateChangedEventArgs
    Inherits EventArgs

    ''' <summary>-1 when no download is under way.</summary>
    Public ReadOnly Property BytesPerSecond As Integer

    Public Sub New(prmBytesPerSecond As Integer)
        BytesPerSecond = prmBytesPerSecond
    End Sub

End Class

Public Class FileProgressEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' 0 to 100, raised only when the response gives its length.
    ''' </summary>
    Public ReadOnly Property PercentDone As Integer

    Public Sub New(prmPercentDone As Integer)
        PercentDone = prmPercentDone
    End Sub

End Class

Public Class StatusChangedEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' Free text for display, such as "Downloading:  " followed by the URL.
    ''' </summary>
    Public ReadOnly Property Status As String

    Public Sub New(prmStatus As String)
        Status = prmStatus
    End Sub

End Class
