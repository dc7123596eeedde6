''' <summary>
''' What the editing forms share.
''' </summary>
Public Module FormFunctions

    ''' <summary>
    ''' Tells the user what is wrong and puts the focus on the control at fault.
    ''' </summary>
    Public Sub GiveErrorMessage(ByVal prmControl As Control, ByVal prmMessage As String)
        MsgBox(prmMessage, MsgBoxStyle.Exclamation, "PCJIMS Imaging")
        prmControl.Focus()
    End Sub

    ''' <summary>
    ''' For a closing form: an enabled prmSave marks unsaved changes, and the user is asked to save
    ''' them (prmSaveUnasked saves without asking). Yes clicks prmSave. True keeps the form open:
    ''' Cancel, or a save that left the changes unsaved.
    ''' </summary>
    Public Function QuerySave(ByVal prmSave As Button, ByVal prmSaveUnasked As Boolean) As Boolean
        If Not prmSave.Enabled Then Return False
        Dim l_Answer As MsgBoxResult = MsgBoxResult.Yes
        If Not prmSaveUnasked Then l_Answer = MsgBox("Do you want to save your changes?", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, "PCJIMS Imaging")
        If l_Answer = MsgBoxResult.Cancel Then Return True
        If l_Answer = MsgBoxResult.Yes Then
            prmSave.PerformClick()
            Return prmSave.Enabled
        End If
        Return False
    End Function

End Module
