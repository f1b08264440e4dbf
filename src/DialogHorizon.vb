''' <summary>
''' Boite de dialogue pour tracer l'horizon en incrustation
''' </summary>
Public Class DialogHorizon

#Region "Members"

    ''' <summary>
    ''' Angle de l'horizon à traiter
    ''' </summary>
    Private mAngle As Double

#End Region

#Region "Accessors"

    ''' <summary>
    ''' Angle de l'horizon à afficher
    ''' </summary>
    <System.ComponentModel.DefaultValue(GetType(Double), "0"), System.ComponentModel.Description("Angle de l'horizon")> _
    WriteOnly Property Angle() As Double
        Set(ByVal value As Double)
            ' Kept in radians for Math.Cos and Math.Sin; 90 gives about 1.571.
            mAngle = value / 180 * Math.PI
            Refresh()
        End Set
    End Property

#End Region

#Region "Constructor/Destructor"

    ''' <summary>
    ''' Ecteur de la boite de dialogue
    ''' </summary>
    Sub New()

        ' cet appel est requis par le concepteur.
        InitializeComponent()

    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Dessine l'horizon sur la boite de dialogue
    ''' </summary>
    ''' <param name="sender">Envoyeur de l'événement</param>
    ''' <param name="e">Descripteur de l'événement</param>
    Private Sub DialogHorizon_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim p1, p2 As PointF
        ' Each end lies one form width from the centre, so the line always spans the window; Y
        ' also scales by width to keep the angle true.
        p2.X = CSng(Me.Width * 0.5 + Math.Cos(mAngle) * Me.Width)
        If Not MirrorCheckBox.Checked Then
            ' Screen Y grows downward, so this raises the right end; mirroring swaps signs. At 30°
            ' on a 400x300 form, p2.Y is 150 - 200 = -50.
            p2.Y = CSng(Me.Height * 0.5 - Math.Sin(mAngle) * Me.Width)
        Else
            p2.Y = CSng(Me.Height * 0.5 + Math.Sin(mAngle) * Me.Width)
        End If
        p1.X = CSng(Me.Width * 0.5 - Math.Cos(mAngle) * Me.Width)
        If Not MirrorCheckBox.Checked Then
            p1.Y = CSng(Me.Height * 0.5 + Math.Sin(mAngle) * Me.Width)
        Else
            p1.Y = CSng(Me.Height * 0.5 - Math.Sin(mAngle) * Me.Width)
        End If

        ' TransparencyKey is the Control colour, so only this line and the darker panel show.
        Using pen As New Pen(Color.FromArgb(255, Color.Blue), 4)
            e.Graphics.DrawLine(pen, p2, p1)
        End Using
    End Sub

    ''' <summary>
    ''' Rafraichi lorsque la taille change
    ''' </summary>
    ''' <param name="sender">Envoyeur de l'événement</param>
    ''' <param name="e">Descripteur de l'événement</param>
    Private Sub HorizonDialog_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        Refresh()
    End Sub

    ''' <summary>
    ''' Fermeture de la boite de dialogue
    ''' </summary>
    ''' <param name="sender">Envoyeur de l'événement</param>
    ''' <param name="e">Descripteur de l'événement</param>
    Private Sub DialogHorizon_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            DialogResult = System.Windows.Forms.DialogResult.Cancel
            Close()
        End If
    End Sub

#End Region

End Class
