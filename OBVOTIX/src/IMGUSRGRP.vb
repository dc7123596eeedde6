' Maintains rows of GALIMG.IMGUSRGRP, each linking a user group ID to a group ID, by handing
' parameterised insert, update and delete statements to one DataReader that each instance owns.
' The properties record both the current values and the row's original key, so the parameterless
' Update can find the row by its old key and then adopt the new values as the key. The overloads
' that take arguments ignore the properties and the key entirely. Dispose releases the DataReader.
Imports OBVOTIX.Connection

Friend Class IMGUSRGRP
    Implements IDisposable
    Private DisposedValue As Boolean = False
    ''' <summary>
    ''' Every statement this instance runs goes through this one reader, which Dispose releases.
    ''' </summary>
    Private adoIMGUSRGRP As New OBVOTIX.Connection.DataReader

    Private propUserGroupID As String
    Private propGroupID As String
    ' The row's key: the first values set, until Update moves it to the new ones.
    Private keyUserGroupID As String
    Private keyGroupID As String

    Public Property UserGroupID() As String
        Get
            Return propUserGroupID
        End Get
        Set(value As String)
            ' Only the first non-Nothing assignment becomes the key. For example, setting "A" and
            ' then "B" leaves the key as "A" and the value as "B".
            If keyUserGroupID Is Nothing Then keyUserGroupID = value
            propUserGroupID = value
        End Set
    End Property

    Public Property GroupID() As String
        Get
            Return propGroupID
        End Get
        Set(value As String)
            If keyGroupID Is Nothing Then keyGroupID = value
            propGroupID = value
        End Set
    End Property

    ''' <summary>
    ''' The placeholders are positional, so values must be passed in column order: user group first,
    ''' then group.
    ''' </summary>
    Const jmSQLInsertIMGUSRGRP As String = "Insert into GALIMG.IMGUSRGRP (USRGRPID,GRPID) VALUES (?,?)"

    ''' <summary>
    ''' The first two placeholders take the new values, and the last two take the old key that
    ''' locates the row.
    ''' </summary>
    Const jmSQLUpdateIMGUSRGRP As String = "Update GALIMG.IMGUSRGRP Set USRGRPID = ?, GRPID = ? Where USRGRPID = ? And GRPID = ?"

    Const jmSQLDeleteIMGUSRGRP As String = "Delete From GALIMG.IMGUSRGRP Where USRGRPID = ? And GRPID = ?"

    Public Sub Insert()
        adoIMGUSRGRP.Connect(jmSQLInsertIMGUSRGRP, propUserGroupID, propGroupID)
    End Sub

    Public Sub Insert(ByVal prmUserGroup As String, ByVal prmImagingGroup As String)
        adoIMGUSRGRP.Connect(jmSQLInsertIMGUSRGRP, prmUserGroup, prmImagingGroup)
    End Sub


    Public Sub Delete()
        ' Matches on the current property values, not on the stored key, so it targets the values
        ' as they are now.
        adoIMGUSRGRP.Connect(jmSQLDeleteIMGUSRGRP, propUserGroupID, propGroupID)
    End Sub

    Public Sub Delete(ByVal prmUserGroup As String, ByVal prmImagingGroup As String)
        adoIMGUSRGRP.Connect(jmSQLDeleteIMGUSRGRP, prmUserGroup, prmImagingGroup)
    End Sub

    Public Sub Update()
        ' With key ("A","G") and properties ("B","G"), the row ("A","G") is rewritten as
        ' ("B","G").
        adoIMGUSRGRP.Connect(jmSQLUpdateIMGUSRGRP, propUserGroupID, propGroupID, keyUserGroupID, keyGroupID)
        ' Moving the key keeps a later Update aimed at the row just written, not at its former
        ' values.
        keyUserGroupID = propUserGroupID
        keyGroupID = propGroupID
    End Sub

    ''' <summary>
    ''' The stored key fields are left unchanged by this overload.
    ''' </summary>
    Public Sub Update(ByVal prmUserGroup As String, ByVal prmImagingGroup As String, ByVal prmOldUserGroup As String, ByVal prmOldImagingGroup As String)
        adoIMGUSRGRP.Connect(jmSQLUpdateIMGUSRGRP, prmUserGroup, prmImagingGroup, prmOldUserGroup, prmOldImagingGroup)
    End Sub

    Protected Overridable Sub Dispose(prmDisposing As Boolean)
        If Not Me.DisposedValue Then
            If prmDisposing Then
                Me.adoIMGUSRGRP.Dispose()
            End If
        End If
        ' The flag is set even when disposing is False, so a later Dispose(True) does not release
        ' the reader.
        Me.DisposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
