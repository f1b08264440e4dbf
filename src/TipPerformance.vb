Imports TrackDataAcq

''' <summary>
''' Top-level tooltip window placed in screen coordinates next to the pointer.
''' </summary>
Public Class TipPerformance
    ' Position par défaut du 'tooltip' par rapport à la souris
    Const DEFAULT_POSITION_OFFSET As Integer = 16
    ''' <summary>
    ''' Starts below right of the pointer, so the tooltip never sits under it. The offset persists
    ''' between moves, so a flipped side holds until the opposite edge is reached.
    ''' </summary>
    Dim PositionOffset As New Point(DEFAULT_POSITION_OFFSET, DEFAULT_POSITION_OFFSET)
    Dim LabelAngle As New Label With {.AutoSize = True, .Font = New Font("Microsoft Sans Serif", 9.0!), .ForeColor = Color.White}

    Private Declare Function CreateRoundRectRgn Lib "gdi32" (ByVal Left As Integer, ByVal Top As Integer, ByVal Right As Integer, ByVal Bottom As Integer, ByVal WidthEllipse As Integer, ByVal HeightEllipse As Integer) As IntPtr
    Private Declare Function SetWindowRgn Lib "user32" (ByVal hWnd As IntPtr, ByVal hRgn As IntPtr, ByVal bRedraw As Boolean) As Long
    Private Declare Function GetDesktopWindow Lib "user32" () As IntPtr

    Public Overloads Sub Show()
        ' Show runs on every mouse move; the early exit applies the rounded region and raises the
        ' window only when going from hidden to visible.
        If Visible Then Exit Sub

        ' Disabled while shown: under Mono a form being shown takes the focus, and the map hides
        ' the tooltip when it loses the focus.
        Enabled = False
        MyBase.Show()
        Enabled = True

        ' Rendr les angles arrondis
        SetWindowRgn(Handle, CreateRoundRectRgn(0, 0, Width + 1, Height + 1, 3, 3), True)

        BringToFront()

    End Sub

    Public Overloads Sub Hide()
        If Not Visible Then Exit Sub

        MyBase.Hide()

    End Sub

    Public Overloads Property Location() As Point
        Get
            Return MyBase.Location

        End Get
        Set(ByVal value As Point)
            Dim proposedLocation As Point = New Point(value.X + PositionOffset.X, _
                                            value.Y + PositionOffset.Y)

            ' Vérifier que le tooltip ne dépasse pas les limites de l'écran
            If proposedLocation.X < Screen.FromControl(Me).Bounds.Left Then
                PositionOffset.X = DEFAULT_POSITION_OFFSET
            ElseIf proposedLocation.X + Width > Screen.FromControl(Me).Bounds.Right Then
                ' Moves the tooltip to the left of the pointer: with screen right 1920, width 154
                ' and pointer X 1800, the offset becomes -170 and X becomes 1630.
                PositionOffset.X = -DEFAULT_POSITION_OFFSET - Width

            End If

            If proposedLocation.Y < Screen.FromControl(Me).Bounds.Top Then
                PositionOffset.Y = DEFAULT_POSITION_OFFSET
            ElseIf proposedLocation.Y + Height > Screen.FromControl(Me).Bounds.Bottom Then
                PositionOffset.Y = -DEFAULT_POSITION_OFFSET - Height

            End If

            ' Recomputed with the offset that may have just flipped.
            Dim newLocation As Point = New Point(value.X + PositionOffset.X, _
                                            value.Y + PositionOffset.Y)

            ' Re-positionner le control suivant la position de la souris
            MyBase.Location = newLocation

        End Set

    End Property

    Public WriteOnly Property CurrentTime() As TimeSpan
        Set(ByVal value As TimeSpan)
            ' Shows minutes, seconds and hundredths only, so hours drop out: 1 h 02 min 05 s shows
            ' as 02:05.00. Date rejects negative ticks.
            LabelCurrentTime.Text = ResourceManager.GetText("box_performance", "current_time", New Object() {New Date(value.Ticks).ToString("mm:ss.ff")})

        End Set

    End Property

    Public WriteOnly Property Speed() As Double
        Set(ByVal value As Double)
            ' Rounded to a whole number: 87.6 shows as 88km/h.
            LabelSpeed.Text = ResourceManager.GetText("box_performance", "speed", New Object() {value.ToString("0km/h")})

        End Set

    End Property

    Public WriteOnly Property Accel() As Double
        Set(ByVal value As Double)
            ' Negative values are braking, shown as a positive magnitude under the brake text:
            ' -0.84 shows 0.8g. Zero counts as throttle.
            If value < 0 Then
                LabelAccel.Text = ResourceManager.GetText("box_performance", "brake", New Object() {(-value).ToString("0.0g")})
            Else
                LabelAccel.Text = ResourceManager.GetText("box_performance", "throttle", New Object() {value.ToString("0.0g")})

            End If

        End Set

    End Property

    Public WriteOnly Property Angle() As Double
        Set(ByVal value As Double)
            ' Single.MaxValue means no angle. It widens exactly to Double, so only that exact
            ' value removes the line.
            If value <> Single.MaxValue Then
                If value < 0 Then
                    LabelAngle.Text = ResourceManager.GetText("box_performance", "angle_to_the_left", New Object() {(-value).ToString("0°")})
                ElseIf value > 0 Then
                    LabelAngle.Text = ResourceManager.GetText("box_performance", "angle_to_the_right", New Object() {value.ToString("0°")})
                Else
                    LabelAngle.Text = ResourceManager.GetText("box_performance", "angle", New Object() {value.ToString("0°")})

                End If

                ' The Contains checks apply the 18-pixel height change only once per add or
                ' remove. The label goes at the old bottom edge.
                If Not Controls.Contains(LabelAngle) Then
                    LabelAngle.Location = New Point(4, Me.Size.Height - 4)
                    Me.Size = New Size(Me.Size.Width, Me.Size.Height + 18)
                    Controls.Add(LabelAngle)

                End If


            Else
                ' Supprimer le label
                If Controls.Contains(LabelAngle) Then
                    Me.Size = New Size(Me.Size.Width, Me.Size.Height - 18)
                    Controls.Remove(LabelAngle)
                End If

            End If

        End Set

    End Property


    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            ' WS_CHILD and WS_CLIPSIBLINGS replace the whole style, dropping the caption and
            ' border. Without a desktop window handle (under Mono), a child of no window is never
            ' shown: the tooltip is a popup there.
            cp.Style = If(GetDesktopWindow() = IntPtr.Zero, &H80000000, &H40000000) Or &H4000000
            ' Keeps only WS_EX_LAYERED, which Opacity needs.
            cp.ExStyle = cp.ExStyle And &H80000
            ' Parented to the desktop window so that Location is in screen coordinates.
            cp.Parent = GetDesktopWindow()
            Return cp

        End Get

    End Property

End Class
