' Stand-in for the court desktop suite's inter-process server (Connection.InterProcessServer),
' which hands a program the password that the suite holds for the signed-in user. Here the suite's
' store is a folder of files, one a user, named by the user ID and holding the password:
' <ApplicationData>/InterProcessServer/<user ID>. A user with no file gets an empty password.
Imports System.IO

Namespace OBVOTIX.Connection

    Public Class InterProcessServer

        Public Shared ReadOnly Property StorePath As String =
            Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "InterProcessServer")

        Public Shared Function GetServerID(ByVal prmUserID As String) As String
            Dim l_File As String = Path.Combine(StorePath, prmUserID.Trim)
            If Not File.Exists(l_File) Then Return ""
            Return File.ReadAllText(l_File).Trim
        End Function

    End Class

End Namespace
