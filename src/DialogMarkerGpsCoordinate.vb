Option Compare Text

Imports Gps

Public Class DialogMarkerGpsCoordinate

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        LabelLatitude.Text = ResourceManager.GetText("gps_marker", "latitude")
        LabelLongitude.Text = ResourceManager.GetText("gps_marker", "longitude")
        ButtonOk.Text = ResourceManager.GetText("button", "ok")
        ButtonCancel.Text = ResourceManager.GetText("button", "cancel")
    End Sub

    Public Overloads Shared Function ShowDialog(ByVal owner As IWin32Window, ByVal caption As String, ByRef coordinate As GeoCoordinate) As DialogResult
        Dim dialog As DialogMarkerGpsCoordinate = New DialogMarkerGpsCoordinate()
        dialog.Text = caption
        ' Formatted with the current culture's decimal separator, the same one the TextChanged
        ' filter enforces; 45.5 shows as "45.5000000".
        dialog.TextBoxLatitude.Text = coordinate.Latitude.ToString("0.0000000")
        dialog.TextBoxLongitude.Text = coordinate.Longitude.ToString("0.0000000")
        dialog.TextBoxLatitude.Select()

        Dim Result As DialogResult = dialog.ShowDialog(owner)

        ' The ByRef coordinate is only written back on OK; on Cancel it is left as it was.
        If (Result = Windows.Forms.DialogResult.OK) Then
            Try
                ' Compared with the same seven-decimal text the box was filled with, so an
                ' untouched value is not re-parsed and does not lose digits beyond the seventh
                ' decimal.
                If (Not dialog.TextBoxLatitude.Text.Equals(coordinate.Latitude.ToString("0.0000000"))) Then
                    coordinate.Latitude = Convert.ToDouble(dialog.TextBoxLatitude.Text)
                End If

                If (Not dialog.TextBoxLongitude.Text.Equals(coordinate.Longitude.ToString("0.0000000"))) Then
                    coordinate.Longitude = Convert.ToDouble(dialog.TextBoxLongitude.Text)
                End If
            Catch ex As Exception
            End Try
        End If
        dialog.Dispose()

        Return Result
    End Function

    Private Sub OK_Button_Click(sender As Object, e As EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub TextBoxLatitude_TextChanged(sender As Object, e As EventArgs) Handles TextBoxLatitude.TextChanged, TextBoxLongitude.TextChanged
        Dim TextBox As TextBox
        Dim Text As String
        Dim Caracter As Char
        Dim DecimalCount, SignCount, NumberCount, Position As Integer

        Text = String.Empty
        NumberCount = 0
        DecimalCount = 0
        SignCount = 0

        TextBox = CType(sender, TextBox)
        Position = TextBox.SelectionStart

        ' Changement des séparateurs décimaux possibles (,et .) par celui du système 
        ' en cours pour les traiter ensemble
        TextBox.Text = TextBox.Text.Replace(",", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        TextBox.Text = TextBox.Text.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)

        For Each Caracter In TextBox.Text
            If Char.IsNumber(Caracter) Then
                ' Si c'est un nombre, on l'accepte
                Text &= Caracter
                NumberCount += 1

            ElseIf Caracter = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator Then
                ' Si c'est un séparateur décimal, il faut vérifier
                ' S'il n'y a pas encore de décimal
                ' Et qu'il y a déjà un chiffre avant
                If DecimalCount = 0 And NumberCount > 0 Then
                    Text &= Caracter
                    DecimalCount += 1
                Else
                    ' Every rejected character moves the caret back one place; Math.Max below
                    ' keeps it from going negative.
                    Position -= 1
                End If

            ElseIf Caracter = "-"c Then
                ' Si c'est un signe moins, il doit absolument être en premier caractère 
                ' (on ne retiendra pas les autres)
                If SignCount = 0 And NumberCount = 0 Then
                    Text &= Caracter
                    SignCount += 1
                Else
                    Position -= 1
                End If
            Else
                ' Le reste des caractères n'est pas accepté
                Position -= 1
            End If
        Next

        TextBox.Text = Text
        TextBox.SelectionStart = Math.Max(0, Position)

        ' OK stays disabled while either box is empty or holds no number yet, such as a lone "-".
        If Not Double.TryParse(TextBoxLatitude.Text, Nothing) Or Not Double.TryParse(TextBoxLongitude.Text, Nothing) Then
            ButtonOk.Enabled = False
        Else
            ButtonOk.Enabled = True
        End If
    End Sub
End Class
