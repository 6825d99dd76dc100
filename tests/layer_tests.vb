''' <summary>
''' The Settings menu's layer switches, the layer list, the tree-centre layers and the Display menu.
''' </summary>
Public Class layer_tests

    <Fact>
    Public Sub switch_all_layers()
        Dim f = plan_form()
        Dim rtf As CheckedListBox = get_m(f, "rtf")
        ' The marks are the check states of WALLS, TREES and OLD in list order, and stata reads
        ' the same three from nlayers_stata, which each menu switch must keep equal to the marks.
        Dim marks = Function() Enumerable.Range(0, 3).Select(Function(i) rtf.GetItemChecked(i)).ToArray
        Dim stata = Function() CType(get_m(f, "nlayers_stata"), Boolean()).Take(3).ToArray
        click(f, "ToolStripMenuItem7_Click")
        Assert.Equal(New Boolean() {False, False, False}, marks())
        Assert.Equal(marks(), stata())
        ' With every layer off nothing is drawn, tree centres included, so all seven totals are
        ' zero.
        Assert.Equal(0, totals(f).Sum)
        click(f, "ToolStripMenuItem6_Click")
        Assert.Equal(New Boolean() {True, True, True}, marks())
        Assert.Equal(marks(), stata())
        ' All on draws four lines: L, A and E on WALLS, plus the polyline segment on OLD.
        Assert.Equal(4, totals(f)(0))
        rtf.SetItemChecked(1, False)
        ' This switch inverts each mark: TREES was unchecked from all on, so True, False, True
        ' becomes False, True, False.
        click(f, "ToolStripMenuItem8_Click")
        Assert.Equal(New Boolean() {False, True, False}, marks())
        Assert.Equal(marks(), stata())
        ' only TREES is drawn: its circle, point and insert are tree centres
        Assert.Equal(New Integer() {0, 0, 0, 0, 1, 1, 1}, totals(f))
        end_form(f)
    End Sub

    <Fact>
    Public Sub select_a_layer()
        Dim f = plan_form()
        Dim rtf As CheckedListBox = get_m(f, "rtf")
        ' OLD starts off, so no red appears until it is checked and selected.
        Assert.Equal(0, pixels(f, Color.Red))
        rtf.SetItemChecked(2, True)
        rtf.SelectedIndex = 2
        Assert.True(CType(get_m(f, "nlayers_stata"), Boolean())(2))
        ' The label shows the selected layer's name and its entity count, and OLD holds only the
        ' polyline segment.
        Assert.Equal("OLD" & vbCrLf & "Entities: 1", CType(get_m(f, "llab"), Label).Text)
        Assert.True(pixels(f, Color.Red) > 5)
        end_form(f)
    End Sub

    <Fact>
    Public Sub add_and_delete_centre_layer()
        Dim f = plan_form()
        Dim rtf As CheckedListBox = get_m(f, "rtf")
        Dim tcent As ListBox = get_m(f, "tcent")
        tcent.Items.Clear()
        run_m(f, "dsp_scrna", CShort(0), "")
        ' With no tree-centre layer, the circle, point and insert on TREES count as plain ones,
        ' giving three circles, two points and two inserts. The three lines are all on WALLS
        ' because OLD is off.
        Assert.Equal(New Integer() {3, 3, 2, 2, 0, 0, 0}, totals(f))
        rtf.SelectedIndex = 1
        click(f, "Button1_Click")
        ' Adding the same layer twice still leaves one entry.
        click(f, "Button1_Click")
        Assert.Equal(New String() {"TREES"}, tcent.Items.Cast(Of String).ToArray)
        Assert.Equal(New Integer() {3, 2, 1, 1, 1, 1, 1}, totals(f))
        tcent.SelectedIndex = 0
        click(f, "Button12_Click")
        Assert.Equal(0, tcent.Items.Count)
        Assert.Equal(New Integer() {3, 3, 2, 2, 0, 0, 0}, totals(f))
        end_form(f)
    End Sub

    <Fact>
    Public Sub display_options()
        Dim f = plan_form()
        Dim item = Function(n As String) CType(get_m(f, n), ToolStripMenuItem)
        Dim blue As Integer = pixels(f, Color.Blue)
        item("sbcm").PerformClick()
        Assert.True(item("sbcm").Checked)
        Assert.True(pixels(f, Color.Blue) > blue)
        Dim marks As Integer = pixels(f, Color.DarkViolet)
        Assert.True(marks > 0)
        item("hcm").PerformClick()
        Assert.Equal(0, pixels(f, Color.DarkViolet))
        ' Hiding the marks also drops the tree-centre inserts from the totals.
        Assert.Equal(0, totals(f)(6))
        item("hcm").PerformClick()
        ' only the selected layer: TREES
        CType(get_m(f, "rtf"), CheckedListBox).SelectedIndex = 1
        item("odsl").PerformClick()
        Assert.Equal(New Integer() {0, 0, 0, 0, 1, 1, 1}, totals(f))
        item("odsl").PerformClick()
        Assert.Equal(0, pixels(f, Color.LightSalmon))
        item("hlent").PerformClick()
        Assert.True(pixels(f, Color.LightSalmon) > 100)
        end_form(f)
    End Sub

End Class
