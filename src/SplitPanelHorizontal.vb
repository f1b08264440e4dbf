''' <summary>
''' Split container with its panels side by side. A double-click on the splitter raises
''' MouseDoubleClick, so the owner can fit the splitter to the left panel's content.
''' </summary>
Public Class SplitPanelHorizontal
    Inherits SplitContainer

    Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
        ' The panels are child controls, so only the splitter bar and the border reach here; the
        ' border is left out.
        If SplitterRectangle.Contains(e.Location) Then MyBase.OnMouseDoubleClick(e)
    End Sub

End Class
