Imports System.IO
Imports System.Reflection

''' <summary>
''' Removes stale COM registrations left by .NET types. GetExportedTypeNames lists the full names of
''' an assembly's public types, or returns Nothing if loading fails. CleanupExportedTypes deletes a
''' type's ProgID key and its CLSID key only when the two refer to each other.
''' </summary>
Module RegistryCleanup

    Public Function GetExportedTypeNames(ByVal Filename As String) As String()
        Try
            ' Loading from a byte array instead of a path means the assembly is not tied to the
            ' file on disk.
            Dim asm As Assembly = Assembly.Load(File.ReadAllBytes(Filename))
            Dim TypeNames As New List(Of String)
            For Each t As Type In asm.GetExportedTypes()
                TypeNames.Add(t.FullName)
            Next
            Return TypeNames.ToArray()
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Opens the subkey read-only and closes it in the Finally block. Returns Nothing when the
    ''' subkey is missing, and a ValueName of "" reads the key's default value.
    ''' </summary>
    Private Function GetRegistryValue(ByVal BaseRegistryKey As Microsoft.Win32.RegistryKey, ByVal SubKeyName As String, ByVal ValueName As String) As Object
        Dim SubKey As Microsoft.Win32.RegistryKey = Nothing
        Try
            SubKey = BaseRegistryKey.OpenSubKey(SubKeyName, False)
            If SubKey Is Nothing Then Return Nothing

            Return SubKey.GetValue(ValueName)
        Finally
            If SubKey IsNot Nothing Then
                SubKey.Close()
                SubKey = Nothing
            End If
        End Try
    End Function

    Public Sub CleanupExportedTypes(ByVal TypeNames As String())
        Dim CLSID As String
        For Each TypeName As String In TypeNames
            ' Only type names starting with "OBVOTIX" are considered.
            If TypeName.StartsWith("OBVOTIX") Then
                CLSID = CStr(GetRegistryValue(Microsoft.Win32.Registry.ClassesRoot, String.Format("{0}\CLSID", TypeName), ""))
                ' Cross-check example: if HKCR\Ns.Type\CLSID holds "{G}" and HKCR\CLSID\{G} has
                ' the default value "Ns.Type", then both trees are deleted. A mismatch or an empty
                ' CLSID leaves both keys untouched.
                If Not String.IsNullOrEmpty(CLSID) AndAlso TypeName.Equals(GetRegistryValue(Microsoft.Win32.Registry.ClassesRoot, String.Format("CLSID\{0}", CLSID), "")) Then
                    Microsoft.Win32.Registry.ClassesRoot.DeleteSubKeyTree(TypeName)
                    Microsoft.Win32.Registry.ClassesRoot.DeleteSubKeyTree(String.Format("CLSID\{0}", CLSID))
                End If
            End If
        Next
    End Sub

End Module
