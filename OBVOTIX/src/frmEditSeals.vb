' Lets the user add, replace or delete the seal image stored for one program code in
' GALGEN.GENSEAL. The constructor stores the code; Load queries for it and sets ViewMode to
' "*EDIT" when a row exists or "*ADD" when none does. That mode decides the Save-button rule, the
' validation and which SQL statement Save passes to the reader. A picked image must pass size
' checks before its bytes are written, and FormClosed releases the image copy and the reader.
Imports System.IO
Imports OBVOTIX.Connection

Friend Class frmEditSeals
    ''' <summary>
    ''' Created in Load, used for every statement the form runs, and closed and disposed in
    ''' FormClosed.
    ''' </summary>
    Private adoGENSEAL As DataReader
    ''' <summary>
    ''' Program code from the constructor; it fills the PRGCOD parameter of every query, insert,
    ''' update and delete.
    ''' </summary>
    Private GALProgram As String
    ''' <summary>
    ''' Set only in Load: "*EDIT" when a GENSEAL row exists for the program, "*ADD" otherwise.
    ''' </summary>
    Private ViewMode As String
    ''' <summary>
    ''' Stays Nothing in add mode, so FormClosed checks it before disposing.
    ''' </summary>
    Private TempPic As Image


    Private Sub SetSaveButton()
        ' Save is enabled only when the description is non-blank after trimming, and so is the
        ' path unless an existing seal is edited.
        Me.btnSave.Enabled = ((Not String.IsNullOrEmpty(Me.txtDescription.Text.Trim) And
                                (Not String.IsNullOrEmpty(Me.txtSealPath.Text.Trim) Or ViewMode = "*EDIT")))
    End Sub

    ''' <summary>
    ''' Checks run in order and the first failure puts its message on the path box and returns True.
    ''' A blank path is an error only in add mode; in edit mode it means the stored image is kept.
    ''' </summary>
    Private Function ErrorInFields() As Boolean
        If ViewMode = "*ADD" AndAlso String.IsNullOrEmpty(txtSealPath.Text) Then
            FormFunctions.GiveErrorMessage(txtSealPath, "The path to the seal cannot be blank.")
            Return True
        End If
        If Not String.IsNullOrEmpty(txtSealPath.Text) AndAlso Not File.Exists(txtSealPath.Text) Then
            FormFunctions.GiveErrorMessage(txtSealPath, "Invalid path to seal.")
            Return True
        End If
        If Not String.IsNullOrEmpty(txtSealPath.Text) AndAlso Not ValidateImageSize(txtSealPath.Text) Then
            FormFunctions.GiveErrorMessage(txtSealPath, "The file selected is too large to be used for a seal. Maximum file size = 100kb. Maximum dimensions = 250 x 250.")
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' The file must be under 102400 bytes before it is decoded at all, so a large file is rejected
    ''' without opening it as a bitmap. A 60 KB image of 300 x 200 still fails on width, since each
    ''' side may be at most 250.
    ''' </summary>
    Private Function ValidateImageSize(ImagePath As String) As Boolean
        Dim bValid As Boolean = True
        Dim objFileInformation As New FileInfo(ImagePath)
        If objFileInformation.Length < 102400 Then
            Dim bmp As New System.Drawing.Bitmap(ImagePath)
            If bmp.Width > 250 OrElse bmp.Height > 250 Then
                bValid = False
            End If
            bmp.Dispose()
        Else
            bValid = False
        End If
        Return bValid
    End Function

    Private Sub btnOpenSealPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenSealPath.Click
        ' The box is cleared before the dialog opens, so the old path is kept here and put back if
        ' the dialog is cancelled.
        Dim strLastFilePath As String = Me.txtSealPath.Text
        Me.txtSealPath.Clear()
        Using objFD As New OpenFileDialog

            objFD.Filter = "Image files (*.jpg;*.png;*.gif;*.bmp)|*.jpg;*.png;*.gif;*.bmp"
            objFD.Multiselect = False
            objFD.DefaultExt = "JPG"
            objFD.Title = "Select image file that contains a seal."
            If objFD.ShowDialog = Windows.Forms.DialogResult.OK Then
                Me.txtSealPath.Text = objFD.FileName
                ' The preview loads the chosen file straight away; its size is checked only when
                ' Save runs ErrorInFields.
                PicBox.Load(txtSealPath.Text)
            Else
                If Not String.IsNullOrEmpty(strLastFilePath) Then
                    Me.txtSealPath.Text = strLastFilePath
                End If
            End If
        End Using
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        If ErrorInFields() Then
            Return
        End If
        ' With no path, only the description changes in edit mode, and in add mode nothing is
        ' written.
        If Not String.IsNullOrEmpty(Me.txtSealPath.Text.Trim) Then
            Dim objFS As New System.IO.FileStream(Me.txtSealPath.Text, FileMode.OpenOrCreate, FileAccess.Read)
            Dim arrSeal(CInt(objFS.Length) - 1) As Byte

            objFS.Read(arrSeal, 0, CInt(objFS.Length))
            objFS.Close()
            Select Case ViewMode
                Case "*ADD"
                    ' Parameters follow the placeholder order: the insert takes the program first,
                    ' while the update takes it last for the WHERE clause.
                    adoGENSEAL.Connect("INSERT INTO GALGEN.GENSEAL (PRGCOD,SEALDESC,SEALIMG) VALUES(?,?,?)", GALProgram, txtDescription.Text, arrSeal)
                Case "*EDIT"
                    adoGENSEAL.Connect("Update GALGEN.GENSEAL set SEALDESC = ?, SEALIMG = ? where PRGCOD= ?", txtDescription.Text, arrSeal, GALProgram)
            End Select
            Array.Clear(arrSeal, 0, arrSeal.GetUpperBound(0))
        Else
            If ViewMode = "*EDIT" Then
                adoGENSEAL.Connect("Update GALGEN.GENSEAL set SEALDESC = ? where PRGCOD= ?", txtDescription.Text, GALProgram)
            End If
        End If


        Me.Close()
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        ' The Delete button is disabled in add mode, so this runs only when a row was found at
        ' load.
        adoGENSEAL.Connect("Delete from GALGEN.GENSEAL where PRGCOD= ?", GALProgram)
        Me.Close()
    End Sub

    Private Sub txtSealPath_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSealPath.TextChanged
        SetSaveButton()
    End Sub

    Private Sub txtDescription_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDescription.TextChanged
        SetSaveButton()
    End Sub

    Private Sub frmEditSeals_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ScreenPos.CheckScreenPos(Me, False, True, True, True)
    End Sub

    Private Sub frmEditSeals_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        adoGENSEAL = New DataReader
        adoGENSEAL.Connect("Select * from GALGEN.GENSEAL WHERE PRGCOD = ?", GALProgram)
        If adoGENSEAL.HasRows Then
            ViewMode = "*EDIT"
            adoGENSEAL.Read()
            Me.txtDescription.Text = adoGENSEAL.GetString("SEALDESC")
            Dim Pic() As Byte = adoGENSEAL.GetBytes("SEALIMG")
            Dim JITempFile As String
            ' Stored bytes are written to a numbered temp file and loaded from there. The new
            ' Bitmap copies the loaded image for display, and the temp file is then removed.
            JITempFile = FolderFunctions.GetTempFolder(True) & "JITemp" & FreeFile() & ".tmp"
            File.WriteAllBytes(JITempFile, Pic)
            Using l_Loaded As Image = Bitmap.FromFile(JITempFile)
                TempPic = New Bitmap(l_Loaded)
            End Using
            File.Delete(JITempFile)
            Me.PicBox.Image = TempPic
        Else
            ViewMode = "*ADD"
            btnDelete.Enabled = False
        End If
        ' Setting the description above fires TextChanged, which would enable Save in edit mode;
        ' this keeps it disabled until the user edits something.
        Me.btnSave.Enabled = False
    End Sub

    Private Sub frmEditSeals_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ScreenPos.SaveScreenPos(Me)
        If TempPic IsNot Nothing Then
            TempPic.Dispose()
        End If

        Me.PicBox.Dispose()
        adoGENSEAL.Close()
        adoGENSEAL.Dispose()
    End Sub

    Public Sub New(prmProgram As String)
        InitializeComponent()
        ' Must be set before Load runs, because Load looks up the seal by this code.
        GALProgram = prmProgram
    End Sub

End Class
