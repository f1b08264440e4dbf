' Shows a modal dialog that asks for a name, prefilled with a given value, and returns the edited
' name through a ByRef argument together with the dialog result. Each text change strips every
' character that Path.GetInvalidFileNameChars reports and shows a two-second tooltip listing the
' rejected ones. The OK button stays disabled while the box is empty, and the tooltip is hidden
' again on a key press or when the dialog moves.
Imports System.IO
Imports System.Linq

Public Class DialogExplorerCreateNew

   ' Tooltip to show if invalid character for file name is entered
   Private ToolTipFileCharacterNotAllowed As New System.Windows.Forms.ToolTip

   Public Sub New()
      InitializeComponent()

      Me.LabelName.Text = ResourceManager.GetText("file_system", "name")
      Me.ButtonOk.Text = ResourceManager.GetText("button", "ok")
      Me.ButtonCancel.Text = ResourceManager.GetText("button", "cancel")
   End Sub

   ''' <summary>
   ''' Builds a fresh dialog and blocks until it closes. The text box is read after closing but
   ''' before disposing, so Name receives the filtered text even when the user cancels.
   ''' </summary>
   Public Overloads Shared Function ShowDialog(ByVal Owner As IWin32Window, ByVal Caption As String, ByRef Name As String) As System.Windows.Forms.DialogResult
      Dim dlg As New DialogExplorerCreateNew
      dlg.Name = Name
      dlg.Text = Caption
      dlg.TextBoxFileName.Text = Name
      dlg.TextBoxFileName.Select()
      ' Setting the text ran TextChanged, which put the caret at the start: the name is selected again.
      dlg.TextBoxFileName.SelectAll()

      Dim Ret As System.Windows.Forms.DialogResult = dlg.ShowDialog(Owner)

      Name = dlg.TextBoxFileName.Text
      ' The tooltip was created with New on this form rather than by the designer, so it is
      ' disposed explicitly.
      dlg.ToolTipFileCharacterNotAllowed.Dispose()
      dlg.Dispose()

      Return Ret
   End Function

   Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs)
      Me.DialogResult = System.Windows.Forms.DialogResult.OK
      Me.Close()
   End Sub

   Private Sub ButtonCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
      Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
      Me.Close()
   End Sub

   ''' <summary>
   ''' Assigning NewText below raises this handler again; on that pass nothing is invalid, so no
   ''' tooltip appears and the text is unchanged.
   ''' </summary>
   Private Sub TextBoxFileName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxFileName.TextChanged
      Try
         ' cancel all invalid char
         Dim InitialSelectionStart As Integer = TextBoxFileName.SelectionStart
         Dim NewText As String = String.Empty
         Dim InvalidChar As String = String.Empty
         Dim InvalidCharCount As Integer = 0
         For Each Car As Char In TextBoxFileName.Text
            If Path.GetInvalidFileNameChars.Contains(Car) Then
               ' InvalidChar also serves as the seen-list, so a repeated bad character is listed
               ' and counted once.
               If InvalidChar.IndexOf(Car) < 0 Then
                  InvalidChar += Car & ", "
                  InvalidCharCount += 1
               End If
            Else
               NewText += Car
            End If
         Next

         ' "a?b*" builds "?, *, " and trims to "?, *".
         InvalidChar = InvalidChar.TrimEnd(","c, " "c)

         If InvalidChar.Length > 0 Then
            ToolTipFileCharacterNotAllowed.Show(ResourceManager.GetText("file_system", "char_not_allowed_tip", InvalidChar), TextBoxFileName, New Point(TextBoxFileName.Width \ 2, TextBoxFileName.Height), 2000)
         End If

         If String.IsNullOrEmpty(TextBoxFileName.Text) Then
            ButtonOk.Enabled = False
         Else
            ButtonOk.Enabled = True
         End If

         TextBoxFileName.Text = NewText
         ' Typing "?" into "ab" at caret 1 gives "a?b" and caret 2; the filter leaves "ab" with
         ' the caret at 1.
         TextBoxFileName.Select(InitialSelectionStart - InvalidCharCount, 0)

      Catch ex As Exception
         Trace.WriteLine("DialogExplorerFileName - TextBoxFileName_TextChanged")
      End Try
   End Sub

   Private Sub DialogExplorerFileName_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LocationChanged
      ToolTipFileCharacterNotAllowed.Hide(TextBoxFileName)
   End Sub

   Private Sub TextBoxFileName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxFileName.KeyPress
      ToolTipFileCharacterNotAllowed.Hide(TextBoxFileName)
   End Sub
End Class
