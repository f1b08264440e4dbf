Imports System.ComponentModel

''' <summary>
''' Boite de dialogue de progression
''' </summary>
Public Class DialogConversionProgress

#Region "Accessors"

    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            ' &H200 is the CS_NOCLOSE class style, which disables the title bar close button so
            ' the dialog cannot be closed while a conversion runs.
            cp.ClassStyle = cp.ClassStyle Or &H200
            Return cp
        End Get
    End Property

    ''' <summary>
    ''' Message d'information
    ''' </summary>
    Property Info() As String
        Set(value As String)
            ' Call from the UI thread. This label grows with its text, while the fixed-width
            ' CurrentInfo label cuts long text with an ellipsis.
            LabelInfo.Text = value
        End Set
        Get
            Return LabelInfo.Text
        End Get
    End Property

    ''' <summary>
    ''' Message de l'étape en cours
    ''' </summary>
    Property CurrentInfo() As String
        Set(value As String)
            LabelCurrent.Text = value
        End Set
        Get
            Return LabelCurrent.Text
        End Get
    End Property

    ''' <summary>
    ''' Valeur de progression de la barre de progression
    ''' </summary>
    Property ProgressValue() As Integer
        Set(value As Integer)
            ProgressBar1.Value = value
        End Set
        Get
            Return ProgressBar1.Value
        End Get
    End Property

    ''' <summary>
    ''' Style de la barre de progression
    ''' </summary>
    Property ProgressStyle() As System.Windows.Forms.ProgressBarStyle
        Set(value As System.Windows.Forms.ProgressBarStyle)
            ProgressBar1.Style = value
        End Set
        Get
            Return ProgressBar1.Style
        End Get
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
    ''' Reset la barre de progression au moment de l'affichage
    ''' </summary>
    ''' <param name="sender">Envoyeur de l'événement</param>
    ''' <param name="e">Descripteur de l'événement</param>
    Private Sub DialogProgress_Shown(sender As System.Object, e As System.EventArgs) Handles Me.Shown
        ' Shown comes after any value set before display, so a progress set earlier is lost.
        ProgressBar1.Value = 0
    End Sub

#End Region

End Class
