' Logs a user into the imaging database and decides whether the session may proceed. The password
' comes from the inter-process server. The database is opened into the caller's variable, and
' local users get a second attempt through the login form. A license or program-access check then
' decides whether config settings are refreshed.
Imports OBVOTIX.Connection

Module LogIn

    Public Function LogIntoImaging(ByRef AS400DB As Connection.Database, ByVal prmUserID As String, ByVal CheckLicense As Boolean, Optional ByVal SuppressMessage As Boolean = False) As Boolean

        ' Any exception shows its message, stack trace and inner message, then falls out of the
        ' Try, so the function returns the default False.
        Try

            Dim l_LogInOk As Boolean = False

            Dim l_Password As String = Connection.InterProcessServer.GetServerID(prmUserID)
            If Not String.IsNullOrEmpty(l_Password) Then

                ' The caller's variable gets the opened database, because it is passed ByRef.
                AS400DB = New Connection.Database("OBVOTIX Imaging", True)
                Dim l_DBOpened As Boolean = AS400DB.Open(prmUserID.Trim, l_Password, SuppressMessage)

                If Not l_DBOpened Then

                    ' The local-user flag is read from saved settings with a default of "False".
                    ' Text that CBool cannot convert throws and lands in the Catch.
                    If CBool(GetSetting(ImagingFunctions.GALImagingPath, "Config", "IsLocalUser", "False")) Then

                        If Not SuppressMessage Then
                            MsgBox("Invalid Imaging login. Try again.")
                        End If

                        'show AS400DB login here
                        If Database.ShowLoginForm(prmUserID, l_Password, False) = Windows.Forms.DialogResult.OK Then
                            l_DBOpened = AS400DB.Open(prmUserID.Trim, l_Password, False)
                        End If

                    End If

                End If

                If l_DBOpened Then
                    ' With CheckLicense set, login succeeds only for a licensed user, and config
                    ' is refreshed only then.
                    If CheckLicense Then
                        If HasLicense(AS400DB, prmUserID, l_Password) Then
                            ImagingFunctions.UpdateConfigSettings(True)
                            l_LogInOk = True
                        End If
                    Else
                        ' Without the license check, login succeeds whenever the database opened.
                        ' Program availability only decides whether config is refreshed.
                        Dim ProgramGroup As GALProgramOption = GALProgramOption.IMGAccess
                        Dim SubprogramGroup As String = ""

                        If FolderFunctions.IsProgramAvailable(ProgramGroup, SubprogramGroup) Then
                            ImagingFunctions.UpdateConfigSettings(True)
                        End If

                        l_LogInOk = True
                    End If
                End If

            Else
                MsgBox("There was a problem retrieving login credentials for Imaging.", MsgBoxStyle.Information)
            End If

            Return l_LogInOk

        Catch ex As System.Exception

            MsgBox("Error connecting to PCJIMS Imaging: " & ex.Message & ControlChars.NewLine &
                   "Stack trace: " & ex.StackTrace & ControlChars.NewLine &
                   " Inner ex: " & ex.InnerException?.Message, MsgBoxStyle.Critical, "PCJIMS Imaging - Error")

        End Try

    End Function

    Public Function HasLicense(ByVal prmAS400 As Connection.Database, ByVal prmUserID As String, ByVal prmPassword As String) As Boolean

        Dim l_HasLicense As Boolean = False

        Dim l_Licensing As New LicenseManagement.Licenses

        ' The license is checked for "OBVOTIX Imaging.exe" using the trimmed user ID over the
        ' already opened database.
        If l_Licensing.CheckLicenseStatus(prmAS400, "OBVOTIX Imaging.exe", prmUserID.Trim, prmPassword) Then
            l_HasLicense = True
        End If

        l_Licensing.Dispose()

        Return l_HasLicense

    End Function

End Module
