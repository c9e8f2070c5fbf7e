''' <summary>
''' MDI child form that copies its grid's selected cells to the clipboard from a menu item.
''' </summary>
Public Class Frm_datagrid

    Private Sub Frm_datagrid_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.MdiParent = Frm_parent
    End Sub

    Private Sub DataGrid_menu_item_copy_Click(sender As Object, e As EventArgs) Handles DataGrid_menu_item_copy.Click
        ' Skips the copy when no cell is selected, so the clipboard keeps its previous contents.
        If DataGridView.GetCellCount(DataGridViewElementStates.Selected) > 0 Then
            Try
                ' Add the selection to the clipboard.
                Clipboard.SetDataObject(DataGridView.GetClipboardContent())
            Catch ex As System.Runtime.InteropServices.ExternalException
                ' Only clipboard access failures are caught; the user is asked to retry.
                MsgBox("The Clipboard could not be accessed. Please try again.")
            End Try
        End If
    End Sub

End Class
