''' <summary>
''' The navigation panel, the mouse buttons and the mouse wheel: the view centre and zoom they leave.
''' </summary>
Public Class navigation_tests

    <Fact>
    Public Sub navigate()
        Dim f = plan_form()
        Dim pb As PictureBox = get_m(f, "pb_main")
        Dim zoom = Function() CDbl(get_m(f, "pzoom_rate"))
        Dim cx = Function() CDbl(get_m(f, "pview_x"))
        Dim cy = Function() CDbl(get_m(f, "pview_y"))
        Dim near = Sub(e As Double, a As Double) Assert.InRange(a, e - Math.Abs(e) * 0.0001 - 0.01, e + Math.Abs(e) * 0.0001 + 0.01)
        Dim mouse = Sub(n As String, b As MouseButtons, x As Integer, y As Integer, d As Integer) run_m(f, n, pb, New MouseEventArgs(b, 1, x, y, d))
        ' Zoom All fits the extents 0 to 30000 by -40000 to 2500
        Dim z0 As Double = Math.Max(30000 / pb.Width, 42500 / pb.Height)
        near(z0, zoom())
        near(15000, cx())
        near(-18750, cy())
        click(f, "Button3_Click")
        near(z0 / 1.4, zoom())
        click(f, "Button2_Click")
        near(z0, zoom())
        ' the arrows move by a quarter of the view's width
        Dim st As Double = get_m(f, "scroll_rate")
        near(pb.Width / 4 * z0, st)
        click(f, "Button4_Click")
        near(15000 + st, cx())
        click(f, "Button5_Click")
        near(15000, cx())
        click(f, "Button7_Click")
        near(-18750 + st, cy())
        click(f, "Button6_Click")
        near(-18750, cy())
        ' wheel and right button
        mouse("pb_main_MouseWheel", MouseButtons.None, 0, 0, 120)
        near(z0 / 1.4, zoom())
        mouse("pb_main_MouseWheel", MouseButtons.None, 0, 0, -120)
        near(z0, zoom())
        mouse("pb_main_MouseDown", MouseButtons.Right, 10, 10, 0)
        near(z0 * 1.4, zoom())
        click(f, "Button10_Click")
        near(z0, zoom())
        ' a middle-button drag moves the view with the cursor
        mouse("pb_main_MouseDown", MouseButtons.Middle, 100, 100, 0)
        mouse("pb_main_MouseMove", MouseButtons.Middle, 110, 120, 0)
        near(15000 - 10 * z0, cx())
        near(-18750 - 20 * z0, cy())
        mouse("pb_main_MouseUp", MouseButtons.Middle, 110, 120, 0)
        near(15000 - 10 * z0, cx())
        click(f, "Button10_Click")
        ' Pick Centre: the picked point becomes the centre, zoomed in
        Dim w2 As Integer = CInt(get_m(f, "m_bit_width")) / 2, h2 As Integer = CInt(get_m(f, "m_bit_height")) / 2
        click(f, "Button9_Click")
        mouse("pb_main_MouseDown", MouseButtons.Left, w2 + 100, h2 - 50, 0)
        near(15000 + 100 * z0, cx())
        near(-18750 - 50 * z0, cy())
        near(z0 / 1.4, zoom())
        ' Zoom Window: a window 200 by 100 pixels
        click(f, "Button10_Click")
        click(f, "Button8_Click")
        mouse("pb_main_MouseDown", MouseButtons.Left, w2 - 100, h2, 0)
        mouse("pb_main_MouseMove", MouseButtons.Left, w2 + 100, h2 + 100, 0)
        mouse("pb_main_MouseUp", MouseButtons.Left, w2 + 100, h2 + 100, 0)
        near(15000, cx())
        near(-18750 + 50 * z0, cy())
        near(Math.Max(200 * z0 / pb.Width, 100 * z0 / pb.Height), zoom())
        end_form(f)
    End Sub

End Class
