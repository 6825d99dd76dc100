''' <summary>
''' The rules the import rests on: units, limits, the entity order, compaction and the range checks.
''' </summary>
Public Class rules_tests

    Private Shared Function lines(ByVal n As Integer, ByVal far As Integer) As String
        Dim s As String = "0|SECTION|2|ENTITIES|"
        For i As Integer = 1 To n
            s = s & "0|LINE|8|A|10|0|20|" & i & "|11|10|21|" & i & "|"
        Next
        For i As Integer = 1 To far
            s = s & "0|LINE|8|A|10|0|20|0|11|1E+20|21|0|"
        Next
        Return s & "0|ENDSEC|0|EOF"
    End Function

    <Fact>
    Public Sub units_and_limits()
        Dim f = plan_form()
        ' back to drawing units, then as the import works them out
        run_m(f, "reset_unitz")
        Assert.Equal(New Double() {0, 0, 30, -40}, rows_of(f, 20)(0))
        Assert.Equal(New Double() {8, -8, 0.5, 0}, rows_of(f, 10)(1))
        run_m(f, "set_limits")
        ' the circle at 1,2 with radius 0.5 reaches 2.5; the inserts do not count
        Assert.Equal(New Double() {0, 30, -40, 2.5}, New String() {"load_map_x1", "load_map_x2", "load_map_y1", "load_map_y2"}.Select(Function(n) CDbl(get_m(f, n))).ToArray)
        run_m(f, "set_units")
        Assert.Equal(CShort(1000), get_m(f, "load_orga_unit"))
        Assert.Equal(New Double() {0, 0, 30000, -40000}, rows_of(f, 20)(0))
        Assert.Equal(New Double() {5000, -6000, 1, 1}, rows_of(f, 50)(0))
        Assert.Equal(50000.0F, CType(get_m(f, "lipos"), Single(,))(0, 7))
        Assert.Equal(30000.0, get_m(f, "load_map_x2"))
        ' a drawing 10000 units or more across keeps its units
        Dim g = new_form()
        import_dxf(g, "0|SECTION|2|ENTITIES|0|POINT|8|A|10|4|20|0|0|POINT|8|A|10|12004|20|0|0|ENDSEC|0|EOF")
        Assert.Equal(CShort(1), get_m(g, "load_orga_unit"))
        ' a zero height is widened by 10 each side
        Assert.Equal(New Double() {4, 12004, -10, 10}, New String() {"load_map_x1", "load_map_x2", "load_map_y1", "load_map_y2"}.Select(Function(n) CDbl(get_m(g, n))).ToArray)
        end_form(f)
        end_form(g)
    End Sub

    <Fact>
    Public Sub entity_order_and_compaction()
        Dim f = plan_form()
        run_m(f, "sort_staka")
        ' circles, points, inserts, then the lines, longest first
        Dim ka As Short(,) = get_m(f, "lipoka")
        Assert.Equal(New Short() {10, 10, 11, 30, 30, 50, 50, 20, 22, 21, 23}, Enumerable.Range(0, 11).Select(Function(i) ka(0, i)).ToArray)
        Dim lip As Single(,) = get_m(f, "lipos")
        Assert.Equal(New Single() {50000, 1414, 1414, 1000}, Enumerable.Range(7, 4).Select(Function(i) lip(0, i)).ToArray)
        ka(0, 0) = 0
        ka(0, 3) = 0
        run_m(f, "remove_empty")
        Assert.Equal(9, get_m(f, "lipoo_total"))
        ka = get_m(f, "lipoka")
        Assert.Equal(New Short() {10, 11, 30, 50, 50, 20, 22, 21, 23}, Enumerable.Range(0, 9).Select(Function(i) ka(0, i)).ToArray)
        Assert.Equal(New Double() {8000, -8000, 500, 0}, rows_of(f, 10)(0))
        end_form(f)
    End Sub

    <Fact>
    Public Sub range_checks()
        Dim f = new_form()
        ' an insert of no block far outside the drawing is removed
        Assert.True(import_dxf(f, "0|SECTION|2|ENTITIES|0|LINE|8|A|10|0|20|0|11|5|21|5|0|INSERT|8|A|2|NONE|10|900|20|900|0|ENDSEC|0|EOF"))
        Assert.Equal(0, rows_of(f, 50).Count)
        ' more than 2 percent out of range: refused
        Assert.False(import_dxf(f, lines(48, 2)))
        ' a few, answered Yes: erased; answered No: refused
        Assert.True(import_dxf(f, lines(49, 1)))
        Assert.Equal(49, get_m(f, "lipoo_total"))
        Dim ok As Boolean = True
        answer(DialogResult.No, Sub() ok = run_m(f, "load_dxf_filaa", dxf_file(lines(49, 1))))
        Assert.False(ok)
        end_form(f)
    End Sub

End Class
