' The rules the migration jobs rest on, for both versions, through frmMigration as MigrationManager
' starts it (StartMigrationForm), without showing it: which files are listed, once each, how
' read-only files are marked, how failed saves become migrateStatus 1 and 2, and that a failed file
' stays red and the top assembly open.
Public Class MigrationRulesTests

    Private Shared Function Rows(form As Object) As List(Of ListViewItem)
        Return CType(Member(form, "lvwFiles"), ListView).Items.Cast(Of ListViewItem)().ToList()
    End Function

    Private Shared Sub SearchDrawings(form As Object)
        Dim flags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
        form.GetType().GetMethod("btnFindDrawings_Click", flags).Invoke(form, {Nothing, EventArgs.Empty})
    End Sub

    <Theory>
    <InlineData("EldeVoMigration.dll")>
    <InlineData("EldeVoMigrationCore.dll")>
    Public Sub ListsOldFilesButNotLibraryOrContentCentrePartsAndMarksReadOnlyOnes(dll As String)
        Dim folder As String = NewDesign("Frame.iam=27.0", "Sub/Arm.ipt=27.0", "Parts/Plate.ipt=27.0", "Parts/Cover.ipt=27.0", "Library/Bolt.ipt=27.0", "Content Center Files/Nut M8.ipt=27.0")
        File.SetAttributes(Path.Combine(folder, "Parts/Cover.ipt"), FileAttributes.ReadOnly)
        Dim form As Object = NewForm(dll, OpenHost(folder))
        Dim list As List(Of ListViewItem) = Rows(form)
        Assert.Equal({"Frame.iam", "Arm.ipt", "Plate.ipt", "Cover.ipt"}, list.Select(Function(r) Path.GetFileName(r.Text)))
        Assert.Equal({False, False, False, True}, list.Select(Function(r) r.ForeColor = Color.Red AndAlso r.SubItems(1).ForeColor = Color.Red))
        Assert.Equal("2023", list(3).SubItems(1).Text)
        Assert.Equal(2, list(3).ImageIndex)
        Assert.NotNull(CType(Member(form, "picWarning"), PictureBox).Image)
    End Sub

    <Theory>
    <InlineData("EldeVoMigration.dll")>
    <InlineData("EldeVoMigrationCore.dll")>
    Public Sub APresentationOfTwoDrawingsIsListedOnce(dll As String)
        Dim folder As String = NewDesign("Sub/Arm.ipt=27.0", "Frame.idw=27.0", "Frame.ipn=27.0", "Parts/Plate.idw=27.0")
        File.AppendAllText(Path.Combine(folder, "Parts/Plate.idw"), "Reference=../Frame.ipn" & vbLf)
        Dim form As Object = NewForm(dll, OpenHost(folder))
        SearchDrawings(form)
        Assert.Equal({"Arm.ipt", "Frame.idw", "Frame.ipn", "Plate.idw"}, Rows(form).Select(Function(r) Path.GetFileName(r.Text)))
        Assert.Equal({1, 5, 6, 5}, Rows(form).Select(Function(r) r.ImageIndex))
    End Sub

    <Theory>
    <InlineData("EldeVoMigration.dll")>
    <InlineData("EldeVoMigrationCore.dll")>
    Public Sub FailedSavesGiveStatusOneForDrawingsAndTwoForModelsWithSketches(dll As String)
        ' A read-only drawing fails to save: status 1.
        Dim folder As String = NewDesign("Sub/Arm.ipt=27.0", "Frame.idw=27.0")
        File.SetAttributes(Path.Combine(folder, "Frame.idw"), FileAttributes.ReadOnly)
        Dim form As Object = NewForm(dll, OpenHost(folder))
        SearchDrawings(form)
        Migrate(form)
        Assert.Equal(1, CInt(Member(form, "migrateStatus")))
        Assert.Equal({Color.Gray.Name, "Inventor 2024"}, {Rows(form)(0).ForeColor.Name, Rows(form)(0).SubItems(1).Text})
        ' A read-only part with a sketch fails to save: status 2.
        folder = NewDesign("Sub/Arm.ipt=27.0", "Frame.idw=27.0")
        File.SetAttributes(Path.Combine(folder, "Sub/Arm.ipt"), FileAttributes.ReadOnly)
        form = NewForm(dll, OpenHost(folder))
        SearchDrawings(form)
        Migrate(form)
        Assert.Equal(2, CInt(Member(form, "migrateStatus")))
        ' A read-only part without sketches fails without counting: status 0.
        folder = NewDesign("Parts/PlateDerived.ipt=27.0")
        File.SetAttributes(Path.Combine(folder, "Parts/PlateDerived.ipt"), FileAttributes.ReadOnly)
        form = NewForm(dll, OpenHost(folder))
        Migrate(form)
        Assert.Equal(0, CInt(Member(form, "migrateStatus")))
    End Sub

    <Theory>
    <InlineData("EldeVoMigration.dll")>
    <InlineData("EldeVoMigrationCore.dll")>
    Public Sub AFileThatFailsStaysRedAndTheTopAssemblyStaysOpen(dll As String)
        ' A listed drawing that is gone when Migrate is pressed stays red; the next one migrates.
        Dim folder As String = NewDesign("Sub/Arm.ipt=28.0", "Frame.idw=27.0", "Parts/Plate.idw=27.0")
        Dim form As Object = NewForm(dll, OpenHost(folder))
        SearchDrawings(form)
        File.Delete(Path.Combine(folder, "Frame.idw"))
        Migrate(form)
        Assert.Equal({Color.Red.Name, "2023"}, {Rows(form)(0).ForeColor.Name, Rows(form)(0).SubItems(1).Text})
        Assert.Equal("28.0", SavedVersion(Path.Combine(folder, "Parts/Plate.idw")))
        ' A read-only top assembly fails to save and stays open: the user works in it.
        folder = NewDesign("Frame.iam=27.0")
        File.SetAttributes(Path.Combine(folder, "Frame.iam"), FileAttributes.ReadOnly)
        Dim app As Inventor.Application = OpenHost(folder)
        Migrate(NewForm(dll, app))
        Assert.NotNull(app.ActiveEditDocument)
    End Sub

End Class
