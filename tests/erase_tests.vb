''' <summary>
''' Tools > Select and Erase and the two Remove All Displayed tools.
''' </summary>
Public Class erase_tests

    ' the screen position of a drawing point
    Private Shared Function scr(ByVal f As Object, ByVal x As Double, ByVal y As Double) As MouseEventArgs
        Dim sx As Double = (x - get_m(f, "view_xx")) / get_m(f, "zoom_rrate") + get_m(f, "m_bit_width") / 2
        Dim sy As Double = (y - get_m(f, "view_yy")) / get_m(f, "zoom_rrate") + get_m(f, "m_bit_height") / 2
        Return New MouseEventArgs(MouseButtons.Left, 1, CInt(sx), CInt(sy), 0)
    End Function

    ' drags the erase window from one drawing point to another as a user does, answering ans
    Private Shared Sub erase_window(ByVal f As Object, ByVal ans As DialogResult, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double)
        Dim pb As Object = get_m(f, "pb_main")
        click(f, "SelectAndEraseToolStripMenuItem_Click")
        run_m(f, "pb_main_MouseDown", pb, scr(f, x1, y1))
        run_m(f, "pb_main_MouseMove", pb, scr(f, x2, y2))
        Assert.Equal(1, answer(ans, Sub() run_m(f, "pb_main_MouseUp", pb, scr(f, x2, y2))))
    End Sub

    <Fact>
    Public Sub select_and_erase()
        Dim f = plan_form()
        ' the window holds the arc and ellipse segments and a point; OLD's segment is hidden
        erase_window(f, DialogResult.No, -500, -4500, 3500, 500)
        Assert.Equal(11, get_m(f, "lipoo_total"))
        erase_window(f, DialogResult.Yes, -500, -4500, 3500, 500)
        Assert.Equal(8, get_m(f, "lipoo_total"))
        Dim ka As Short(,) = get_m(f, "lipoka")
        Assert.Equal(New Short() {10, 10, 11, 30, 50, 50, 20, 23}, Enumerable.Range(0, 8).Select(Function(i) ka(0, i)).ToArray)
        Assert.Equal(New Double() {6000, -1000, 0, 0}, rows_of(f, 30)(0))
        Assert.Equal(4, CType(get_m(f, "nlayers_count"), Integer())(0))
        Assert.Equal(1, get_m(f, "orga_point_counta"))
        end_form(f)
    End Sub

    <Fact>
    Public Sub remove_displayed_points_and_circles()
        Dim f = plan_form()
        CType(get_m(f, "rtf"), CheckedListBox).SetItemChecked(1, False)
        answer(DialogResult.Yes, Sub() click(f, "RemoveAllDisplayedPointEntitiesToolStripMenuItem_Click"))
        Assert.Equal(1, rows_of(f, 30).Count)
        answer(DialogResult.Yes, Sub() click(f, "RemoveAllDisplayedCircleEntitiesToolStripMenuItem_Click"))
        ' what is left on TREES, which is switched off
        Assert.Equal(New Double() {8000, -8000, 500, 0}, rows_of(f, 10).Single)
        Assert.Equal(New Double() {6000, -1000, 0, 0}, rows_of(f, 30).Single)
        Assert.Equal(0, rows_of(f, 11).Count)
        Assert.Equal(8, get_m(f, "lipoo_total"))
        Assert.Equal(New Integer() {4, 3, 1}, CType(get_m(f, "nlayers_count"), Integer()).Take(3).ToArray)
        end_form(f)
    End Sub

End Class
