' Shows the completed percentage as text centred over a standard progress bar. The value setter
' clamps input into range, and after each paint message the text is drawn on top, with
' DecimalPlaces setting its precision.
Option Compare Text

Imports System.ComponentModel
Imports System.Math
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Windows.Forms.ComboBox

Public Class ProgressBarText
    Inherits ProgressBar

    Private _decimalPlaces As Integer = 0 'Decimal place

    Sub New()

    End Sub

    ''' <summary>
    ''' Gets or sets the value.
    ''' </summary>
    <Category("Behavior"), Description("Valeur actuelle."), DefaultValue(GetType(Integer), "0")>
    Public Shadows Property Value() As Integer
        Get
            Return MyBase.Value
        End Get

        Set(ByVal value As Integer)
            ' Clamping keeps the base setter from rejecting out-of-range input: with Minimum 0 and
            ' Maximum 100, 150 becomes 100 and -5 becomes 0.
            MyBase.Value = Min(Max(value, Minimum), Maximum)
        End Set
    End Property



    <Description("Indique le nombre de décimales à afficher."), DefaultValue(GetType(Integer), "0"), Category("Appearance")>
    Public Property DecimalPlaces() As Integer
        Get
            Return _decimalPlaces
        End Get
        Set(ByVal value As Integer)
            _decimalPlaces = value
        End Set
    End Property

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' The native bar paints first, so the text drawn below lands over it.
        MyBase.WndProc(m)


        ' &HF is WM_PAINT; marquee bars have no percentage to show.
        If m.Msg = &HF AndAlso Me.Style <> ProgressBarStyle.Marquee Then 'Drawing of the ProgressBar

            Using g As Graphics = Me.CreateGraphics()

                ' With Minimum 20, Maximum 70 and Value 45, this gives 25 / 50 * 100 = 50.
                Dim percent As Single = ((Me.Value - Me.Minimum) / (Me.Maximum - Me.Minimum)) * 100
                Dim percentText As String = percent.ToString("N" & DecimalPlaces.ToString()) & "%"

                Using brush As New SolidBrush(Me.ForeColor)
                    g.DrawString(percentText, MyBase.Font, brush, New PointF(Me.Width / 2.0F - g.MeasureString(percentText, Me.Font).Width / 2.0F, Me.Height / 2.0F - g.MeasureString(percentText, Me.Font).Height / 2.0F))
                End Using

            End Using

        End If

    End Sub

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim lParams As CreateParams = MyBase.CreateParams

            ' &H2000000 is WS_EX_COMPOSITED, which double-buffers the window's painting.
            lParams.ExStyle = lParams.ExStyle Or &H2000000

            Return lParams

        End Get
    End Property


End Class
