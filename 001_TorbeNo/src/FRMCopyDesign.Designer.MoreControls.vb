Partial Class FRMCopyDesign
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Its Tag holds "0" or "1" for whether the main drawing is included, and each click flips it
    ''' and moves TotalD by one.
    ''' </summary>
    Friend WithEvents btnMainDrawing As Button
    ''' <summary>
    ''' Attached to the grid only when a right-click hits a cell in column 3; a right-click on any
    ''' other cell detaches it.
    ''' </summary>
    Friend WithEvents cms1 As ContextMenuStrip
    ''' <summary>
    ''' Resets each selected column-3 cell to its file name without extension and restores that
    ''' row's colour.
    ''' </summary>
    Friend WithEvents tsmSelect As ToolStripMenuItem
    Friend WithEvents btnHistory As Button
    Friend WithEvents btnToggle As Button
    Friend WithEvents btnFindDrawings As Button
    Friend WithEvents tabRenaming As TabControl
    Friend WithEvents tabFiles As TabPage
    Friend WithEvents tabFolders As TabPage
    Friend WithEvents rbnPrefixSuffixFolder As RadioButton
    Friend WithEvents rbnFindReplaceFolder As RadioButton
    Friend WithEvents grpRenaming As GroupBox
    Friend WithEvents grpRenamingFolder As GroupBox
    Friend WithEvents txtReplaceTextFolder As TextBox
    Friend WithEvents lblReplaceSuffixFolder As Label
    Friend WithEvents lblFindPrefixFolder As Label
    Friend WithEvents txtFindTextFolder As TextBox
    Friend WithEvents btnRenameFolder As Button
    ''' <summary>
    ''' Enabled only after a folder rename, it restores the paths that still-checked rows kept in
    ''' their column 6 Tag.
    ''' </summary>
    Friend WithEvents btnUndoFolder As Button
    Friend WithEvents Column3 As DataGridViewCheckBoxColumn
    Friend WithEvents Column0 As DataGridViewImageColumn
    Friend WithEvents FIlename As DataGridViewTextBoxColumn
    Friend WithEvents Column2 As DataGridViewTextBoxColumn
    Friend WithEvents DrawingColumn As DataGridViewImageColumn
    Friend WithEvents Qty As DataGridViewTextBoxColumn
    Friend WithEvents FileLocationColumn As DataGridViewTextBoxColumn
    ''' <summary>
    ''' Clicking it opens the about dialog with the Inventor version reported by the server.
    ''' </summary>
    Friend WithEvents lblDaysRemaining As LinkLabel
    Friend WithEvents rbnVaultNumbers As RadioButton
End Class
