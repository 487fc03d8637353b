Imports System.Reflection

''' <summary>
''' 画面の画像を取る（画像出力・印刷・コピー）。Mono 6.8 の Control.DrawToBitmap はそのコントロール自身しか描かず、
''' 子コントロールを描かない（フォームなら背景色一色になる）。Mono では Mono の DrawToBitmap と同じ順に
''' コントロールを描き、見えている子を奥から順に、その位置へ描き重ねる（枠線も）。画面に隠れていても、
''' 画面からはみ出していても描ける。.NET ではコントロールの DrawToBitmap のまま。
''' </summary>
Friend Class MonoCapture

    ''' <summary>
    ''' Mono is detected once, by whether the Mono.Runtime type exists.
    ''' </summary>
    Private Shared ReadOnly OnMono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing
    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
    ''' <summary>
    ''' These are non-public instance methods on Control that take PaintEventArgs. Names that are
    ''' not found are dropped, and the rest run in this order, background first.
    ''' </summary>
    Private Shared ReadOnly Paints As MethodInfo() =
        (From n In {"OnPaintBackground", "OnPaintBackgroundInternal", "OnPaintInternal", "OnPaint"}
         Select GetType(Control).GetMethod(n, Flags, Nothing, {GetType(PaintEventArgs)}, Nothing)).Where(Function(m) m IsNot Nothing).ToArray()

    ''' <summary>c の姿（子コントロールも）を bmp の rect に描く</summary>
    Friend Shared Sub DrawToBitmap(ByVal c As Control, ByVal bmp As Bitmap, ByVal rect As Rectangle)
        If Not OnMono Then
            c.DrawToBitmap(bmp, rect)
            Exit Sub
        End If
        Using g As Graphics = Graphics.FromImage(bmp)
            ' The clip and translation put the control's (0, 0) at rect's corner and keep the
            ' drawing inside rect.
            g.SetClip(rect)
            g.TranslateTransform(rect.X, rect.Y)
            DrawTree(c, g)
        End Using
    End Sub

    'コントロールを (0, 0) に描き、子をその位置に描く
    Private Shared Sub DrawTree(ByVal c As Control, ByVal g As Graphics)
        Dim wState = g.Save()
        ' Clipping to the control's own size cuts off any child that overflows it.
        g.IntersectClip(New Rectangle(Point.Empty, c.Size))
        'クライアント領域の位置（枠線の幅）。フォームは画面と同じく左上から
        Dim wOrigin As Point = Point.Empty
        If Not TypeOf c Is Form AndAlso c.IsHandleCreated AndAlso c.Parent IsNot Nothing Then
            ' The border width is the client area's screen position minus the control's screen
            ' position. For example, a control at (200, 100) with its client area at (202, 102)
            ' gives (2, 2) and a sunken 3D border. Forms, and controls with no handle or no
            ' parent, use (0, 0).
            wOrigin = c.PointToScreen(Point.Empty) - CType(c.Parent.PointToScreen(c.Location), Size)
        End If
        ' A one-pixel offset is drawn as a single black line.
        If wOrigin.X = 1 Then ControlPaint.DrawBorder(g, New Rectangle(Point.Empty, c.Size), Color.Black, ButtonBorderStyle.Solid)
        If wOrigin.X >= 2 Then ControlPaint.DrawBorder3D(g, New Rectangle(Point.Empty, c.Size), Border3DStyle.Sunken)
        g.TranslateTransform(wOrigin.X, wOrigin.Y)
        g.IntersectClip(New Rectangle(Point.Empty, c.ClientSize))
        Dim e As New PaintEventArgs(g, New Rectangle(Point.Empty, c.ClientSize))
        For Each wPaint In Paints
            wPaint.Invoke(c, {e})
        Next
        '子は奥（後ろの番号）から手前へ
        For i As Integer = c.Controls.Count - 1 To 0 Step -1
            Dim wChild As Control = c.Controls(i)
            ' Hidden and zero-size children are skipped.
            If wChild.Visible AndAlso wChild.Width > 0 AndAlso wChild.Height > 0 Then
                ' Save and Restore around each child keep its transform and clip from reaching its
                ' siblings.
                Dim wChildState = g.Save()
                g.TranslateTransform(wChild.Left, wChild.Top)
                DrawTree(wChild, g)
                g.Restore(wChildState)
            End If
        Next
        g.Restore(wState)
    End Sub
End Class
