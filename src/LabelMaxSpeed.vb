' Shows a maximum speed in km/h as a localized label, or as a dash placeholder with the label
' disabled when the value falls outside 1 to 399. The Value setter stores the number and rewrites
' Text, whose setter is private, so callers go through Value. The constructor's 0 starts the label
' in the placeholder state.
Imports System.ComponentModel

Public Class LabelMaxSpeed
    Inherits Label

    Const MIN_VALUE As Double = 1
    Const MAX_VALUE As Double = 399

    Dim _value As Double = 0


    Public Sub New()
        MyBase.New()
        InitializeComponent()

        Value = 0

    End Sub

    Public Property Value() As Double
        Get
            Return _value

        End Get
        Set(ByVal value As Double)

            ' In design mode nothing is stored or rendered, and the InitializeComponent text
            ' stays.
            If LicenseManager.UsageMode = LicenseUsageMode.Designtime Or Me.DesignMode Then Exit Property

            _value = value

            ' Values under 1, such as 0 or 0.6, give the placeholder even though 0.6 would round
            ' to 1.
            If value < MIN_VALUE Or value > MAX_VALUE Then
                Me.Text = ResourceManager.GetText("label_max_speed", "max_speed", New Object() {"- km/h"})
                Me.Enabled = False

            Else
                ' "0 km/h" rounds to whole units, so 123.6 shows as "124 km/h".
                Me.Text = ResourceManager.GetText("label_max_speed", "max_speed", New Object() {value.ToString("0 km/h")})
                Me.Enabled = True
            End If

        End Set

    End Property

#Region " Non browsable Properties "
    ' Nous rendons ces propriétés non browsable, non pas parce qu'elles sont inutiles, mais parce qu'elles ne sont
    ' pas les valeurs principales du controles. Il sera affiché instantanément (après AutoSize à False) et changera 
    ' avec la valeur. seul les polices restent modifiables.

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Text() As String
        Get
            Return MyBase.Text

        End Get
        Private Set(ByVal value As String)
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
        'LabelMaxSpeed
        '
        Me.AutoSize = True
        Me.Size = New Size(118, 13)
        Me.Text = "Vitesse max : - km/h"
        Me.ResumeLayout(False)

    End Sub


End Class
