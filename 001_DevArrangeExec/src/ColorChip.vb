''' <summary>
''' Shows a sample color as this label's background, with the color's name as its text and a
''' contrasting black or white text color. Setting SpecimenColor recomputes the text color,
''' background and text, and the constructor relies on this by assigning it first. Nearness gives
''' the straight-line distance between two colors in RGB space, optionally weighting each channel;
''' the text-color choice uses this against black. Selected grows or shrinks the chip's height.
''' </summary>
Public Class ColorChip
    Inherits System.Windows.Forms.Label

    ''' <summary>
    ''' The black-to-white distance is sqrt(3 × 255²) ≈ 441.67, so the threshold is about 247.3.
    ''' </summary>
    Private ReadOnly BrightnessBorder As Double = Distance3D_P2P(0, 0, 0, 255, 255, 255) * 0.56

    Private _SpecimenColor As System.Drawing.Color
    Public Property SpecimenColor() As System.Drawing.Color
        Get
            Return _SpecimenColor
        End Get
        Set(value As System.Drawing.Color)
            _SpecimenColor = value
            ' The specimen is stored on the line above so Nearness reads the new color. For
            ' example, pure blue (0,0,255) weighted gives (0,0,171), a distance of 171 below
            ' 247.3, so white text is used. Alpha below 127 also forces white.
            ForeColor = If(Nearness(Color.Black, 0.7, 1.1, 0.67) < BrightnessBorder OrElse _SpecimenColor.A < 127, Color.White, Color.Black)
            BackColor = _SpecimenColor
            Me.Text = _SpecimenColor.Name
            ' This runs last so it overrides the contrast choice above.
            If _SpecimenColor.Name = "Transparent" Then ForeColor = Color.Black
        End Set
    End Property
    Private _Selected As Boolean = False
    Public Property Selected() As Boolean
        Get
            Return _Selected
        End Get
        Set(Value As Boolean)
            ' Each change of state doubles or halves the current height, for example 23 becomes 46 and then 23
            ' again.
            If Value = _Selected Then Exit Property
            _Selected = Value
            If _Selected Then
                Me.Height = Me.Height * 2
            Else
                Me.Height = Me.Height \ 2
            End If
        End Set
    End Property

    Public Sub New(InitalColor As System.Drawing.Color)
        Me.SpecimenColor = InitalColor
        Me.Name = InitalColor.Name
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Padding = New System.Windows.Forms.Padding(1)
        Me.Size = New System.Drawing.Size(100, 23)
        Me.Cursor = System.Windows.Forms.Cursors.Hand
        Me.AutoEllipsis = True
    End Sub

    Public Function Nearness(Cardinal As System.Drawing.Color) As Double
        Return Distance3D_P2P(Cardinal.R, Cardinal.G, Cardinal.B, SpecimenColor.R, SpecimenColor.G, SpecimenColor.B)
    End Function
    Public Function Nearness(Cardinal As System.Drawing.Color, RedPower As Single, GreenPower As Single, BluePower As Single) As Double
        ' Both colors are scaled per channel and rounded by CInt before measuring, so the weights
        ' change each channel's share of the distance.
        Return Distance3D_P2P(CInt(Cardinal.R * RedPower), CInt(Cardinal.G * GreenPower), CInt(Cardinal.B * BluePower), CInt(SpecimenColor.R * RedPower), CInt(SpecimenColor.G * GreenPower), CInt(SpecimenColor.B * BluePower))
    End Function
    Private Function Distance3D_P2P(x1 As Integer, y1 As Integer, z1 As Integer, x2 As Integer, y2 As Integer, z2 As Integer) As Double
        ' This returns 0 for identical colors.
        Return Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2 + (z2 - z1) ^ 2)
    End Function
End Class
