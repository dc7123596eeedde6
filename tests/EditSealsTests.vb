Imports System.Drawing

''' <summary>
''' Court seals (frmEditSeals, opened for the imaging program as frmMain opens it).
''' </summary>
Public Class EditSealsTests

    ''' <summary>
    ''' Saves a blank bitmap of the given size and format under a fixed name in the temp folder and
    ''' returns the path, overwriting any earlier file of that name. Format decides the byte size,
    ''' so a 200 x 200 BMP can exceed the 100kb limit while a blank 250 x 250 PNG stays well under
    ''' it.
    ''' </summary>
    Private Shared Function SealFile(ByVal prmName As String, ByVal prmWidth As Integer, ByVal prmHeight As Integer, ByVal prmFormat As Drawing.Imaging.ImageFormat) As String
        Dim l_Path As String = Path.Combine(Path.GetTempPath, prmName)
        Using l_Bitmap As New Bitmap(prmWidth, prmHeight)
            l_Bitmap.Save(l_Path, prmFormat)
        End Using
        Return l_Path
    End Function

    ''' <summary>
    ''' ShowDialog blocks until the editor closes, so anything the test checks on the form must be
    ''' copied out inside prmOnForm. Answerer receives the form and the replies prmReplies, and the
    ''' messages it collected are returned after the dialog ends.
    ''' </summary>
    Private Shared Function ShowSeals(ByVal prmOnForm As Action(Of frmEditSeals), ByVal ParamArray prmReplies() As DialogResult) As List(Of String)
        Using l_Answerer As New Answerer(Sub(f) prmOnForm(f), prmReplies), l_Form As New frmEditSeals(GlobalConstants.jmImagingProgram)
            l_Form.ShowDialog()
            Return l_Answerer.Messages
        End Using
    End Function

    ''' <summary>
    ''' Returns the imaging program's seal as {description, image bytes}, or Nothing when no row
    ''' exists. Tests compare it with a two-element array after a save and check it is Null after a
    ''' delete.
    ''' </summary>
    Private Shared Function StoredSeal() As Object()
        Using l_Reader = TestDatabase.Query("Select SEALDESC, SEALIMG From GALGEN.GENSEAL Where PRGCOD = ?", GlobalConstants.jmImagingProgram)
            Return If(l_Reader.Read(), {l_Reader.GetString("SEALDESC"), l_Reader.GetBytes("SEALIMG")}, Nothing)
        End Using
    End Function

    <Fact>
    Public Sub ASealIsAddedReplacedAndDeleted()
        TestDatabase.SignIn("SEALUSER", "CIRCUIT CLERK", 1)
        ' Starts with no seal rows and no JITemp files, so the later Empty check on JITemp files
        ' sees only what this run's editor left.
        TestDatabase.Query("Delete From GALGEN.GENSEAL")
        Array.ForEach(Directory.GetFiles(Path.GetTempPath, "JITemp*.tmp"), AddressOf File.Delete)
        Dim l_First As String = SealFile("seal1.png", 250, 250, Drawing.Imaging.ImageFormat.Png)
        Dim l_Second As String = SealFile("seal2.gif", 40, 30, Drawing.Imaging.ImageFormat.Gif)
        Dim l_Shown As Size, l_DeleteEnabled As Boolean

        ' With no seal stored, Delete is read before anything changes and must be disabled. The
        ' save then has to store the PNG's bytes unchanged.
        ShowSeals(Sub(f)
                      l_DeleteEnabled = f.btnDelete.Enabled
                      f.txtDescription.Text = "Circuit Court"
                      f.txtSealPath.Text = l_First
                      f.btnSave.PerformClick()
                  End Sub)
        Assert.False(l_DeleteEnabled)
        Assert.Equal({"Circuit Court", File.ReadAllBytes(l_First)}, StoredSeal())

        ' The reopened editor shows the stored 250 x 250 image, so the image was read back from
        ' the database. Saving a new path replaces that row, and the count of 1 shows no second
        ' row was added.
        ShowSeals(Sub(f)
                      l_Shown = f.PicBox.Image.Size
                      f.txtDescription.Text = "Circuit Court Seal"
                      f.txtSealPath.Text = l_Second
                      f.btnSave.PerformClick()
                  End Sub)
        Assert.Equal(New Size(250, 250), l_Shown)
        Assert.Equal({"Circuit Court Seal", File.ReadAllBytes(l_Second)}, StoredSeal())
        Assert.Equal(1, TestDatabase.Scalar("Select count(*) As N From GALGEN.GENSEAL"))

        ' The description alone can be changed; the stored image's temp file is not left behind.
        ShowSeals(Sub(f)
                      f.txtDescription.Text = "Court Seal"
                      f.btnSave.PerformClick()
                      ' The dialog is closed right after the save, so the temp-file check below
                      ' runs only once the form has shut.
                      f.Close()
                  End Sub)
        Assert.Equal({"Court Seal", File.ReadAllBytes(l_Second)}, StoredSeal())
        Assert.Empty(Directory.GetFiles(Path.GetTempPath, "JITemp*.tmp"))

        ' Delete is clicked with no reply supplied, and afterwards the seal row is gone.
        ShowSeals(Sub(f) f.btnDelete.PerformClick())
        Assert.Null(StoredSeal())
    End Sub

    <Fact>
    Public Sub MissingTooLargeOrTooWideImagesAreRefused()
        TestDatabase.SignIn("SEALUSER", "CIRCUIT CLERK", 1)
        TestDatabase.Query("Delete From GALGEN.GENSEAL")
        ' Three paths, tried in order: one that does not exist, a BMP over the byte limit and a
        ' PNG one pixel wider than 250.
        Dim l_Paths = {Path.Combine(Path.GetTempPath, "noseal.png"), SealFile("big.bmp", 200, 200, Drawing.Imaging.ImageFormat.Bmp), SealFile("wide.png", 251, 10, Drawing.Imaging.ImageFormat.Png)}
        Dim l_Messages = ShowSeals(Sub(f)
                                       f.txtDescription.Text = "Seal"
                                       For Each l_Path In l_Paths
                                           f.txtSealPath.Text = l_Path
                                           f.btnSave.PerformClick()
                                       Next
                                       f.btnCancel.PerformClick()
                                   End Sub)
        Dim l_TooLarge As String = "The file selected is too large to be used for a seal. Maximum file size = 100kb. Maximum dimensions = 250 x 250."
        ' The two oversized cases give the same text, whether the cause is bytes or dimensions.
        ' Cancel then leaves nothing stored.
        Assert.Equal({"Invalid path to seal.", l_TooLarge, l_TooLarge}, l_Messages)
        Assert.Null(StoredSeal())
    End Sub

End Class
