''' <summary>
''' Files > Import and Convert DxF File...: load_dxf_filaa on DXF text that the test writes.
''' </summary>
Public Class dxf_import_tests

    ' layers WALLS (on), TREES (colour negative: off), OLD (frozen); a block TREE with base 1,1
    ' holding a circle, a line and a nested insert; then one entity of each kind
    Friend Const drawing As String = _
        "0|SECTION|2|HEADER|9|$ACADVER|1|AC1015|0|ENDSEC|" & _
        "0|SECTION|2|TABLES|0|TABLE|2|LAYER|70|3|" & _
        "0|LAYER|2|WALLS|70|0|62|7|0|LAYER|2|TREES|70|0|62|-3|0|LAYER|2|OLD|70|1|62|1|0|ENDTAB|0|ENDSEC|" & _
        "0|SECTION|2|BLOCKS|" & _
        "0|BLOCK|8|0|2|TREE|70|0|10|1|20|1|" & _
        "0|CIRCLE|8|0|10|1|20|1|40|1|" & _
        "0|LINE|8|walls|10|1|20|1|11|2|21|1|" & _
        "0|INSERT|8|0|2|TREE|10|0|20|0|" & _
        "0|ENDBLK|8|0|" & _
        "0|ENDSEC|" & _
        "0|SECTION|2|ENTITIES|" & _
        "0|LINE|8|WALLS|10|0|20|0|11|30|21|40|" & _
        "0|CIRCLE|8|WALLS|10|10|20|10|40|5|" & _
        "0|CIRCLE|8|WALLS|10|20|20|10|40|2|230|-1|" & _
        "0|ARC|8|WALLS|10|0|20|0|40|10|50|0|51|90|" & _
        "0|ELLIPSE|8|WALLS|10|5|20|5|11|3|21|0|40|1|41|0|42|6.283185307179586|" & _
        "0|ELLIPSE|8|WALLS|10|0|20|0|11|4|21|0|40|0.5|41|0|42|3.141592653589793|" & _
        "0|LWPOLYLINE|8|WALLS|90|3|70|1|10|0|20|0|10|6|20|0|10|6|20|8|" & _
        "0|LWPOLYLINE|8|WALLS|90|2|70|1|43|1|10|0|20|0|42|1|10|4|20|0|42|1|" & _
        "0|POLYLINE|8|WALLS|66|1|70|0|0|VERTEX|8|WALLS|10|0|20|20|0|VERTEX|8|WALLS|10|3|20|24|0|VERTEX|8|WALLS|10|3|20|30|0|SEQEND|" & _
        "0|POINT|8|OLD|10|7|20|8|" & _
        "0|INSERT|8|TREES|2|TREE|10|50|20|50|41|2|42|2|50|90|" & _
        "0|TEXT|8|NOTES|10|1|20|1|40|1|1|hello|" & _
        "0|LINE|8|WALLS|67|1|10|0|20|0|11|999|21|999|" & _
        "0|LINE|8|Missing|10|0|20|0|11|0|21|1|" & _
        "0|ENDSEC|0|EOF"

    Private Shared Sub near(ByVal e As Double, ByVal a As Double)
        Assert.InRange(a, e - 0.01, e + 0.01)
    End Sub

    <Fact>
    Public Sub kinds_counts_and_layers()
        Dim f = new_form()
        Assert.True(import_dxf(f, drawing))
        ' 20 LINE(L): two direct lines and the block's line; 22: 0 to 90 degrees in 6 steps of 15;
        ' 21: half an ellipse in 12 steps; 23: 3 closed + 2 open
        Dim want() As Short = {20, 3, 22, 6, 21, 12, 23, 5, 10, 3, 11, 1, 12, 1, 30, 1, 50, 1}
        For i As Integer = 0 To want.Length - 1 Step 2
            Assert.Equal(CInt(want(i + 1)), rows_of(f, want(i)).Count)
        Next
        Assert.Equal(33, get_m(f, "lipoo_total"))
        Dim rtf As CheckedListBox = get_m(f, "rtf")
        Assert.Equal(New String() {"WALLS", "TREES", "OLD", "0", "Missing"}, rtf.Items.Cast(Of String).ToArray)
        Assert.Equal(New Boolean() {True, False, False, True, True}, Enumerable.Range(0, 5).Select(Function(i) rtf.GetItemChecked(i)).ToArray)
        ' the block's rows are not counted in their layers
        Dim cnt As Integer() = get_m(f, "nlayers_count")
        Assert.Equal(New Integer() {28, 1, 1, 0, 1}, cnt.Take(5).ToArray)
        end_form(f)
    End Sub

    <Fact>
    Public Sub coordinates_y_negated_and_scaled()
        Dim f = new_form()
        import_dxf(f, drawing)
        ' the drawing spans under 10000 units, so set_units makes 1 unit 1000
        Assert.Equal(CShort(1000), get_m(f, "load_orga_unit"))
        Dim ln = rows_of(f, 20).First(Function(r) r(2) = 30000)
        Assert.Equal(New Double() {0, 0, 30000, -40000}, ln)
        Dim lip As Single(,) = get_m(f, "lipos")
        Dim ka As Short(,) = get_m(f, "lipoka")
        ' lines are sorted by length, the longest first, after circles, points and inserts
        Assert.Equal(CShort(20), ka(0, 7))
        near(50000, lip(0, 7))
        ' the mirrored circle's x is negated
        Assert.Contains(rows_of(f, 10), Function(r) r(0) = -20000 And r(1) = -10000 And r(2) = 2000)
        Dim arc = rows_of(f, 22)
        Assert.Contains(arc, Function(r) r(0) = 10000 And r(1) = 0)
        near(-10000, arc.Min(Function(r) Math.Min(r(1), r(3))))
        ' the half ellipse runs from 4,0 over 0,2 to -4,0
        near(-2000, rows_of(f, 21).Min(Function(r) r(1)))
        Assert.Equal(New Double() {5000, -5000, 3000, 0}, rows_of(f, 11)(0))
        ' the donut: midpoint of 0,0 and 4,0, radius 2 plus half the width 1
        Assert.Equal(New Double() {2000, 0, 2500, 0}, rows_of(f, 12)(0))
        Assert.Contains(rows_of(f, 23), Function(r) r(0) = 3000 And r(1) = -24000 And r(3) = -30000)
        Assert.Equal(New Double() {7000, -8000, 0, 0}, rows_of(f, 30)(0))
        end_form(f)
    End Sub

    <Fact>
    Public Sub block_insert_is_exploded_once()
        Dim f = new_form()
        import_dxf(f, drawing)
        Dim ka As Short(,) = get_m(f, "lipoka")
        Dim da As Double(,) = get_m(f, "lipod")
        Dim lip As Single(,) = get_m(f, "lipos")
        Dim ins As Integer = -1, cir As Integer = -1, lin As Integer = -1
        For i As Integer = 0 To get_m(f, "lipoo_total") - 1
            If ka(0, i) = 50 Then ins = i
            If ka(2, i) = 0 And ka(0, i) = 10 Then cir = i
            If ka(2, i) = 0 And ka(0, i) = 20 Then lin = i
        Next
        ' the insert: position, scale, rotation and block number, on TREES, not from a block
        Assert.Equal(New Double() {50000, -50000, 2, 2}, New Double() {da(0, ins), da(1, ins), da(2, ins), da(3, ins)})
        Assert.Equal(New Single() {90, 0}, New Single() {lip(0, ins), lip(1, ins)})
        Assert.Equal(New Short() {1, -1, -1}, New Short() {ka(1, ins), ka(2, ins), ka(3, ins)})
        ' the block's circle sits on the base point: at the insertion point, radius times 2
        Assert.Equal(New Double() {50000, -50000, 2000}, New Double() {da(0, cir), da(1, cir), da(2, cir)})
        Assert.Equal(New Short() {3, 0, 1}, New Short() {ka(1, cir), ka(2, cir), ka(3, cir)})
        ' the line 1,1 to 2,1: scaled by 2 and turned 90 degrees, it runs up from 50,50 to 50,52
        near(50000, da(2, lin))
        near(-52000, da(3, lin))
        Assert.Equal(CShort(0), ka(1, lin))
        ' the nested insert is not exploded, only counted
        Assert.Equal(1, get_m(f, "error_count_nest"))
        end_form(f)
    End Sub

    <Fact>
    Public Sub file_without_entities_is_refused()
        Dim f = new_form()
        Dim shown As Integer
        shown = answer(DialogResult.OK, Sub() Assert.False(run_m(f, "load_dxf_filaa", dxf_file("this is|not a|drawing"))))
        Assert.Equal(1, shown)
        Assert.Equal(0, get_m(f, "lipoo_total"))
        end_form(f)
    End Sub

End Class
