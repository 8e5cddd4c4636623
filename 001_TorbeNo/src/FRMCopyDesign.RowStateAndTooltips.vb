' Keeps a copy-design file grid consistent with each row's check state, and handles the form's
' tooltips, resizing, settings dialog and reference repair. The grid columns are used as: 0 check
' value, 1 type icon with the type tag, 2 file name with the full path in its Tag, 3 new name, 4
' drawing icon with the drawing path in its Tag, 5 quantity with the saved quantity in its Tag.
' ChangeRowState drives the main path. It redraws icons through IconsToCell. For an assembly it
' then fills the shared lists CheckUsedRefs and CheckMultiUsedRefs through FindRefDocs and
' FindMultiUserRefs, and hands them to SelectRefDocs, which uses CountRefDocs to adjust the
' quantities of referenced rows. Inventor files are opened, read and saved through
' apprenticeServer.
Imports System.IO

Partial Public Class FRMCopyDesign
    Inherits System.Windows.Forms.Form

#Region "declarations"
#End Region

    ''' <summary>
    ''' Reapplies a row's look after its column-0 check value changes: icons, the quantity in column
    ''' 5, the editability and colors of column 3, and, for an assembly row, the quantities of the
    ''' rows it references. _ignore also locks the checkbox itself, but only on the checked branch.
    ''' </summary>
    Public Sub ChangeRowState(iCRow As Integer, Optional _ignore As Boolean = False)
        Dim sType As String = DataGridView1.Rows(iCRow).Cells(1).Tag
        Dim sExt As String = DataGridView1.Rows(iCRow).Cells(4).Tag
        ' In VB a string compared with = Nothing is also equal when empty, so an empty drawing tag
        ' skips GetExtension just like a null one.
        If Not sExt = Nothing Then
            sExt = IO.Path.GetExtension(sExt)
        End If
        IconsToCell(sType, sExt, iCRow, DataGridView1.Rows(iCRow).Cells(0).Value)

        ' Checked rows get quantity 0 and a locked, gray column 3 whose background copies column
        ' 2, which also hides any yellow rename marking.
        If DataGridView1.Rows(iCRow).Cells(0).Value = True Then
            DataGridView1.Rows(iCRow).Cells(5).Value = 0
            DataGridView1.Rows(iCRow).Cells(3).Style.BackColor = DataGridView1.Rows(iCRow).Cells(2).Style.BackColor

            DataGridView1.Rows(iCRow).Cells(3).ReadOnly = True
            DataGridView1.Rows(iCRow).DefaultCellStyle.ForeColor = Color.Gray
            DataGridView1.Rows(iCRow).Cells(3).Style.ForeColor = Color.Gray

            If _ignore Then
                DataGridView1.Rows(iCRow).Cells(0).ReadOnly = True
            End If
        Else
            ' Unchecking restores the quantity saved in the column-5 Tag.
            DataGridView1.Rows(iCRow).Cells(5).Value = DataGridView1.Rows(iCRow).Cells(5).Tag
            DataGridView1.Rows(iCRow).DefaultCellStyle.ForeColor = Color.FromKnownColor(KnownColor.WindowText)
            DataGridView1.Rows(iCRow).Cells(2).Style.ForeColor = Color.Gray

            DataGridView1.Rows(iCRow).Cells(3).ReadOnly = False
            DataGridView1.Rows(iCRow).Cells(3).Style.ForeColor = Color.FromKnownColor(KnownColor.WindowText)
            ' Yellow marks a row whose name in column 3 differs from the column-2 file name
            ' without its extension, e.g. "Frame.ipt" shown with "Frame_01".
            If Not DataGridView1.Rows(iCRow).Cells(3).Value = System.IO.Path.GetFileNameWithoutExtension(DataGridView1.Rows(iCRow).Cells(2).Value) Then
                DataGridView1.Rows(iCRow).Cells(3).Style.BackColor = Color.Yellow
            End If
            ' With the CustomCCparts setting on, Content Center rows stay locked and gray in
            ' column 3 even when unchecked.
            If DataGridView1.Rows(iCRow).Cells(1).Tag = "ccpart" And My.Settings.CustomCCparts Then
                DataGridView1.Rows(iCRow).Cells(3).Style.ForeColor = Color.Gray
                DataGridView1.Rows(iCRow).Cells(3).ReadOnly = True
            End If
        End If
        ' The order matters: CheckUsedRefs must hold this assembly's references before
        ' FindMultiUserRefs runs, because that method skips assemblies already in the list and
        ' SelectRefDocs reads both lists. SelectRefDocs gets the assembly's saved quantity from
        ' the column-5 Tag and its path from the column-2 Tag.
        If System.IO.Path.GetExtension(DataGridView1.Rows(iCRow).Cells(2).Value) = ".iam" Then
            CheckUsedRefs.Clear()
            FindRefDocs(DataGridView1.Rows(iCRow).Cells(2).Tag, 0)
            CheckMultiUsedRefs.Clear()
            FindMultiUserRefs(DataGridView1.Rows(iCRow).Cells(2).Value)
            SelectRefDocs(DataGridView1.Rows(iCRow).Cells(0).Value, DataGridView1.Rows(iCRow).Cells(5).Tag, DataGridView1.Rows(iCRow).Cells(2).Tag)

        End If
    End Sub

    ''' <summary>
    ''' Opens sRefDoc through the Apprentice server and adds the full name of each document it
    ''' references to CheckUsedRefs (RefType 0) or CheckMultiUsedRefs (RefType 1); any other RefType
    ''' collects nothing. Names already present are not added again, so each list holds distinct
    ''' paths.
    ''' </summary>
    Public Sub FindRefDocs(sRefDoc As String, RefType As Integer)
        Dim RefDocs As Inventor.ApprenticeServerDocuments
        Dim RefDoc As Inventor.ApprenticeServerDocument
        Dim DRefDoc As Inventor.ApprenticeServerDocument

        DRefDoc = apprenticeServer.Open(sRefDoc)

        RefDocs = DRefDoc.AllReferencedDocuments
        For Each RefDoc In RefDocs
            Select Case RefType
                Case 0 'iam only used once
                    If Not CheckUsedRefs.Contains(RefDoc.FullDocumentName) Then CheckUsedRefs.Add(RefDoc.FullDocumentName)
                Case 1 'iam used multipletimes
                    If Not CheckMultiUsedRefs.Contains(RefDoc.FullDocumentName) Then CheckMultiUsedRefs.Add(RefDoc.FullDocumentName)
            End Select
        Next
        DRefDoc.Close()

    End Sub

    ''' <summary>
    ''' Collects into CheckMultiUsedRefs the references of the other checked assembly rows, so
    ''' SelectRefDocs can tell which of the current assembly's references also appear elsewhere.
    ''' Rows whose full path (Tag) is already in CheckUsedRefs are skipped, as is the row whose file
    ''' name (Value) equals excludeDoc.
    ''' </summary>
    Public Sub FindMultiUserRefs(excludeDoc As String)
        For i As Integer = 0 To DataGridView1.RowCount - 1
            If DataGridView1.Rows(i).Cells(0).Value = True Then
                If System.IO.Path.GetExtension(DataGridView1.Rows(i).Cells(2).Value) = ".iam" Then
                    If Not CheckUsedRefs.Contains(DataGridView1.Rows(i).Cells(2).Tag) Then
                        If Not DataGridView1.Rows(i).Cells(2).Value = excludeDoc Then
                            FindRefDocs(DataGridView1.Rows(i).Cells(2).Tag, 1)
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' For each grid row whose full path is in CheckUsedRefs, recomputes its quantity and check
    ''' state from how often MainAssy uses it. iCount is the main assembly's quantity, so a part
    ''' occurring 2 times with iCount 3 gives an expected 6. Rows also in CheckMultiUsedRefs use the
    ''' unmultiplied count. Rows that are not referenced keep their values.
    ''' </summary>
    Public Sub SelectRefDocs(bCheckOn As Boolean, iCount As Integer, MainAssy As String)
        Dim iCountRefDocs As Integer = 0
        Dim partType As String = Nothing, partExt As String = Nothing
        For i As Integer = 0 To DataGridView1.RowCount - 1
            ' Reset per row so that one row switching to False does not carry into the next.
            Dim bCheckOn1 As Boolean = bCheckOn
            partType = DataGridView1.Rows(i).Cells(1).Tag
            partExt = DataGridView1.Rows(i).Cells(4).Tag
            ' This count is taken for every row, referenced or not, and each call opens MainAssy
            ' again.
            iCountRefDocs = CountRefDocs(DataGridView1.Rows(i).Cells(2).Tag, MainAssy) * iCount
            ' Because CheckUsedRefs holds no duplicates, the body below runs at most once per row.
            For Each sRefDoc As String In CheckUsedRefs
                If sRefDoc = DataGridView1.Rows(i).Cells(2).Tag Then
                    For Each sMultiRefDoc As String In CheckMultiUsedRefs
                        If sRefDoc = sMultiRefDoc Then
                            iCountRefDocs = CountRefDocs(sRefDoc, MainAssy)
                        End If
                    Next
                    ' Worked cases with an expected count of 2. Quantity 5 gives 5-2=3, keeps 3
                    ' and sets bCheckOn1 to False. Quantity 2 gives 0. Quantity 1 gives -1, so it
                    ' stores 1+2=3.
                    Select Case (DataGridView1.Rows(i).Cells(5).Value - iCountRefDocs)
                        Case Is > 0
                            iCountRefDocs = DataGridView1.Rows(i).Cells(5).Value - iCountRefDocs
                            bCheckOn1 = False
                        Case Is < 0
                            iCountRefDocs = DataGridView1.Rows(i).Cells(5).Value + iCountRefDocs
                        Case 0
                            iCountRefDocs = 0
                    End Select
                    IconsToCell(partType, partExt, i, bCheckOn1)

                    ' If bCheckOn1 is still True, the checkbox is cleared and the row grayed;
                    ' otherwise the checkbox is set and the normal text color restored. Either way
                    ' the computed quantity goes into column 5.
                    If bCheckOn1 Then
                        DataGridView1.Rows(i).Cells(5).Value = iCountRefDocs
                        DataGridView1.Rows(i).Cells(0).Value = False
                        DataGridView1.Rows(i).DefaultCellStyle.ForeColor = Color.Gray
                    Else
                        DataGridView1.Rows(i).Cells(5).Value = iCountRefDocs
                        DataGridView1.Rows(i).Cells(0).Value = True
                        DataGridView1.Rows(i).DefaultCellStyle.ForeColor = Color.FromKnownColor(KnownColor.WindowText)
                    End If
                End If
            Next
        Next


    End Sub


    ''' <summary>
    ''' Returns how many occurrences in MainAssy reference sRefDoc, found by matching full document
    ''' names among MainAssy's referenced documents; the result is 0 when sRefDoc is not referenced.
    ''' With no declared return type, the Integer comes back as Object.
    ''' </summary>
    Public Function CountRefDocs(sRefDoc As String, MainAssy As String)
        Dim RefDocs As Inventor.ApprenticeServerDocuments
        Dim iCountRefDocs As Integer
        Dim RefDoc As Inventor.ApprenticeServerDocument
        Dim DRefDoc As Inventor.ApprenticeServerDocument
        DRefDoc = apprenticeServer.Open(MainAssy)
        RefDocs = DRefDoc.AllReferencedDocuments
        For Each RefDoc In RefDocs
            If RefDoc.FullDocumentName = sRefDoc Then
                iCountRefDocs = DRefDoc.ComponentDefinition.Occurrences.AllReferencedOccurrences(RefDoc).Count
                Exit For
            End If
        Next
        Return iCountRefDocs
    End Function

    ''' <summary>
    ''' strType holds the type tag from Cells(1).Tag. Tags ending in "1" share the icon of their base
    ''' type. An unknown tag or drawing extension leaves the cell unchanged.
    ''' </summary>
    Public Sub IconsToCell(strType As String, strDrawing As String, iRij As Integer, bCheckOn As Boolean)
        ' The Enabled resource variants are used when bCheckOn is True and the plain ones
        ' otherwise; both branches handle the same type tags and drawing extensions.
        If bCheckOn Then
            Select Case strType
                Case "assembly"
                    DataGridView1.Rows(iRij).Cells(1).Value = My.Resources.InventorAssemblyEnabled16.ToBitmap
                Case "assembly1"
                    DataGridView1.Rows(iRij).Cells(1).Value = My.Resources.InventorAssemblyEnabled16.ToBitmap
                Case "iassembly"
                    DataGridView1.Rows(iRij).Cells(1).Value = My.Resources.iAssyFactoryEnabled.ToBitmap
                Case "part"
                    DataGridView1.Rows(iRij).Cells(1).Value = My.Resources.InventorPartEnabled16.ToBitmap
                Case "ccpart"
                    DataGridView1.Rows(iRij).Cells(1).Value = My.Resources.ContentCenterEnabled16.ToBitmap
                Case "part1"
                    DataGridView1.Rows(iRij).Cells(1).Value = My.Resources.InventorPartEnabled16.ToBitmap
                Case "ipart"
                    DataGridView1.Rows(iRij).Cells(1).Value = My.Resources.iPartFactoryEnabled.ToBitmap
                Case "sheetmetal"
                    DataGridView1.Rows(iRij).Cells(1).Value = My.Resources.InventorSheetMetalEnabled16.ToBitmap
                Case "sheetmetal1"
                    DataGridView1.Rows(iRij).Cells(1).Value = My.Resources.InventorSheetMetalEnabled16.ToBitmap
                Case "weldment"
                    DataGridView1.Rows(iRij).Cells(1).Value = My.Resources.InventorWeldmentEnabled16.ToBitmap
                Case "weldment1"
                    DataGridView1.Rows(iRij).Cells(1).Value = My.Resources.InventorWeldmentEnabled16.ToBitmap
            End Select
            ' strDrawing may be a full path or just an extension, because GetExtension of ".idw"
            ' returns ".idw". ChangeRowState passes the extension and SelectRefDocs the raw Tag.
            ' Only .idw and .dwg set the column-4 icon.
            If strDrawing <> Nothing Then
                strDrawing = IO.Path.GetExtension(strDrawing)
                Select Case strDrawing
                    Case ".idw"
                        DataGridView1.Rows(iRij).Cells(4).Value = My.Resources.InventorIDWenabled.ToBitmap
                    Case ".dwg"
                        DataGridView1.Rows(iRij).Cells(4).Value = My.Resources.InventorDwgenabled.ToBitmap
                End Select

            End If
        Else
            Select Case strType
                Case "assembly"
                    DataGridView1.Rows(iRij).Cells(1).Value = My.Resources.InventorAssembly16.ToBitmap
                Case "assembly1"
                    DataGridView1.Rows(iRij).Cells(1).Value = My.Resources.InventorAssembly16.ToBitmap
                Case "iassembly"
                    DataGridView1.Rows(iRij).Cells(1).Value = My.Resources.iAssyFactory.ToBitmap
                Case "part"
                    DataGridView1.Rows(iRij).Cells(1).Value = My.Resources.InventorPart16.ToBitmap
                Case "ccpart"
                    DataGridView1.Rows(iRij).Cells(1).Value = My.Resources.ContentCenter16.ToBitmap
                Case "part1"
                    DataGridView1.Rows(iRij).Cells(1).Value = My.Resources.InventorPart16.ToBitmap
                Case "ipart"
                    DataGridView1.Rows(iRij).Cells(1).Value = My.Resources.iPartFactory.ToBitmap
                Case "sheetmetal"
                    DataGridView1.Rows(iRij).Cells(1).Value = My.Resources.InventorSheetMetal16.ToBitmap
                Case "sheetmetal1"
                    DataGridView1.Rows(iRij).Cells(1).Value = My.Resources.InventorSheetMetal16.ToBitmap
                Case "weldment"
                    DataGridView1.Rows(iRij).Cells(1).Value = My.Resources.InventorWeldment16.ToBitmap
                Case "weldment1"
                    DataGridView1.Rows(iRij).Cells(1).Value = My.Resources.InventorWeldment16.ToBitmap
            End Select
            If strDrawing <> Nothing Then
                strDrawing = IO.Path.GetExtension(strDrawing)
                Select Case strDrawing
                    Case ".idw"
                        DataGridView1.Rows(iRij).Cells(4).Value = My.Resources.InventorIDW.ToBitmap
                    Case ".dwg"
                        DataGridView1.Rows(iRij).Cells(4).Value = My.Resources.InventorDwg.ToBitmap
                End Select

            End If
        End If
    End Sub

    ''' <summary>
    ''' tt1 is shared by several controls, and this handler sets a title and icon that the other
    ''' hover handlers clear again. A ttMessage1 equal to Nothing includes an empty string; then
    ''' only ttMessage2 is shown, otherwise both are shown with a blank line between them.
    ''' </summary>
    Private Sub picWarning_MouseHover(sender As Object, e As EventArgs) Handles picWarning.MouseHover
        tt1.ToolTipTitle = "Export Warnings:"
        tt1.ToolTipIcon = ToolTipIcon.Warning
        If ttMessage1 = Nothing Then
            tt1.SetToolTip(picWarning, ttMessage2)
        Else
            tt1.SetToolTip(picWarning, ttMessage1 & vbCrLf & vbCrLf & ttMessage2)
        End If
    End Sub
    ''' <summary>
    ''' Clears the title and icon that an earlier hover over picWarning may have left on the shared
    ''' tooltip.
    ''' </summary>
    Private Sub btnUndo_MouseHover(sender As Object, e As System.EventArgs) Handles btnUndo.MouseHover
        tt1.ToolTipTitle = Nothing
        tt1.ToolTipIcon = ToolTipIcon.None
        tt1.SetToolTip(btnUndo, "Undo Renaming")
    End Sub

    Private Sub btnAssembly_MouseHover(sender As Object, e As System.EventArgs) Handles btnAssembly.MouseHover
        tt1.ToolTipTitle = Nothing
        tt1.ToolTipIcon = ToolTipIcon.None
        ' Tag "0" means the assembly numbering scheme is off, so the tooltip offers to turn it on.
        If btnAssembly.Tag = "0" Then
            tt1.SetToolTip(btnAssembly, "Enable numbering scheme for Assemblies")
        Else
            tt1.SetToolTip(btnAssembly, "Disable numbering scheme for Assemblies:" & vbCrLf & "use part numbering scheme")
        End If

    End Sub
    Private Sub btnClearPath_MouseHover(sender As Object, e As System.EventArgs) Handles btnClearPath.MouseHover
        tt1.ToolTipTitle = Nothing
        tt1.ToolTipIcon = ToolTipIcon.None
        ' While the box shows "Source Path" no tooltip is set, so whatever text tt1 last held for
        ' btnClearPath stays. When sMigration is "2" the tooltip states the refusal that the click
        ' handler enforces.
        If Not txtDirectoryPath.Text = "Source Path" Then
            If sMigration = "2" Then
                tt1.SetToolTip(btnClearPath, "Copy to source path is not allowed!")
            Else
                tt1.SetToolTip(btnClearPath, "Use source path")
            End If
        End If
    End Sub
    Private Sub frmCopyDesign_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        ' Above 1000 pixels wide the file location column is shown and takes the free width;
        ' otherwise it is hidden and Column2 fills instead, so only one of the two is in Fill mode
        ' at a time.
        If Me.Width > 1000 Then
            FileLocationColumn.Visible = True
            Column2.AutoSizeMode = DataGridViewAutoSizeColumnMode.NotSet
            FileLocationColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        Else
            FileLocationColumn.Visible = False
            FileLocationColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.NotSet
            Column2.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        End If
    End Sub
    Private Sub btnClearPath_Click(sender As Object, e As EventArgs) Handles btnClearPath.Click

        ' Clearing is allowed when the box still shows "Source Path" or when sMigration is not
        ' "2", so in migration mode "2" a real path stays. SetButtonsDirectory follows so the
        ' buttons match the emptied path.
        If txtDirectoryPath.Text = "Source Path" Or Not sMigration = "2" Then
            txtDirectoryPath.Text = ""
            txtDirectoryPath.ForeColor = Color.Gray
            SetButtonsDirectory()
        End If
    End Sub

    Private Sub btnSettings_Click(sender As Object, e As EventArgs) Handles btnSettings.Click
        ' The dialog receives the current states of the revision and part-number checkboxes
        ' together with CDTlic.
        Dim FRMSettings1 As New frmSettings(chkResetRevision.Checked, chkUpdatePartNumber.Checked, CDTlic)
        ' Settings are saved only on OK. The target folders are then worked out again (the
        ' sub folder setting may have changed), and FindAD controls whether the find-drawings
        ' button is visible.
        If FRMSettings1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            My.Settings.Save()
            TargetFiles()
            If My.Settings.FindAD Then
                btnFindDrawings.Visible = True
            Else
                btnFindDrawings.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' For each assembly path in iAssemblyList, repairs missing references from AllCopiedList and
    ''' saves the assembly back to its own path. The named design project is activated before any
    ''' assembly is opened. If activation fails, a message is shown and the loop still runs.
    ''' </summary>
    Public Sub iAssembliesResolveRefs(strProjectFile As String)

        Dim iAssembly As Inventor.ApprenticeServerDocument = Nothing
        Dim designProj As Inventor.DesignProject
        designProj = apprenticeServer.DesignProjectManager.DesignProjects.ItemByName(strProjectFile)
        Try
            designProj.Activate()
        Catch ex As Exception
            MessageBox.Show("kan niet activeren")
        End Try
        For Each itemAP As String In iAssemblyList
            iAssembly = apprenticeServer.Open(itemAP)
            For Each rDesDes As Inventor.DocumentDescriptor In iAssembly.ReferencedDocumentDescriptors

                If rDesDes.ReferenceMissing = True Then
                    ' Each entry is "replacement;file name". Field 1 is compared with the missing
                    ' reference's file name and field 0 becomes the new reference, and the first
                    ' match wins. An entry must contain a semicolon, because strSubname(1) is
                    ' read.
                    For Each sItem As String In AllCopiedList
                        Dim strSubname() As String = sItem.Split(";")
                        If System.IO.Path.GetFileName(rDesDes.ReferencedFileDescriptor.FullFileName) = strSubname(1) Then
                            rDesDes.ReferencedFileDescriptor.ReplaceReference(strSubname(0))
                            Exit For
                        End If
                    Next
                End If
            Next
            ' A save error shows a message. The assembly is closed either way before the next one
            ' is opened.
            Try
                apprenticeServer.FileSaveAs.AddFileToSave(iAssembly, iAssembly.FullFileName)
                apprenticeServer.FileSaveAs.ExecuteSave()
            Catch ex As Exception
                MessageBox.Show("fout")
            End Try
            iAssembly.Close()
        Next
    End Sub

End Class
