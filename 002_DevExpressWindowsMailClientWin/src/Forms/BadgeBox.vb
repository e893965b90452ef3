Imports System.Drawing.Drawing2D

Namespace Forms
    ''' <summary>안읽은 수를 보여 주는 둥근 빨간 배지. Count 가 0 이면 숨는다(99 넘으면 "99+").</summary>
    Public Class BadgeBox
        Inherits Control

        Private _count As Integer

        Public Sub New()
            ' UserPaint with double buffering lets OnPaint draw the whole badge itself without
            ' flicker.
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint, True)
            Font = New Font("맑은 고딕", 8.0F, FontStyle.Bold)
            ForeColor = Color.White
        End Sub

        Public Property Count As Integer
            Get
                Return _count
            End Get
            Set(value As Integer)
                ' Negative values are clamped to 0. Visibility follows the count, and Invalidate
                ' repaints the new number.
                _count = Math.Max(0, value)
                Visible = _count > 0
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            ' Nothing is drawn at zero, which matches the control being hidden.
            If _count <= 0 Then Return
            Dim g = e.Graphics
            g.SmoothingMode = SmoothingMode.AntiAlias
            Using br As New SolidBrush(Color.FromArgb(232, 65, 66))
                ' Subtracting 1 keeps the ellipse inside the bounds. The badge is only a circle
                ' when the control is square.
                g.FillEllipse(br, 0, 0, Width - 1, Height - 1)
            End Using
            ' Example: 150 shows "99+" and 7 shows "7". The text is centred in ClientRectangle.
            Dim txt = If(_count > 99, "99+", CStr(_count))
            TextRenderer.DrawText(g, txt, Font, ClientRectangle, ForeColor,
                                  TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.NoPadding)
        End Sub
    End Class
End Namespace
