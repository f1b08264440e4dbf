' Shows a time held in milliseconds as a localized "mm:ss.ff" label, or as a dashed placeholder
' with the label disabled when the time is out of range. Setting Value stores it, chooses the
' placeholder or the formatted text, and toggles Enabled. The constructor sets 0, so a new label
' starts in the placeholder state. Text, Size and AutoSize are hidden from the designer.
Imports System.ComponentModel

Public Class LabelIdealTime
    Inherits Label

    Const MIN_VALUE As Double = 1000
    ''' <summary>
    ''' 3,599,999 ms, that is 59:59.999, the largest time the "mm" field can show without an hour
    ''' part.
    ''' </summary>
    Const MAX_VALUE As Double = 59 * 60 * 1000 + 59 * 1000 + 999

    Dim _value As UInt32 = 0

    Public Sub New()
        MyBase.New()
        InitializeComponent()

        Value = 0

    End Sub

    Public Property Value() As UInt32
        Get
            Return _value

        End Get
        Set(ByVal value As UInt32)

            ' At design time the value is not stored, so the designer keeps the text from
            ' InitializeComponent.
            If LicenseManager.UsageMode = LicenseUsageMode.Designtime Or Me.DesignMode Then Exit Property

            _value = value

            If value < MIN_VALUE Or value > MAX_VALUE Then
                Me.Text = ResourceManager.GetText("label_ideal_time", "ideal_time", New Object() {"--:--.--"})
                Me.Enabled = False

            Else
                ' The milliseconds become Date ticks only to reuse date formatting, and "ff"
                ' truncates, so 83,456 ms shows as 01:23.45.
                Me.Text = ResourceManager.GetText("label_ideal_time", "ideal_time", New Object() {New Date(TimeSpan.FromMilliseconds(value).Ticks).ToString("mm:ss.ff")})
                Me.Enabled = True

            End If

        End Set

    End Property

#Region " Non browsable properties "
    ' Nous rendons ces propriétés non browsable, non pas parce qu'elles sont inutiles, mais parce qu'elles ne sont
    ' pas les valeurs principales du controles. Il sera affiché instantanément (après AutoSize à False) et changera 
    ' avec la valeur. seul les polices restent modifiables.

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Text() As String
        Get
            Return MyBase.Text

        End Get
        Set(ByVal value As String)
            MyBase.Text = value

        End Set

    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Size() As Size
        Get
            Return MyBase.Size

        End Get
        Set(ByVal value As Size)
            MyBase.Size = value

        End Set

    End Property


    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property AutoSize() As Boolean
        Get
            Return MyBase.AutoSize

        End Get
        Set(ByVal value As Boolean)
            MyBase.AutoSize = value

        End Set

    End Property

#End Region

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'LabelIdealTime
        '
        Me.AutoSize = True
        Me.Size = New Size(115, 13)
        Me.Text = "Temps idéal : --:--.--"
        Me.ResumeLayout(False)

    End Sub

End Class
