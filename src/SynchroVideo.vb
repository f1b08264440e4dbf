''' <summary>
''' La synchronisation video with 3DMS
''' </summary>
Public Class SynchroVideo

    ''' <summary>
    ''' creation du control
    ''' </summary>
    Public Sub New()

        ' Cet appel est requis par le concepteur de composants.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Label1.Text = ResourceManager.GetText("label_synchronization_video", "synchronization_video")
        ToolTip1.SetToolTip(Me.NumericUpDownSign1, ResourceManager.GetText("label_synchronization_video", "synchronization_video_tip"))
    End Sub

    ''' <summary>
    ''' Valeur de la consigne du control
    ''' </summary>
    ''' <value>double</value>
    ''' <returns>double</returns>
    Property value() As Double
        Get
            ' The Decimal is widened to Double, so 0.1 returns as the nearest binary value.
            Return NumericUpDownSign1.Value
        End Get
        Set(ByVal value As Double)
            ' The designer limits the control to -9999.99..9999.99; this setter does no clamping
            ' of its own.
            NumericUpDownSign1.Value = value
        End Set
    End Property

End Class
