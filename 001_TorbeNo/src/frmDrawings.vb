' Lets the user review a list of drawing files, choose which to keep and set new names for them
' before confirming. Each path becomes a grid row with an include checkbox, the file name and an
' editable new name, and the full path is kept in the file-name cell's Tag. Renaming works on
' checked rows in prefix/suffix or find/replace mode, and can be limited to the rows of a
' multi-cell selection. Undo restores the original names, and the text boxes reject characters
' that Windows forbids in file names. Clicking a cell previews the drawing's thumbnail through
' Inventor's Apprentice server, and OK writes the checked rows' paths and new names into the
' public oList for the caller.
Imports Inventor
Imports stdole
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Public Class frmDrawings
    ''' <summary>
    ''' Created with the form and reused by ShowThumbnail to open each drawing for its preview.
    ''' </summary>
    Dim apprenticeServer As ApprenticeServerComponent = New ApprenticeServerComponent
    ''' <summary>
    ''' Filled by OK for the caller: (0, i) holds the full path and (1, i) the new name of the i-th
    ''' checked row, in grid order.
    ''' </summary>
    Public oList(,) As String
    ''' <summary>
    ''' CopyAccDrawings holds full drawing paths; when oLic is False the OK button is hidden, so
    ''' oList is never filled.
    ''' </summary>
    Public Sub New(CopyAccDrawings As ArrayList, oLic As Boolean)

        ' This call is required by the designer.
        InitializeComponent()
        Me.Text = My.Resources.strAppName + " [Drawings]"
        If Not (oLic) Then
            btnDrawings.Visible = False
        End If
        btnUndo.Image = My.Resources.Undo.ToBitmap
        'Add drawings to datagridview
        For Each strdwgLocation As String In CopyAccDrawings
            ' Column 0 is the include checkbox, starting checked; column 1 is the file name;
            ' column 2 is the new name, starting as the bare name. For example, C:\Work\Part1.idw
            ' gives Part1.idw and Part1.
            dvgDrawings.Rows.Add(True, IO.Path.GetFileName(strdwgLocation), IO.Path.GetFileNameWithoutExtension(strdwgLocation))
            ' The full path goes in the Tag because the cell shows only the file name;
            ' ShowThumbnail and btnDrawings_Click read it from here.
            dvgDrawings.Rows(dvgDrawings.RowCount - 1).Cells(1).Tag = strdwgLocation
        Next
        If (dvgDrawings.RowCount > 0) Then
            dvgDrawings.RowsDefaultCellStyle.BackColor = Nothing
            dvgDrawings.AlternatingRowsDefaultCellStyle.BackColor = Color.LightGray
        End If
        grpDrawings.Text = "Drawings found: " + CStr(CopyAccDrawings.Count)
        If CopyAccDrawings.Count > 0 Then
            btnDrawings.Enabled = True
        End If
        SetHandlers()
    End Sub

    Private Sub btnCancelSettings_Click(sender As Object, e As EventArgs) Handles btnCancelSettings.Click
        'Cancel
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "MatPropSettings", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub
    Public Sub SetHandlers()
        ' These handlers are wired only after the constructor has filled the grid, so filling it
        ' raises none of them.
        AddHandler dvgDrawings.CellMouseClick, Sub() setButtons()
        ' CheckedChanged fires on both check and uncheck, so this one handler also covers a switch
        ' to find/replace.
        AddHandler rbnPrefixSuffix.CheckedChanged, Sub() SetRenameOption()
        AddHandler txtFindPrefix.TextChanged, Sub() CheckRenameTexts()
        AddHandler txtReplaceSuffix.TextChanged, Sub() CheckRenameTexts()
    End Sub
    Public Sub setButtons()
        ' This counts cells, not rows: three selected cells in one row show Rename (3), though
        ' btnRename_Click renames that row once.
        If dvgDrawings.SelectedCells.Count > 1 Then
            btnRename.Text = "Rename (" + CStr(dvgDrawings.SelectedCells.Count) + ")"
        Else
            btnRename.Text = "Rename"
        End If
        ' The preview follows the current row, whichever of its cells was clicked.
        ShowThumbnail(dvgDrawings.Rows(dvgDrawings.CurrentRow.Index).Cells(1).Tag)

    End Sub
    Public Sub SetRenameOption()
        If rbnPrefixSuffix.Checked Then
            btnRename.Enabled = False
            lblFindPrefix.Text = "Prefix:"
            lblReplaceSuffix.Text = "Suffix:"
            ' Switching mode clears both boxes, so text typed for one mode is not applied in the
            ' other.
            txtFindPrefix.Clear()
            txtReplaceSuffix.Clear()
        End If
        If rbnFindReplace.Checked Then
            btnRename.Enabled = False
            lblFindPrefix.Text = "Find text:"
            lblReplaceSuffix.Text = "Replace with:"
            txtFindPrefix.Clear()
            txtReplaceSuffix.Clear()
        End If

    End Sub
    Public Sub CheckRenameTexts()
        ' Rename is enabled only when neither box holds an illegal character. The second check can
        ' only disable it. Empty boxes count as valid. OK follows, once drawings were found.
        If CheckChars(txtFindPrefix) Then
            btnRename.Enabled = False
        Else
            btnRename.Enabled = True
        End If
        If CheckChars(txtReplaceSuffix) Then
            btnRename.Enabled = False
        End If
        btnDrawings.Enabled = btnRename.Enabled AndAlso dvgDrawings.RowCount > 0

    End Sub
    ''' <summary>
    ''' Returns a boxed Boolean. It is True at the first forbidden character, after turning the text
    ''' red, disabling OK and warning the user. It is False after restoring the normal text color.
    ''' </summary>
    Public Function CheckChars(txtControl As Control) As Object
        Dim txtValue As String = txtControl.Text
        For Each chra As Char In txtValue
            Select Case chra
                Case """", "\", "/", ":", "*", "?", "<", ">", "|"
                    txtControl.ForeColor = Color.Red
                    btnDrawings.Enabled = False
                    MessageBox.Show("These characters are not allowed: " + vbCrLf + "\ / : * ? "" < > |", My.Resources.strAppName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return True

            End Select
        Next
        txtControl.ForeColor = Color.FromKnownColor(KnownColor.WindowText)
        Return False
    End Function
    Public Sub ShowThumbnail(currentrow As String)
        ' Any failure to open or convert the drawing is swallowed, and the previous preview stays
        ' in place.
        Try
            Dim aDoc As ApprenticeServerDocument
            aDoc = apprenticeServer.Open(currentrow)
            Dim pPictDisp As Inventor.IPictureDisp
            pPictDisp = aDoc.Thumbnail

            ' The thumbnail handle is wrapped as a metafile so GDI+ can scale it to the picture
            ' box size.
            Dim pMetaFile As New System.Drawing.Imaging.Metafile(New IntPtr(pPictDisp.Handle), New WmfPlaceableFileHeader)
            Dim getThumbAbort As New Image.GetThumbnailImageAbort(AddressOf ThumbnailCallback)
            picPreview.Image = pMetaFile.GetThumbnailImage(picPreview.Width, picPreview.Height, getThumbAbort, New IntPtr(0))
            aDoc.Close()

        Catch ex1 As Exception

        End Try
    End Sub
    ''' <summary>
    ''' GetThumbnailImage requires this abort callback; returning False never cancels.
    ''' </summary>
    Private Function ThumbnailCallback() As Boolean
        Return False
    End Function

    Public Sub dvgDrawings_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles dvgDrawings.CurrentCellDirtyStateChanged

        Dim iCRow As Integer = dvgDrawings.CurrentRow.Index
        If dvgDrawings.IsCurrentCellDirty Then
            ' Column 0 is the checkbox and column 2 the new name; a name edit turns its cell
            ' yellow at the first keystroke.
            Select Case dvgDrawings.CurrentCell.ColumnIndex
                Case 0
                    ' ChangeRowState runs before CommitEdit below, so the checkbox value it reads
                    ' is the one from before this click.
                    ChangeRowState(iCRow)
                Case 2
                    dvgDrawings.CurrentCell.Style.BackColor = Color.Yellow
            End Select

            ' Committing at once makes a checkbox toggle take effect without leaving the cell, and
            ' keeps Cells(0).Value current for the rename, undo and OK handlers.
            dvgDrawings.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub
    Public Sub ChangeRowState(iCRow As Integer)
        ' True here means the box is being cleared: the row turns gray, its name is locked, and
        ' the name cell takes the file name cell's back color in place of yellow.
        If dvgDrawings.Rows(iCRow).Cells(0).Value = True Then
            dvgDrawings.Rows(iCRow).Cells(2).Style.BackColor = dvgDrawings.Rows(iCRow).Cells(1).Style.BackColor
            dvgDrawings.Rows(iCRow).Cells(2).ReadOnly = True
            dvgDrawings.CurrentRow.DefaultCellStyle.ForeColor = Color.Gray
            dvgDrawings.CurrentRow.Cells(2).Style.ForeColor = Color.Gray
        Else
            ' The box is being checked: the row returns to normal text with the file name kept
            ' gray, and the name becomes editable. It is marked yellow again if it still differs
            ' from the bare file name.
            dvgDrawings.CurrentRow.DefaultCellStyle.ForeColor = Color.FromKnownColor(KnownColor.WindowText)
            dvgDrawings.CurrentRow.Cells(1).Style.ForeColor = Color.Gray
            dvgDrawings.Rows(iCRow).Cells(2).ReadOnly = False
            dvgDrawings.CurrentRow.Cells(2).Style.ForeColor = Color.FromKnownColor(KnownColor.WindowText)
            If Not dvgDrawings.Rows(iCRow).Cells(2).Value = IO.Path.GetFileNameWithoutExtension(dvgDrawings.Rows(iCRow).Cells(1).Value) Then
                dvgDrawings.Rows(iCRow).Cells(2).Style.BackColor = Color.Yellow
            End If
        End If
    End Sub


    Private Sub btnDrawings_Click(sender As Object, e As EventArgs) Handles btnDrawings.Click
        Dim iCount As Integer = 0
        Dim iCounter As Integer
        ' The first pass counts checked rows to size oList; the second fills it in the same order.
        For iRows As Integer = 0 To dvgDrawings.RowCount - 1
            If dvgDrawings.Rows(iRows).Cells(0).Value = True Then
                iCount += 1
            End If

        Next
        ' When no row is checked, the second dimension is empty and the caller gets no entries.
        ReDim oList(2, iCount - 1)
        iCounter = 0
        For iRows As Integer = 0 To dvgDrawings.RowCount - 1
            ' Not Value = False picks the same rows the count above found, so iCounter stays
            ' within bounds.
            If Not dvgDrawings.Rows(iRows).Cells(0).Value = False Then
                oList(0, iCounter) = dvgDrawings.Rows(iRows).Cells(1).Tag.ToString
                oList(1, iCounter) = dvgDrawings.Rows(iRows).Cells(2).Value
                iCounter += 1
            End If
        Next

    End Sub

    Private Sub btnRename_Click(sender As Object, e As EventArgs) Handles btnRename.Click
        Dim cName As String = Nothing
        Dim fPrefix As String = txtFindPrefix.Text
        Dim rSuffix As String = txtReplaceSuffix.Text
        ' Rename stays disabled until the texts change or Undo runs, so one click cannot stack the
        ' same prefix twice.
        btnRename.Enabled = False
        btnUndo.Enabled = True
        Dim iSelectedcell As New List(Of Integer)

        ' A selection of more than one cell limits renaming to the rows it touches; a single
        ' selected cell leaves every checked row in scope.
        If dvgDrawings.SelectedCells.Count > 1 Then
            For c As Integer = 0 To dvgDrawings.SelectedCells.Count - 1
                iSelectedcell.Add(dvgDrawings.SelectedCells(c).RowIndex)
            Next
        End If
        For iRows As Integer = 0 To dvgDrawings.RowCount - 1
            If Not dvgDrawings.Rows(iRows).Cells(0).Value = False Then
                If iSelectedcell.Count > 0 Then
                    If Not iSelectedcell.Contains(iRows) Then
                        Continue For
                    End If
                End If


                dvgDrawings.Rows(iRows).Cells(2).Style.ForeColor = Color.FromKnownColor(KnownColor.WindowText)
                cName = dvgDrawings.Rows(iRows).Cells(2).Value
                If rbnPrefixSuffix.Checked Then
                    ' For example, prefix A_, suffix _rev and name Part1 give A_Part1_rev.
                    dvgDrawings.Rows(iRows).Cells(2).Value = fPrefix & dvgDrawings.Rows(iRows).Cells(2).Value & rSuffix
                ElseIf rbnFindReplace.Checked AndAlso fPrefix <> "" Then
                    ' An empty find text finds nothing.
                    dvgDrawings.Rows(iRows).Cells(2).Value = cName.Replace(fPrefix, rSuffix)
                End If
                ' Only names that actually changed are marked yellow.
                If (cName <> dvgDrawings.Rows(iRows).Cells(2).Value) Then
                    dvgDrawings.Rows(iRows).Cells(2).Style.BackColor = Color.Yellow
                End If
            End If
        Next

    End Sub

    Private Sub btnUndo_Click(sender As Object, e As EventArgs) Handles btnUndo.Click
        btnUndo.Enabled = False
        ' Undo restores each checked row's name from its file name, discarding manual edits as
        ' well as renames; unchecked rows keep their names.
        For iRows As Integer = 0 To dvgDrawings.RowCount - 1
            If Not dvgDrawings.Rows(iRows).Cells(0).Value = False Then
                dvgDrawings.Rows(iRows).Cells(2).Value = IO.Path.GetFileNameWithoutExtension(dvgDrawings.Rows(iRows).Cells(1).Value)
                dvgDrawings.Rows(iRows).Cells(2).Style.BackColor = dvgDrawings.Rows(iRows).Cells(1).Style.BackColor
            End If
        Next
        ' Rename is re-enabled with whatever the text boxes currently hold, since CheckRenameTexts
        ' is not rerun here.
        btnRename.Enabled = True
    End Sub
End Class
