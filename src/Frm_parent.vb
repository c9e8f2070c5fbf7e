''' <summary>
''' MDI container; the Windows menu lists its open child windows.
''' </summary>
Public Class Frm_parent
    Private m_ChildFormNumber As Integer


    Private Sub ExitToolsStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub CascadeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CascadeToolStripMenuItem.Click
        Me.LayoutMdi(MdiLayout.Cascade)
    End Sub

    Private Sub TileVerticalToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TileVerticalToolStripMenuItem.Click
        Me.LayoutMdi(MdiLayout.TileVertical)
    End Sub

    Private Sub TileHorizontalToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TileHorizontalToolStripMenuItem.Click
        Me.LayoutMdi(MdiLayout.TileHorizontal)
    End Sub

    Private Sub ArrangeIconsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ArrangeIconsToolStripMenuItem.Click
        Me.LayoutMdi(MdiLayout.ArrangeIcons)
    End Sub

    Private Sub CloseAllToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseAllToolStripMenuItem.Click
        ' Close all child forms of the parent.
        For Each ChildForm As Form In Me.MdiChildren
            ' MdiChildren returns a copy, so closing here does not disturb the loop. A child that
            ' cancels closing stays open.
            ChildForm.Close()
        Next
    End Sub

    Private Sub ConnectToServerToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ConnectToServerToolStripMenuItem.Click
        ' This is the default instance, so it is the same sign-in window that opens at start-up.
        ' Under Mono a form made an MDI child only in its own Load fails when it closes, so the
        ' parent is set before Show.
        frm_Login.MdiParent = Me
        frm_Login.Show()
    End Sub

    Private Sub Frm_parent_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Show returns at once, so loading carries on while the sign-in window is open.
        frm_Login.MdiParent = Me
        frm_Login.Show()
    End Sub

    Private Sub UsersGuideToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles UsersGuideToolStripMenuItem.Click
        System.Diagnostics.Process.Start("http://www.emissions-agency.example/msei/emfac2011_hd.htm")
    End Sub
End Class
