' Stand-in for the folder dialog of EldevoDialogs.dll (Ookii.Dialogs.VistaFolderBrowserDialog):
' a small window with the folder path in a text box and OK/Cancel (Return is OK). The title is
' the description when UseDescriptionForTitle is set. With ShowNewFolderButton on, OK on a folder
' that does not exist yet creates it; otherwise such a folder is refused.
Namespace Ookii.Dialogs

    Public Class VistaFolderBrowserDialog

        Public Property Description As String = ""
        Public Property ShowNewFolderButton As Boolean = True
        Public Property SelectedPath As String = ""
        Public Property UseDescriptionForTitle As Boolean

        Public Function ShowDialog() As DialogResult
            Using frm As New Form, lbl As New Label, txt As New TextBox, btnOK As New Button, btnCancel As New Button
                frm.Text = If(UseDescriptionForTitle AndAlso Not String.IsNullOrEmpty(Description), Description, "Select Folder")
                frm.FormBorderStyle = FormBorderStyle.FixedDialog
                frm.MinimizeBox = False
                frm.MaximizeBox = False
                frm.ShowInTaskbar = False
                frm.StartPosition = FormStartPosition.CenterScreen
                frm.ClientSize = New Size(440, 110)

                lbl.Text = If(UseDescriptionForTitle, "Folder:", Description)
                lbl.SetBounds(10, 10, 420, 20)
                txt.Name = "txtPath"
                txt.Text = SelectedPath
                txt.SetBounds(10, 35, 420, 22)
                btnOK.Text = "OK"
                btnOK.SetBounds(270, 72, 75, 25)
                btnCancel.Text = "Cancel"
                btnCancel.DialogResult = DialogResult.Cancel
                btnCancel.SetBounds(355, 72, 75, 25)
                frm.Controls.AddRange(New Control() {lbl, txt, btnOK, btnCancel})
                frm.AcceptButton = btnOK
                frm.CancelButton = btnCancel

                ' The Ookii dialog returns a folder picked in the shell's folder browser and
                ' creates none on OK; this stub takes typed text instead. Also, in Ookii's Vista
                ' style ShowNewFolderButton has no effect, while here it decides whether a missing
                ' folder is made or refused.
                AddHandler btnOK.Click,
                    Sub()
                        Dim folder As String = txt.Text.Trim()
                        If folder = "" Then Exit Sub
                        Try
                            If Not IO.Directory.Exists(folder) Then
                                If Not ShowNewFolderButton Then
                                    MessageBox.Show(frm, "The folder does not exist:" & vbCrLf & folder, frm.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                    Exit Sub
                                End If
                                IO.Directory.CreateDirectory(folder)
                            End If
                        Catch ex As Exception
                            MessageBox.Show(frm, ex.Message, frm.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Sub
                        End Try
                        SelectedPath = folder
                        frm.DialogResult = DialogResult.OK
                    End Sub

                frm.ActiveControl = txt
                txt.SelectAll()
                Return frm.ShowDialog()
            End Using
        End Function

    End Class

End Namespace
