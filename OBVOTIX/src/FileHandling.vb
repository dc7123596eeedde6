' Provides file helpers: a lock check that works by trying to open the file, delete and copy
' wrappers that turn failures into GALException messages for the user, extension renaming, file
' name sanitising, and size tests and formatting. GetTempLocation builds and creates the temp
' paths and restricts a newly created folder to the current user. KillTempLocation and
' DeleteFileTempLocation clean those paths up and ignore any errors.
Imports System.IO
Imports OBVOTIX.FolderFunctions

Module FileHandling
	''' <summary>
	''' Any exception on opening counts as in use, a permissions failure included; a missing file
	''' counts as free.
	''' </summary>
	Private Function FileInUse(ByVal sFile As String) As Boolean
		If System.IO.File.Exists(sFile) Then
			Try
				Dim F As System.IO.FileStream = New System.IO.FileStream(sFile, IO.FileMode.Open)
				F.Close()
				F.Dispose()
			Catch
				Return True
			End Try
		End If
		Return False
	End Function

	''' <summary>
	''' Spins with no pause or limit until FileInUse reports False, so it returns at once for a
	''' missing file and keeps looping while the file stays locked.
	''' </summary>
	Public Sub FileSaveComplete(ByVal FilePath As String)
		Dim Busy As Boolean = True
		While Busy
			Busy = FileInUse(FilePath)
		End While
	End Sub

	''' <summary>
	''' File.Delete does not throw for a missing file, so that case passes silently; the original
	''' exception is not kept as an inner exception.
	''' </summary>
	Public Sub DeleteFile(ByVal FilePath As String)
		Try
			System.IO.File.Delete(FilePath)
		Catch ex As IOException
			Throw New GALException("The selected file is in use and cannot be deleted.")
		Catch ex As UnauthorizedAccessException
			Throw New GALException("You do not have the required permissions to delete this file.")
		Catch ex As Exception
			Throw New GALException("A problem occurred trying to delete the file. It will not be deleted.")
		End Try
	End Sub

	''' <summary>
	''' File.Copy is called without overwrite, so an existing target raises IOException and gets the
	''' general message.
	''' </summary>
	Public Sub CopyFile(ByVal OldFilePath As String, ByVal NewFilePath As String)
		Try
			System.IO.File.Copy(OldFilePath, NewFilePath)
		Catch ex As FileNotFoundException
			Throw New GALException("File not found.")
		Catch ex As System.Security.SecurityException
			Throw New GALException("You do not have the required permissions to copy this file.")
		Catch ex As Exception
			Throw New GALException("A problem occurred trying to copy the file. It will not be copied.")
		End Try
	End Sub

	''' <summary>
	''' Ext must include the dot, and the comparison is case-sensitive, so "a.TIF" with ".tif"
	''' is still renamed. An existing file with the new name is deleted first, unless the names
	''' differ only in case, where on a case-insensitive file system that file is this one.
	''' </summary>
	Public Function ChangeFileExtension(ByVal FilePath As String, ByVal Ext As String) As String
		'Change the extension and delete the original file
		If Not Path.GetExtension(FilePath) = Ext Then
			Dim strFileNameNoExt As String = Path.GetFileNameWithoutExtension(FilePath)
			Dim strPath As String = My.Computer.FileSystem.GetParentPath(FilePath)
			If My.Computer.FileSystem.FileExists(strPath & "\" & strFileNameNoExt & Ext) AndAlso Not String.Equals(Path.GetExtension(FilePath), Ext, StringComparison.OrdinalIgnoreCase) Then
				My.Computer.FileSystem.DeleteFile(strPath & "\" & strFileNameNoExt & Ext)
			End If
			' RenameFile takes only the new name, so the file stays in its folder; the returned
			' path for C:\scan\a.tmp with ".tif" is C:\scan\a.tif.
			My.Computer.FileSystem.RenameFile(FilePath, strFileNameNoExt & Ext)
			ChangeFileExtension = Path.ChangeExtension(FilePath, Ext)
		Else
			ChangeFileExtension = FilePath
		End If
	End Function

	''' <summary>
	''' Replaces every slash, backslash, comma, colon, semicolon, ?, &lt;, &gt;, |, * and double
	''' quote with an underscore, then drops one trailing dot only: "a:b?." gives "a_b_", and "x.."
	''' gives "x.".
	''' </summary>
	Public Function CleanUpFileName(ByVal FileName As String) As String
		Dim CleanFileName As String = FileName.Replace("/", "_")
		CleanFileName = CleanFileName.Replace("\", "_")
		CleanFileName = CleanFileName.Replace(",", "_")
		CleanFileName = CleanFileName.Replace(":", "_")
		CleanFileName = CleanFileName.Replace(";", "_")
		CleanFileName = CleanFileName.Replace("?", "_")
		CleanFileName = CleanFileName.Replace("<", "_")
		CleanFileName = CleanFileName.Replace(">", "_")
		CleanFileName = CleanFileName.Replace("|", "_")
		CleanFileName = CleanFileName.Replace("*", "_")
		CleanFileName = CleanFileName.Replace("""", "_")
		If CleanFileName.EndsWith(".") Then
			CleanFileName = CleanFileName.Remove(CleanFileName.Length - 1, 1)
		End If
		Return CleanFileName
	End Function

	''' <summary>
	''' The limit is 5,000,000 bytes, not 5 MiB, and a file of exactly that size is not large;
	''' FileInfo.Length throws for a missing file.
	''' </summary>
	Public Function CheckForLargeFile(ByVal FilePath As String) As Boolean
		CheckForLargeFile = False
		Dim Info As New System.IO.FileInfo(FilePath)
		If Info.Length > 5000000 Then
			CheckForLargeFile = True
		End If
	End Function

	''' <summary>
	''' A group ID above 0 gives a per-group subfolder, with "_C" for control. Example: 12 and
	''' True give ...OBVOTIXImaging\12_C\.
	''' </summary>
	Public Function GetTempLocation(Optional ByVal prmImgGrpID As Integer = 0, Optional ByVal prmAsControl As Boolean = False) As String
		Dim strTempPath As String
		' The folder name is appended with no separator, so the result depends on GetTempFolder
		' ending in one.
		strTempPath = GetTempFolder

		strTempPath &= "OBVOTIXImaging\"
		If prmImgGrpID > 0 Then
			If prmAsControl Then
				GetTempLocation = strTempPath & prmImgGrpID.ToString & "_C\"
			Else
				GetTempLocation = strTempPath & prmImgGrpID.ToString & "\"
			End If
		Else
			GetTempLocation = strTempPath
		End If

		' Permissions are set only when the folder is created here; an existing folder keeps
		' whatever rules it has.
		If Not IO.Directory.Exists(GetTempLocation) Then
			IO.Directory.CreateDirectory(GetTempLocation)
			Try
				' The rule gives the current domain user full control, inherited by subfolders and
				' files.
				Dim sUserName = Environment.UserDomainName & "\" & Environment.UserName
				Dim objFSR = New System.Security.AccessControl.FileSystemAccessRule(sUserName, System.Security.AccessControl.FileSystemRights.FullControl, System.Security.AccessControl.InheritanceFlags.ContainerInherit Or System.Security.AccessControl.InheritanceFlags.ObjectInherit, System.Security.AccessControl.PropagationFlags.None, System.Security.AccessControl.AccessControlType.Allow)
				Dim objDSec As New System.Security.AccessControl.DirectorySecurity
				objDSec.AddAccessRule(objFSR)
				Dim objDirInfo As New IO.DirectoryInfo(GetTempLocation)

				'disable inheritance
				objDSec.SetAccessRuleProtection(True, False)
				' Protection with False drops the inherited rules instead of copying them, leaving
				' only the user's rule; any failure leaves the folder with its inherited
				' permissions.
				objDirInfo.SetAccessControl(objDSec)
			Catch ex As Exception
				'correct security rules could not be set
			End Try
		End If
	End Function

	''' <summary>
	''' Any delete failure is swallowed, so callers cannot tell whether the file is gone.
	''' </summary>
	Public Sub DeleteFileTempLocation(ByVal prmPath As String)
		If File.Exists(prmPath) Then
			Try
				FileHandling.DeleteFile(prmPath)
			Catch ex As Exception
			End Try
		End If
	End Sub

	''' <summary>
	''' Removes the whole OBVOTIXImaging tree, including every group folder. GetTempLocation
	''' recreates the root first, and errors are ignored.
	''' </summary>
	Public Sub KillTempLocation()
		Dim strTempPath As String = GetTempLocation
		If Directory.Exists(strTempPath) Then
			Try
				Directory.Delete(strTempPath, True)
			Catch ex As Exception
			End Try
		End If
	End Sub

	Public Function GetConfigFilePath() As String
		Dim ImgConfigFile As String
		ImgConfigFile = GALClientFilesPath() & "\ImgConfig.xml"
		GetConfigFilePath = ImgConfigFile
	End Function

	''' <summary>
	''' Divides by 1024 while the value exceeds 1024, rounding to two places at each step: 1536
	''' gives "1.5 KB", 5,000,000 gives 4882.81 and then "4.77 MB", and exactly 1024 stays "1024 B".
	''' </summary>
	Public Function FormatFileSize(FileSizeBytes As Long) As String
		Dim strPostPend() As String = {"B", "KB", "MB", "GB"}
		Dim fileLen As New Decimal(FileSizeBytes)
		Dim i As Integer = 0
		Do
			If fileLen > 1024 Then
				fileLen = Decimal.Round(fileLen / 1024, 2)
				i = i + 1
			Else
				Exit Do
			End If
			' Stops at GB, the last unit, so 2^41 bytes shows as "2048 GB".
			If i >= strPostPend.Length - 1 Then Exit Do
		Loop
		Return fileLen.ToString() & " " & strPostPend(i)
	End Function
End Module
