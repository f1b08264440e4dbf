''' <summary>
''' Tree node drawn as a horizontal line across the whole row; the owner-drawn tree calls
''' DrawSeparator for it.
''' </summary>
Public Class TreeNodeSeparator
    Inherits TreeNode

    Public Sub DrawSeparator(ByVal graphics As Graphics)
        If Me.TreeView Is Nothing Then Return
        Dim row As New Rectangle(0, Me.Bounds.Top, Me.TreeView.ClientSize.Width, Me.Bounds.Height)
        Dim y As Integer = row.Top + row.Height \ 2
        Using brush As New SolidBrush(Me.TreeView.BackColor), pen As New Pen(Me.TreeView.LineColor)
            graphics.FillRectangle(brush, row)
            graphics.DrawLine(pen, row.Left + 4, y, row.Right - 4, y)
        End Using
    End Sub

End Class
