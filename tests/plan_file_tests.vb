''' <summary>
''' Files > Open / Save Plan Builder File..., the recent files and Quit.
''' </summary>
Public Class plan_file_tests

    <Fact>
    Public Sub open_plan_file()
        Dim f = plan_form()
        ' Row 0 of lipoka is the kind and row 1 the layer index, in file order: circles 10, the
        ' ellipse circle 11, points 30, inserts 50, then lines L 20, A 22, E 21 and P 23.
        Assert.Equal(11, get_m(f, "lipoo_total"))
        Dim ka As Short(,) = get_m(f, "lipoka")
        Assert.Equal(New Short() {10, 10, 11, 30, 30, 50, 50, 20, 22, 21, 23}, Enumerable.Range(0, 11).Select(Function(i) ka(0, i)).ToArray)
        Assert.Equal(New Short() {0, 1, 0, 0, 1, 1, 0, 0, 0, 0, 2}, Enumerable.Range(0, 11).Select(Function(i) ka(1, i)).ToArray)
        Assert.Equal(New Double() {0, 0, 30000, -40000}, rows_of(f, 20)(0))
        Dim lip As Single(,) = get_m(f, "lipos")
        ' Row 0 of lipos for the L line holds its length: from 0,0 to 30000,-40000 it is the
        ' square root of 30000² + 40000², which is 50000.
        Assert.Equal(50000.0F, lip(0, 7))
        Assert.Equal(1.0F, lip(1, 6))
        Dim rtf As CheckedListBox = get_m(f, "rtf")
        ' Layer names come back upper-cased, and NTrue or NFalse sets each check mark.
        Assert.Equal(New String() {"WALLS", "TREES", "OLD"}, rtf.Items.Cast(Of String).ToArray)
        Assert.Equal(New Boolean() {True, True, False}, Enumerable.Range(0, 3).Select(Function(i) rtf.GetItemChecked(i)).ToArray)
        ' nlayers_count takes each LAYER record's O value, and the CLAYER record names the
        ' tree-centre layer.
        Assert.Equal(New Integer() {7, 3, 1}, CType(get_m(f, "nlayers_count"), Integer()).Take(3).ToArray)
        Assert.Equal(New String() {"TREES"}, CType(get_m(f, "tcent"), ListBox).Items.Cast(Of String).ToArray)
        Assert.Equal(New Double() {0, 30000, -40000, 2500}, New String() {"load_map_x1", "load_map_x2", "load_map_y1", "load_map_y2"}.Select(Function(n) CDbl(get_m(f, n))).ToArray)
        Assert.Equal(CShort(1000), get_m(f, "load_orga_unit"))
        ' a file cut short before ENDSTAK ends the read at its end (on a thread, so a hang fails)
        Dim cut As String = dxf_file(Left(plan, InStr(plan, "|K3|") - 1))
        ' The cut keeps every entity record but drops the layer records and ENDSTAK. Running on a
        ' thread lets Join give up after 20 seconds, so a stuck read is aborted and fails the test
        ' instead of hanging the run.
        Dim t As New Threading.Thread(Sub() run_m(f, "load_pb_file", cut))
        t.Start()
        Dim ended As Boolean = t.Join(20000)
        If Not ended Then t.Abort()
        Assert.True(ended)
        ' All eleven entities come before the cut, so the count is unchanged.
        Assert.Equal(11, get_m(f, "lipoo_total"))
        IO.File.Delete(cut)
        ' a plan with no extent draws nothing, and the next plan opened draws again
        run_m(f, "loada_pb", dxf_file(Replace(plan, "0|0|30000|-40000|2500", "0|0|0|0|0")))
        Assert.Equal(0, totals(f).Sum)
        run_m(f, "loada_pb", dxf_file(plan))
        ' It draws three lines, not four, because OLD is off in the file.
        Assert.Equal(3, totals(f)(0))
        end_form(f)
    End Sub

    <Fact>
    Public Sub save_and_open_again()
        Dim f = new_form()
        import_dxf(f, dxf_import_tests.drawing)
        Dim rtf As CheckedListBox = get_m(f, "rtf")
        rtf.SelectedIndex = 1
        ' Button1 makes the selected layer, index 1, a tree-centre layer, so the saved file must
        ' carry it.
        click(f, "Button1_Click")
        Dim fn As String = IO.Path.GetTempFileName
        Assert.True(run_m(f, "save_pb_file", fn))
        Dim g = new_form()
        run_m(g, "loada_pb", fn)
        Dim n As Integer = get_m(f, "lipoo_total")
        Assert.Equal(n, get_m(g, "lipoo_total"))
        For Each a In New String() {"lipoka", "lipod", "lipos"}
            Dim x As Array = get_m(f, a), y As Array = get_m(g, a)
            ' Each row of the three arrays is compared over the first n columns only, within
            ' 0.001.
            For r As Integer = 0 To x.GetUpperBound(0)
                For i As Integer = 0 To n - 1
                    Assert.InRange(CDbl(y.GetValue(r, i)), CDbl(x.GetValue(r, i)) - 0.001, CDbl(x.GetValue(r, i)) + 0.001)
                Next
            Next
        Next
        Dim rtg As CheckedListBox = get_m(g, "rtf")
        ' the file is read upper-cased, names too
        Assert.Equal(rtf.Items.Cast(Of String).Select(Function(s) UCase(s)), rtg.Items.Cast(Of String))
        Assert.Equal(rtf.CheckedIndices.Cast(Of Integer), rtg.CheckedIndices.Cast(Of Integer))
        Assert.Equal(CType(get_m(f, "nlayers_count"), Integer()).Take(5), CType(get_m(g, "nlayers_count"), Integer()).Take(5))
        Assert.Equal(New String() {"TREES"}, CType(get_m(g, "tcent"), ListBox).Items.Cast(Of String).ToArray)
        end_form(f)
        end_form(g)
    End Sub

    <Fact>
    Public Sub recent_files_list()
        Dim f = new_form()
        ' This clears the list first, so the slots hold only the two files added here.
        click(f, "ToolStripMenuItem5_Click")
        Dim a As String = dxf_file(plan), b As String = IO.Path.GetTempFileName
        ' what the open and save handlers do below their file dialogs
        run_m(f, "add_file_log", a)
        run_m(f, "load_the_file_log")
        run_m(f, "loada_pb", a)
        run_m(f, "save_pb_file", b)
        run_m(f, "add_file_log", b)
        run_m(f, "load_the_file_log")
        Dim slot = Function(o As Object, i As Integer) CType(get_m(o, "mi_slot" & i), ToolStripMenuItem)
        ' The newest file takes slot 1: b was added last, so it is 1 and a is 2, and slot 3 stays
        ' hidden.
        Assert.Equal("1: " & b, slot(f, 1).Text)
        Assert.Equal("2: " & a, slot(f, 2).Text)
        Assert.Equal(New Boolean() {True, True, False}, {slot(f, 1).Available, slot(f, 2).Available, slot(f, 3).Available})
        ' a slot opens its file
        click(f, "ToolStripMenuItem7_Click")
        click(f, "mi_slot2_Click")
        Assert.Equal(a, get_m(f, "pbx_filename"))
        Assert.True(CType(get_m(f, "rtf"), CheckedListBox).GetItemChecked(0))
        ' the list survives a close and a new start
        end_form(f)
        Dim g = new_form()
        ' The new form reads the list back, so it outlived the closed form.
        Assert.Equal("1: " & b, slot(g, 1).Text)
        Assert.True(slot(g, 2).Available)
        click(g, "ToolStripMenuItem5_Click")
        Assert.False(slot(g, 1).Available)
        Assert.Equal("", CType(get_m(g, "file_loga"), String())(0))
        end_form(g)
    End Sub

    <Fact>
    Public Sub quit_with_unsaved_changes()
        Dim f = new_form()
        import_dxf(f, dxf_import_tests.drawing)
        ' a change: a tree-centre layer added
        CType(get_m(f, "rtf"), CheckedListBox).SelectedIndex = 1
        click(f, "Button1_Click")
        Dim prefs As String = get_m(Nothing, "napp_path") & "planbuilder_prefs.txt"
        ' The prefs file is deleted so that its reappearance shows which answer writes it.
        IO.File.Delete(prefs)
        Dim quit = Sub() click(f, "QuitToolStripMenuItem_Click")
        ' One box is shown, and answering No keeps the form open and writes no prefs.
        Assert.Equal(1, answer(DialogResult.No, quit))
        Assert.False(f.IsDisposed)
        Assert.True(f.Visible)
        Assert.False(IO.File.Exists(prefs))
        ' Answering Yes hides the form and writes the prefs file.
        Assert.Equal(1, answer(DialogResult.Yes, quit))
        Assert.False(f.Visible)
        Assert.True(IO.File.Exists(prefs))
        ' Quit has already hidden the form, so only Dispose is left.
        f.Dispose()
    End Sub

End Class
