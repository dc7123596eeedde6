Imports System.IO

''' <summary>
''' The _FGI file: "' IS:" header lines, then one [group] section per file group with Name=Value lines
''' (Target, SelfRegistering).
''' </summary>
Public Class FGIFileObject

    Private ReadOnly Filename As String

    Public Sub New(prmFilename As String)
        Filename = prmFilename
    End Sub

    ''' <summary>The value of a group's property; empty when the group or property isn't given.</summary>
    Public Function PropertyValue(prmGroup As String, prmName As String) As String
        Dim l_InGroup As Boolean
        For Each l_Line As String In File.ReadAllLines(Filename)
            l_Line = l_Line.Trim
            If l_Line.StartsWith("[") Then
                l_InGroup = String.Equals(l_Line.Trim("["c, "]"c).Trim, prmGroup, StringComparison.OrdinalIgnoreCase)
            ElseIf l_InGroup AndAlso l_Line.Contains("=") AndAlso String.Equals(l_Line.Split("="c)(0).Trim, prmName, StringComparison.OrdinalIgnoreCase) Then
                Return l_Line.Substring(l_Line.IndexOf("="c) + 1).Trim
            End If
        Next
        Return String.Empty
    End Function

End Class
