' Edits a semicolon-separated file of numbering schemes in a grid and previews an example part and
' assembly number for the selected row. On Shown the file path is read from the form's Tag, and
' each file line is loaded into the nine grid columns. If the file is missing, one sample row is
' seeded and written out at once. Editing, deleting or copying rows re-enables the save button,
' and WriteSchemes rewrites the whole file from the grid. Clicks on cells or row headers clear the
' preview for the new-entry row and otherwise call ShowRow.
Imports System.IO

Public Class frmSchemes
    ''' <summary>
    ''' Set from Tag on Shown, so WriteSchemes depends on the form having been shown first.
    ''' </summary>
    Private CSVfileSchemes As String = Nothing
    Private CSVfileSchemesFolder As String = Nothing

   Private Sub frmSchemes_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Me.Text = My.Resources.strAppName & " [Schemes]"

        btnDelete.Image = My.Resources.Delete.ToBitmap
        btnNew.Image = My.Resources.NewRow.ToBitmap

        ' Tag must already hold the file path; a Nothing Tag throws here.
        CSVfileSchemes = Me.Tag.ToString
        CSVfileSchemesFolder = Path.GetDirectoryName(CSVfileSchemes)

        grpSchemes.Text = CSVfileSchemes

        If File.Exists(CSVfileSchemes) Then
            Dim lines As New List(Of String)(File.ReadAllLines(Me.CSVfileSchemes))
            For r As Integer = 0 To lines.Count - 1
                ' Each line needs at least nine ';'-separated fields, or the indexing below
                ' throws; a value containing ';' would shift the columns.
                Dim substrings As String() = lines(r).Split(";")
                ' Rows.Add inserts above the trailing new-entry row, so the added row lands at
                ' index r.
                dvgSchemes.Rows.Add()
                dvgSchemes.Rows(r).Cells(0).Value = substrings(0)
                dvgSchemes.Rows(r).Cells(1).Value = substrings(1)
                dvgSchemes.Rows(r).Cells(2).Value = substrings(2)
                dvgSchemes.Rows(r).Cells(3).Value = substrings(3)
                dvgSchemes.Rows(r).Cells(4).Value = substrings(4)
                dvgSchemes.Rows(r).Cells(5).Value = substrings(5)
                dvgSchemes.Rows(r).Cells(6).Value = substrings(6)
                dvgSchemes.Rows(r).Cells(7).Value = substrings(7)
                ' Only the exact text "True" checks column 8; anything else, including "true",
                ' loads as unchecked.
                If substrings(8) = "True" Then
                    dvgSchemes.Rows(r).Cells(8).Value = True
                Else
                    dvgSchemes.Rows(r).Cells(8).Value = False
                End If

                dvgSchemes.Rows(r).HeaderCell.Value = CStr(r + 1)
            Next
            lines.Clear()

        Else
            ' With no file, a sample row is seeded so there is something to preview, and the file
            ' is created immediately.
            dvgSchemes.Rows.Add()
            dvgSchemes.Rows(0).Cells(0).Value = "Example"
            dvgSchemes.Rows(0).Cells(1).Value = "2017"
            dvgSchemes.Rows(0).Cells(2).Value = "-"
            dvgSchemes.Rows(0).Cells(3).Value = "P"
            dvgSchemes.Rows(0).Cells(4).Value = "0"
            dvgSchemes.Rows(0).Cells(5).Value = "A"
            dvgSchemes.Rows(0).Cells(6).Value = "0"
            dvgSchemes.Rows(0).Cells(7).Value = "####"
            dvgSchemes.Rows(0).Cells(8).Value = "True"
            dvgSchemes.Rows(0).HeaderCell.Value = "1"
            dvgSchemes.Rows(0).Selected = True
            ShowRow(0)
            WriteSchemes()
        End If

        ' SetButtons takes no parameters, so it is bound through relaxed delegate conversion and
        ' runs on every cell click from here on.
        SetHandlers()

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnCreateSchemes_Click(sender As Object, e As EventArgs) Handles btnCreateSchemes.Click
        WriteSchemes()

        ' Edits, deletes and copies turn this back on.
        btnCreateSchemes.Enabled = False
    End Sub

    Public Sub WriteSchemes()
        Try
            ' A folder failure is only reported; the write below is still attempted.
            If Not Directory.Exists(Me.CSVfileSchemesFolder) Then
                Directory.CreateDirectory(Me.CSVfileSchemesFolder)
            End If
        Catch ex As Exception
            MessageBox.Show("Unable to create Matprop folder" & vbCrLf & "Create a folder 'Matprop' by hand in your 'Design Data' folder", My.Resources.strAppName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Try
            Dim filewrite As New StreamWriter(Me.CSVfileSchemes, False)


            ' Stopping at RowCount - 2 leaves out the last grid row, the new-entry row; with three
            ' data rows RowCount is 4 and r runs 0 to 2.
            For r As Integer = 0 To dvgSchemes.RowCount - 2
                ' Fields are joined in the same nine-column order the loader reads, and an empty
                ' cell becomes an empty field.
                filewrite.WriteLine(dvgSchemes.Rows(r).Cells(0).Value & ";" & dvgSchemes.Rows(r).Cells(1).Value _
                                    & ";" & dvgSchemes.Rows(r).Cells(2).Value _
                                    & ";" & dvgSchemes.Rows(r).Cells(3).Value _
                                    & ";" & dvgSchemes.Rows(r).Cells(4).Value _
                                    & ";" & dvgSchemes.Rows(r).Cells(5).Value _
                                    & ";" & dvgSchemes.Rows(r).Cells(6).Value _
                                    & ";" & dvgSchemes.Rows(r).Cells(7).Value _
                                    & ";" & dvgSchemes.Rows(r).Cells(8).Value)
            Next
            filewrite.Close()

        Catch ex As Exception
            MessageBox.Show("Unable update work center list" & vbCrLf & "File is read only or in use.", My.Resources.strAppName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
    End Sub

    Public Sub dvgSchemes_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles dvgSchemes.CurrentCellDirtyStateChanged
        btnCreateSchemes.Enabled = True
    End Sub

    Public Sub SetHandlers()
        AddHandler dvgSchemes.CellMouseClick, AddressOf SetButtons
    End Sub

    Public Sub SetButtons()
        ' The new-entry row has nothing to preview, so the preview is cleared and Delete and Copy
        ' are disabled.
        If dvgSchemes.CurrentRow.IsNewRow Then
            PicExamplePart.Image = Nothing
            PicExampleAssy.Image = Nothing
            btnDelete.Enabled = False
            btnNew.Enabled = False
            txtExamplePart.Text = Nothing
            txtExampleAssy.Text = Nothing
            grpExample.Text = "Example"
        Else
            Try
                ' Errors from ShowRow are swallowed and the preview keeps its previous content.
                ShowRow(dvgSchemes.CurrentRow.Index)
            Catch ex As Exception
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Runs when the user starts typing in the new-entry row, giving it a "-" separator and "0" in
    ''' columns 4 and 6.
    ''' </summary>
    Private Sub dvgSchemes_DefaultValuesNeeded(sender As Object, e As DataGridViewRowEventArgs) Handles dvgSchemes.DefaultValuesNeeded
        Dim row As DataGridViewRow = e.Row
        row.Cells(2).Value = "-"
        row.Cells(4).Value = "0"
        row.Cells(6).Value = "0"
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        ' Delete is enabled after a real row is shown, but the keyboard can move on to the new row,
        ' which cannot be removed.
        Dim row As DataGridViewRow = dvgSchemes.CurrentRow
        If Not row.IsNewRow Then dvgSchemes.Rows.Remove(row)
        btnDelete.Enabled = False
        btnNew.Enabled = False
        ' Removing a row changes the data, so saving is offered again.
        btnCreateSchemes.Enabled = True
    End Sub

    Private Sub dvgSchemes_RowHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dvgSchemes.RowHeaderMouseClick
        ' Uses the grid's current row rather than the clicked header's index.
        Dim curidx As Integer = dvgSchemes.CurrentRow.Index
        If dvgSchemes.CurrentRow.IsNewRow Then
            PicExamplePart.Image = Nothing
            PicExampleAssy.Image = Nothing
            btnDelete.Enabled = False
            btnNew.Enabled = False
            txtExamplePart.Text = Nothing
            txtExampleAssy.Text = Nothing
            grpExample.Text = "Example"
        Else
            Try
                ShowRow(curidx)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' For the seed row, "2017" &amp; "-" &amp; "P" &amp; "0000" previews as "2017-P0000", and the
    ''' assembly preview uses column 5 to give "2017-A0000"; columns 4 and 6 are not used.
    ''' </summary>
    Public Sub ShowRow(iCurRow As Integer)
        PicExamplePart.Image = My.Resources.InventorPart16.ToBitmap
        PicExampleAssy.Image = My.Resources.InventorAssembly16.ToBitmap

        btnDelete.Enabled = True
        btnNew.Enabled = True

        Dim zeros As String = Nothing

        ' One zero per character of column 7, so "####" gives "0000"; an empty cell makes CStr
        ' return Nothing and .Length throw, which the Try blocks around the click and copy calls
        ' absorb.
        For i = 1 To CStr(dvgSchemes.Rows(iCurRow).Cells(7).Value).Length
            zeros &= "0"
        Next
        txtExamplePart.Text = dvgSchemes.Rows(iCurRow).Cells(1).Value & dvgSchemes.Rows(iCurRow).Cells(2).Value & dvgSchemes.Rows(iCurRow).Cells(3).Value & zeros
        txtExampleAssy.Text = dvgSchemes.Rows(iCurRow).Cells(1).Value & dvgSchemes.Rows(iCurRow).Cells(2).Value & dvgSchemes.Rows(iCurRow).Cells(5).Value & zeros
        grpExample.Text = "Example: " & dvgSchemes.Rows(iCurRow).Cells(0).Value
    End Sub

    Private Sub btnNew_Click(sender As Object, e As EventArgs) Handles btnNew.Click
        ' Taken before Add, so it is the index of the new-entry row where the added row is
        ' inserted.
        Dim newRowNr As Integer = dvgSchemes.RowCount - 1

        dvgSchemes.Rows.Add()

        ' Copies from the current row; columns 4 and 6 are reset to "0" and column 8 is set to
        ' "True".
        dvgSchemes.Rows(newRowNr).Cells(0).Value = "Copy of " & dvgSchemes.Rows(dvgSchemes.CurrentRow.Index).Cells(0).Value

        dvgSchemes.Rows(newRowNr).Cells(1).Value = dvgSchemes.Rows(dvgSchemes.CurrentRow.Index).Cells(1).Value
        dvgSchemes.Rows(newRowNr).Cells(2).Value = dvgSchemes.Rows(dvgSchemes.CurrentRow.Index).Cells(2).Value
        dvgSchemes.Rows(newRowNr).Cells(3).Value = dvgSchemes.Rows(dvgSchemes.CurrentRow.Index).Cells(3).Value
        dvgSchemes.Rows(newRowNr).Cells(4).Value = "0"
        dvgSchemes.Rows(newRowNr).Cells(5).Value = dvgSchemes.Rows(dvgSchemes.CurrentRow.Index).Cells(5).Value
        dvgSchemes.Rows(newRowNr).Cells(6).Value = "0"
        dvgSchemes.Rows(newRowNr).Cells(7).Value = dvgSchemes.Rows(dvgSchemes.CurrentRow.Index).Cells(7).Value
        ' Stored as text, but it is written out as True and loads back as checked.
        dvgSchemes.Rows(newRowNr).Cells(8).Value = "True"

        dvgSchemes.Rows(newRowNr).HeaderCell.Value = CStr(newRowNr + 1)
        dvgSchemes.Rows(newRowNr).Selected = True

        Try
            ShowRow(newRowNr)
        Catch ex As Exception
        End Try

        btnCreateSchemes.Enabled = True

    End Sub

    Private Sub frmSchemes_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Every close reports OK, including Cancel, so the caller cannot tell from DialogResult
        ' whether anything was saved.
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class
