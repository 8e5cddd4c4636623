' Shows the "CDT History" entries stored in an Inventor document's properties as list rows, newest
' first. The constructor reads DesignCount, then adds one row per Design-N property from that
' number down to zero.
Imports Inventor

Public Class frmHistory

    Sub New(ByVal oADoc As ApprenticeServerDocument)
        InitializeComponent()
        Text = My.Resources.strAppName & " [History]"
        Dim iCount As Integer
        Dim DesignCount As String = Nothing
        Dim Design As String = Nothing
        Dim arDesign() As String
        Dim objItem As ListViewItem
        Try
            ' If the count cannot be read, DesignCount stays Nothing and converts to 0, so only
            ' Design-0 is tried.
            DesignCount = oADoc.PropertySets.Item("CDT History").Item("DesignCount").Value
        Catch ex As Exception
        End Try
        objItem = Nothing
        ' For example, DesignCount 3 gives rows 3, 2, 1, 0.
        For iCount = DesignCount To 0 Step -1
            objItem = lvwHistory.Items.Add(iCount)
            Try
                Design = oADoc.PropertySets.Item("CDT History").Item("Design-" & iCount).Value
            Catch ex As Exception
                ' The first missing entry ends the list; its row is taken out again.
                lvwHistory.Items.Remove(objItem)
                Exit For
            End Try
            ' Each value needs at least five semicolon-separated fields: field 0 is not shown, and
            ' fields 1 to 4 fill the columns.
            arDesign = Design.Split(CChar(";"))
            objItem.SubItems.Add(arDesign(1))
            objItem.SubItems.Add(arDesign(2))
            objItem.SubItems.Add(arDesign(3))
            objItem.SubItems.Add(arDesign(4))
        Next
    End Sub

    Private Sub btnCancelSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelSettings.Click
        Try
            Me.Close()
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, "EldeVoSettings", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

End Class
