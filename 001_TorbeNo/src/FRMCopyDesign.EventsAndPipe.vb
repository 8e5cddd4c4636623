' Handles the events of a form that copies an Inventor design. The handlers let the user choose
' whether to copy the main drawing, set new names and folder paths in the grid, preview thumbnails
' and search for accompanying drawings, and a history record is written to the copied document.
' Handlers share form state: the main drawing toggle and the deep drawing search both feed the
' count shown on the Copy Drawings checkbox. The folder rename stores old paths in grid cell Tags
' so the undo handler can put them back. The grid is read by column: 0 is the row checkbox, 2 the
' source file, 3 the new name and 6 the target folder. The form also loads referenced assemblies
' from disk and exchanges one line of text over a named pipe.
Partial Public Class FRMCopyDesign
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Private Sub btnMainDrawing_Click(sender As Object, e As EventArgs) Handles btnMainDrawing.Click

        ' The button's Tag works as a toggle. On "0" it adds the main drawing to TotalD and
        ' changes to "1"; on "1" it removes it and changes back to "0". The icon depends on the
        ' extension of the path held in txtNewName.Tag: a ".dwg" path gets the DWG image and any
        ' other path gets the IDW image.
        If btnMainDrawing.Tag = "0" Then

            If IO.Path.GetExtension(txtNewName.Tag) = ".dwg" Then
                btnMainDrawing.Image = My.Resources.InventorDwg.ToBitmap
            Else
                btnMainDrawing.Image = My.Resources.InventorIDW.ToBitmap
            End If

            TotalD += 1

            btnMainDrawing.Tag = "1"

        Else

            If IO.Path.GetExtension(txtNewName.Tag) = ".dwg" Then
                btnMainDrawing.Image = My.Resources.InventorDwgenabled.ToBitmap
            Else
                btnMainDrawing.Image = My.Resources.InventorIDWenabled.ToBitmap
            End If

            TotalD -= 1

            btnMainDrawing.Tag = "0"

        End If

        ' Only TotalD is shown here, while the deep search handler shows TotalD plus its own
        ' count.
        chkCopyDrawings.Text = "Copy Drawings (" & TotalD & ")"

    End Sub

    Public Function MyResolveEventHandler(ByVal sender As Object, ByVal args As ResolveEventArgs) As System.Reflection.Assembly
        If Not args.Name.Contains(",") Then Return Nothing
        For Each asmName As System.Reflection.AssemblyName In System.Reflection.Assembly.GetExecutingAssembly.GetReferencedAssemblies
            If (asmName.FullName.Substring(0, asmName.FullName.IndexOf(",")) = args.Name.Substring(0, args.Name.IndexOf(","))) Then
                Dim structfolderpath As String
                ' Only this one assembly is loaded from the application folder. Every other
                ' referenced assembly is loaded from a fixed folder under CommonApplicationData.
                If args.Name.Substring(0, args.Name.IndexOf(",")) = "EldevoDialogs" Then
                    structfolderpath = My.Application.Info.DirectoryPath & "\"
                Else
                    structfolderpath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\GalroroMD\Assemblies\"
                End If
                Return System.Reflection.Assembly.LoadFrom(structfolderpath + args.Name.Substring(0, args.Name.IndexOf(",")) + ".dll")
            End If
        Next
        Return Nothing
    End Function

    Private Sub frmCopyDesign_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' Stores the form's current location in user settings each time the form closes.
        My.Settings.FormPositionMain = (New Point(Location.X, Location.Y))
        My.Settings.Save()

    End Sub

    Private Sub DataGridView1_MouseDown(sender As Object, e As MouseEventArgs) Handles DataGridView1.MouseDown

        ' A right-click on a cell in column 3 attaches cms1, and a right-click on any other cell
        ' removes it. A right-click outside the cells leaves the current menu as it is.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim hti As DataGridView.HitTestInfo = DataGridView1.HitTest(e.X, e.Y)
            If hti.Type = DataGridViewHitTestType.Cell Then
                If hti.ColumnIndex = 3 Then
                    DataGridView1.ContextMenuStrip = cms1
                Else
                    DataGridView1.ContextMenuStrip = Nothing
                End If
            End If
        End If
    End Sub

    Private Sub tsmSelect_Click(sender As Object, e As EventArgs) Handles tsmSelect.Click

        Dim iRowNumber As Integer

        For Each oCell As DataGridViewCell In DataGridView1.SelectedCells

            iRowNumber = oCell.RowIndex

            ' Selected cells outside column 3 are skipped. For each selected new-name cell, the
            ' name is reset to the source file name without its extension, so "C:\x\Bracket.ipt"
            ' gives "Bracket", and the cell takes the source cell's back color.
            If oCell.ColumnIndex = 3 Then
                DataGridView1.Rows(iRowNumber).Cells(3).Value = IO.Path.GetFileNameWithoutExtension(DataGridView1.Rows(iRowNumber).Cells(2).Value)
                DataGridView1.Rows(iRowNumber).Cells(3).Style.BackColor = DataGridView1.Rows(iRowNumber).Cells(2).Style.BackColor
            End If

        Next

    End Sub

    ''' <summary>
    ''' Returns True only when CopyHistory is on and both the history row and the flush to file
    ''' succeed. In every other case the result is False.
    ''' </summary>
    Public Function CreateMainProps(ByVal oHistoryDoc As Inventor.ApprenticeServerDocument) As Boolean

        Dim bReturn As Boolean = False

        If My.Settings.CopyHistory Then

            Dim lNextRowNumber As Integer = 0

            ' The next design number is DesignCount plus one; for example, 4 gives 5. If the
            ' property set or the value is missing, the exception is swallowed and the number
            ' stays 0.
            Try
                lNextRowNumber = CInt(oHistoryDoc.PropertySets("CDT History")("DesignCount").Value)
                lNextRowNumber += 1
            Catch ex As Exception
            End Try

            ' The row is semicolon-separated, in this order: number, new name, date, user name and
            ' target directory.
            Dim sRowInput As String = lNextRowNumber & ";" & txtNewName.Text & ";" & Now.Date & ";" & Environment.UserName & ";" & txtDirectoryPath.Text
            Try
                FlushToDocument(oHistoryDoc, "CDT History", 998, sRowInput)
                bReturn = True
            Catch ex As Exception
            End Try

            ' The log entry is written whether or not the history row was stored.
            CreateLogFile("Copied Design Nr.:  #" & lNextRowNumber, LogFile)

        End If

        If bReturn Then

            Try
                ' Above this version value, FilePropertySets is reached through late binding;
                ' otherwise the typed PropertySets member is used.
                If oInvVersion > 261 Then
                    CObj(oHistoryDoc).FilePropertySets.FlushToFile()
                Else
                    oHistoryDoc.PropertySets.FlushToFile()
                End If

                CreateMainProps = True
            Catch ex As Exception
                CreateMainProps = False
            End Try

        End If

    End Function

    Private Sub btnHistory_Click(sender As Object, e As EventArgs) Handles btnHistory.Click

        Dim frmHistory As New frmHistory(oADoc)
        frmHistory.ShowDialog()

    End Sub

    Private Sub btnToggle_Click(sender As Object, e As EventArgs) Handles btnToggle.Click

        ' An image Tag of "1" means the preview is already showing the assembly thumbnail.
        ' Clicking again switches to the thumbnail of the current row's source file, whose path is
        ' held in the Tag of column 2.
        If picPreview.Image.Tag = "1" Then
            ShowThumbnail(DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Tag)
            Exit Sub
        End If

        ' txtNewName_MouseClick puts the assembly path into this Tag.
        Dim strAssemblyFileName As String = btnToggle.Tag
        ' Open the assembly file.
        Dim oNewAsmDoc As Inventor.ApprenticeServerDocument = apprenticeServer.Open(strAssemblyFileName)

        Dim propThumb As stdole.IPictureDisp = oNewAsmDoc.Thumbnail

        ' Wraps the thumbnail's metafile handle in a Metafile and scales it to the size of the
        ' picture box.
        Dim mfImage As New Imaging.Metafile(New IntPtr(propThumb.Handle), New Imaging.WmfPlaceableFileHeader)
        Dim myCallBack As New Image.GetThumbnailImageAbort(AddressOf ThumbnailCallback)
        picPreview.Image = mfImage.GetThumbnailImage(picPreview.Width, picPreview.Height, myCallBack, IntPtr.Zero)
        picPreview.Image.Tag = "1"

        oNewAsmDoc.Close()

    End Sub

    ''' <summary>
    ''' GetThumbnailImage needs this abort delegate; it always returns False.
    ''' </summary>
    Private Function ThumbnailCallback() As Boolean
        Return False
    End Function

    Private Sub btnFindDrawings_Click(sender As Object, e As EventArgs) Handles btnFindDrawings.Click

        Dim count As Integer = 0
        ' Both lists are cleared so that each search starts without results from the previous one.
        FindDrawingList.Clear()
        FindDrawingListCompare.Clear()

        FillDrawingList(WorkSpacePath)

        If workgroupList.Count > 0 And My.Settings.SearchWSP Then

            For i As Integer = 0 To workgroupList.Count - 1
                Dim wsp As (Name As String, Path As String) = workgroupList.Item(i)

                ' Workgroup paths that start with ".\" are skipped; only the other paths are
                ' searched.
                If wsp.Path.StartsWith(".\") Then Continue For

                FillDrawingList(wsp.Path)
            Next

        End If

        Dim oADrawList As ArrayList = New ArrayList()
        ' The slow search runs only when FindAD is on and the user clicks OK. Otherwise the
        ' drawings dialog opens with an empty list.
        If My.Settings.FindAD Then
            Dim mssg As DialogResult = MessageBox.Show(FindDrawingList.Count & " drawings need to be searched. This can take a long time." & vbCrLf & "Click 'OK' to proceed or 'CANCEL' to quit the operation." & vbCrLf & "(Uncheck 'Find Accompanying Drawings' in the Settings dialog)", strAppName, MessageBoxButtons.OKCancel, MessageBoxIcon.Information)

            If mssg = DialogResult.OK Then
                Dim frm As New WaitWnd.WaitWndFun
                frm.Show()

                ' Errors are swallowed so that the wait window is closed in every case.
                Try
                    oADrawList = FindAccompDrawings()
                Catch ex As Exception
                End Try

                frm.Close()

            End If

        End If

        Dim frmDrawings As New frmDrawings(oADrawList, CDTlic)

        If frmDrawings.ShowDialog() = DialogResult.OK Then

            oDrawingListCompare = frmDrawings.oList
            ' The count is the length of the returned array's second dimension.
            count = oDrawingListCompare.GetLength(1)

        Else
            btnFindDrawings.Text = "Deep Drawing Search"

        End If

        btnFindDrawings.Text = "Deep Drawing Search (" & count & ")"
        chkCopyDrawings.Text = "Copy Drawings (" & (TotalD + count) & ")"

    End Sub

    Private Sub txtNewName_MouseClick(sender As Object, e As EventArgs) Handles txtNewName.MouseClick

        ' When no assembly path is stored, the toggle button is hidden and its path is cleared.
        If txtNewName.Tag = Nothing Then
            btnToggle.Visible = False
            btnToggle.Tag = Nothing
        Else
            btnToggle.Visible = True
            btnToggle.Tag = txtNewName.Tag
        End If

        ShowThumbnail(oAssyFile)

    End Sub

    Private Sub btnRenameFolder_Click(sender As Object, e As EventArgs) Handles btnRenameFolder.Click

        Dim ReplaceText As String = Nothing
        Dim FindText As String = Nothing

        ' Both modes read the same two text boxes. Only find/replace mode rejects an empty replace
        ' text.
        If rbnPrefixSuffixFolder.Checked = True Then
            FindText = txtFindTextFolder.Text
            ReplaceText = txtReplaceTextFolder.Text
        End If

        If rbnFindReplaceFolder.Checked = True Then
            FindText = txtFindTextFolder.Text
            ReplaceText = txtReplaceTextFolder.Text
            If ReplaceText = Nothing Then
                MsgBox("Replace can not be nothing!")
                Exit Sub
            End If
        End If

        ' Undo is offered only once the rename goes ahead, with the old paths kept in the Tags below.
        btnRenameFolder.Enabled = False
        btnUndoFolder.Enabled = True

        ' The segment count of the base directory decides which path segments lie below it.
        Dim sTextBased() As String = txtDirectoryPath.Text.Split("\")

        For i As Integer = 0 To (DataGridView1.RowCount - 1)
            If DataGridView1.Rows(i).Cells(0).Value = True Then

                ' The current path is kept in the cell Tag before any change, for
                ' btnUndoFolder_Click.
                DataGridView1.Rows(i).Cells(6).Tag = DataGridView1.Rows(i).Cells(6).Value

                Dim NewPath As List(Of String) = New List(Of String)
                Dim sPath() As String = CStr(DataGridView1.Rows(i).Cells(6).Value).Split("\")
                ' A row whose path has the same segment count as the base is left unchanged. Only
                ' segments past the base count are renamed. For example, with base "C:\Proj",
                ' prefix "A_" and suffix "_B", the path "C:\Proj\Sub" becomes "C:\Proj\A_Sub_B".
                If sPath.Length <> sTextBased.Length Then
                    For j As Integer = 0 To (sPath.Length - 1)
                        Dim sPart As String = sPath(j)
                        If j > sTextBased.Length - 1 Then
                            ' In this mode the find text is a prefix and the replace text is a
                            ' suffix. In find/replace mode an empty find text finds nothing.
                            If rbnPrefixSuffixFolder.Checked = True Then
                                sPart = FindText & sPath(j) & ReplaceText
                            ElseIf FindText <> "" Then
                                sPart = sPart.Replace(FindText, ReplaceText)
                            End If
                        End If
                        NewPath.Add(sPart)
                    Next
                    If NewPath.Count > 0 Then
                        DataGridView1.Rows(i).Cells(6).Value = String.Join("\", NewPath)
                    End If
                    NewPath = Nothing
                End If
            End If
        Next
    End Sub

    Private Sub btnUndoFolder_Click(sender As Object, e As EventArgs) Handles btnUndoFolder.Click
        ' Restores the saved path for each row that is checked now and clears its Tag. A row
        ' unchecked since the rename keeps its new path.
        btnUndoFolder.Enabled = False
        For i As Integer = 0 To (DataGridView1.RowCount - 1)
            If DataGridView1.Rows(i).Cells(0).Value = True Then
                DataGridView1.Rows(i).Cells(6).Value = DataGridView1.Rows(i).Cells(6).Tag
                DataGridView1.Rows(i).Cells(6).Tag = Nothing
            End If
        Next
        btnRenameFolder.Enabled = True
    End Sub

    Private Sub headerCheckBox_Click(sender As Object, e As EventArgs)


        ' Commits any pending cell edit so that the checkbox values read below are current.
        Me.DataGridView1.EndEdit()

        For Each row As DataGridViewRow In DataGridView1.Rows

            Dim checkCell As DataGridViewCheckBoxCell = TryCast(row.Cells(0), DataGridViewCheckBoxCell)

            ' Read-only rows and rows that already match the header state are left alone.
            ' ChangeRowState runs before each row's value is flipped.
            If Not checkCell.ReadOnly AndAlso checkCell.Value <> checkboxheader.Checked Then

                ChangeRowState(row.Index, False)

                checkCell.Value = checkboxheader.Checked

            End If


        Next

    End Sub

    Private Sub lblDaysRemaining_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblDaysRemaining.LinkClicked

        Dim sRelease As String = Nothing
        Dim sDir As String = My.Application.Info.DirectoryPath
        Dim sCommonApp As String = (System.IO.Directory.GetParent(sDir).FullName) & "\common-files"

        ' The service pack is added to the version text only for major versions below 21.
        If apprenticeServer.SoftwareVersion.Major < 21 Then sRelease = " SP" & apprenticeServer.SoftwareVersion.ServicePack

        ' These shared fields are set before frmAbout is called.
        EldevoUtilities._version = "Inventor " & apprenticeServer.SoftwareVersion.DisplayVersion & sRelease
        EldevoUtilities.EldeVoActivationExist = "EldevoConnect.dll"
        EldevoUtilities.AssemblyFolder = sDir
        EldevoUtilities.CommonAppPath = sCommonApp
        EldevoUtilities._App = "Copy Design Tool"

        EldevoUtilities.frmAbout()

    End Sub

    ''' <summary>
    ''' Connects to the local pipe "EldeVoCopyPipe", waiting up to 200 ms, sends the message as one
    ''' line and returns the single reply line. If the connection times out or anything else fails,
    ''' it returns Nothing.
    ''' </summary>
    Public Function InventorPipe(ByVal message As String) As String

        Dim InPipe As String = Nothing

        Try

            Using pipeClient As New System.IO.Pipes.NamedPipeClientStream(".", "EldeVoCopyPipe",
               System.IO.Pipes.PipeDirection.InOut)

                pipeClient.Connect(200)

                Using sw As New System.IO.StreamWriter(pipeClient)
                    Using sr As New System.IO.StreamReader(pipeClient)

                        ' AutoFlush sends the line right away; without it, ReadLine could wait for
                        ' a reply to a message still sitting in the writer's buffer.
                        sw.AutoFlush = True
                        sw.WriteLine(message)

                        InPipe = sr.ReadLine

                    End Using
                End Using
            End Using
        Catch ex As Exception
            Return InPipe
        End Try

        Return InPipe
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The designer components are released only when disposing is True.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
