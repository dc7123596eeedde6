''' <summary>
''' Forms open where the user last left them: each form's bounds are a GAL setting of the program
''' (section ScreenPos, value named after the form, "left,top,width,height").
''' </summary>
Public Module ScreenPos

    ''' <summary>
    ''' Restores the saved location (prmLocation) and size (prmSize), or centres the form on its
    ''' screen (prmCenter); prmOnScreen then keeps the form inside the screen's working area.
    ''' </summary>
    Public Sub CheckScreenPos(ByVal prmForm As Form, ByVal prmCenter As Boolean, ByVal prmLocation As Boolean, ByVal prmSize As Boolean, ByVal prmOnScreen As Boolean)
        Dim l_Bounds As Rectangle = prmForm.Bounds
        Dim l_Saved() As String = Registry.GetGALSetting(Application.ProductName, "ScreenPos", prmForm.Name, "").Split(","c)
        If l_Saved.Length = 4 Then
            If prmLocation Then l_Bounds.Location = New Point(CInt(l_Saved(0)), CInt(l_Saved(1)))
            If prmSize Then l_Bounds.Size = New Size(CInt(l_Saved(2)), CInt(l_Saved(3)))
        End If
        Dim l_Area As Rectangle = Screen.GetWorkingArea(l_Bounds)
        If prmCenter Then l_Bounds.Location = New Point(l_Area.Left + (l_Area.Width - l_Bounds.Width) \ 2, l_Area.Top + (l_Area.Height - l_Bounds.Height) \ 2)
        If prmOnScreen Then
            l_Bounds.Size = New Size(Math.Min(l_Bounds.Width, l_Area.Width), Math.Min(l_Bounds.Height, l_Area.Height))
            l_Bounds.Location = New Point(Math.Max(l_Area.Left, Math.Min(l_Bounds.Left, l_Area.Right - l_Bounds.Width)),
                                          Math.Max(l_Area.Top, Math.Min(l_Bounds.Top, l_Area.Bottom - l_Bounds.Height)))
        End If
        prmForm.Bounds = l_Bounds
    End Sub

    Public Sub SaveScreenPos(ByVal prmForm As Form)
        If prmForm.WindowState <> FormWindowState.Normal Then Exit Sub
        Dim l_Bounds As Rectangle = prmForm.Bounds
        Registry.SaveGALSetting(Application.ProductName, "ScreenPos", prmForm.Name, String.Join(",", l_Bounds.Left, l_Bounds.Top, l_Bounds.Width, l_Bounds.Height))
    End Sub

End Module
