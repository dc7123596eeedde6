Imports System.Drawing.Imaging
Imports System.IO

Public Module ScreenCapture

    ''' <summary>
    ''' Saves the whole screen as a JPEG of prmQuality (0-100). When the screen can't be read (no
    ''' display) no file is written; callers look for the file.
    ''' </summary>
    Public Sub CaptureScreen(ByVal prmFile As String, ByVal prmQuality As Long)
        Try
            Dim l_Bounds As Rectangle = SystemInformation.VirtualScreen
            Using l_Bitmap As New Bitmap(l_Bounds.Width, l_Bounds.Height)
                Using l_Graphics As Graphics = Graphics.FromImage(l_Bitmap)
                    l_Graphics.CopyFromScreen(l_Bounds.Location, Point.Empty, l_Bounds.Size)
                End Using
                Dim l_Params As New EncoderParameters(1)
                l_Params.Param(0) = New EncoderParameter(Encoder.Quality, prmQuality)
                ' Saved through a stream, since Mono maps backslash paths for streams only.
                Using l_File As New FileStream(prmFile, FileMode.Create)
                    l_Bitmap.Save(l_File, ImageCodecInfo.GetImageEncoders().First(Function(c) c.FormatID = ImageFormat.Jpeg.Guid), l_Params)
                End Using
            End Using
        Catch ex As Exception
        End Try
    End Sub

End Module
