Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ' dxf file pairs - group code and value
    Private dxf_c() As Double
    Private dxf_v() As String
    Private dxf_n As Integer

    ' blocks - name, base point and pair range of the definition
    Private blk_name() As String
    Private blk_bx() As Double
    Private blk_by() As Double
    Private blk_from() As Integer
    Private blk_to() As Integer
    Private blk_total As Short

    ' the entity being read - layer, mirror, block number and insert layer
    Private dxf_lay As Short
    Private dxf_mir As Boolean
    Private dxf_blk As Short = -1
    Private dxf_ilay As Short = -1

    ' the insert being exploded
    Private ins_x As Double
    Private ins_y As Double
    Private ins_sx As Double
    Private ins_sy As Double
    Private ins_rot As Double
    Private ins_mir As Boolean

    ' polyline vertices
    Private vtx_x() As Double
    Private vtx_y() As Double
    Private vtx_b() As Double

    ''' <summary>
    ''' Reads an ASCII DXF file into the entity and layer arrays and returns the entity count. Every
    ''' y is stored negated, as the screen puts a larger y lower down.
    ''' </summary>
    Private Function loada_dxf2(ByVal cux As String) As Integer
        Dim i, j, k As Integer
        Dim sect As String = ""

        clrr_map_xywh()
        lipoo_total = 0
        lip_bounda = 0
        ReDim lipod(3, 0)
        ReDim lipoka(3, 0)
        ReDim lipos(1, 0)
        total_nlayers = 0
        ReDim nlayers(0)
        ReDim nlayers_stata(0)
        ReDim nlayers_count(0)
        blk_total = 0
        error_count_nest = 0
        dxf_blk = -1
        dxf_ilay = -1

        ' read the file as pairs, a group code line then a value line
        set_progres(True, CInt(FileLen(cux)), "Reading DXF File" & nl & cux, 0)
        ReDim dxf_c(10000)
        ReDim dxf_v(10000)
        dxf_n = 0
        k = 0
        sr = New IO.StreamReader(cux)
        Do
            tp = sr.ReadLine
            tp2 = sr.ReadLine
            If tp2 Is Nothing Then Exit Do
            If dxf_n > UBound(dxf_c) Then
                ReDim Preserve dxf_c(dxf_n * 2)
                ReDim Preserve dxf_v(dxf_n * 2)
            End If
            dxf_c(dxf_n) = Val(Trim(tp))
            dxf_v(dxf_n) = Trim(tp2)
            dxf_n = dxf_n + 1
            k = k + Len(tp) + Len(tp2) + 4
            If dxf_n Mod 5000 = 0 Then progress_it(k)
        Loop
        sr.Close()

        ' walk the records: TABLES gives the layers, BLOCKS the definitions, ENTITIES the drawing
        i = 0
        Do While i < dxf_n
            j = dxf_end(i)
            tp = UCase(dxf_v(i))
            If dxf_c(i) = 0 Then
                If tp = "EOF" Then Exit Do
                If tp = "SECTION" Then sect = UCase(dxf_get(i, j, 2, ""))
                If tp = "ENDSEC" Then sect = ""
                If sect = "TABLES" And tp = "LAYER" Then
                    k = get_layer(dxf_get(i, j, 2, ""))
                    ' a negative colour or the frozen flag switches the layer off
                    If dxf_num(i, j, 62, 0) < 0 Or (CInt(dxf_num(i, j, 70, 0)) And 1) = 1 Then
                        nlayers_stata(k) = False
                    End If
                End If
                If sect = "BLOCKS" And tp = "BLOCK" Then
                    ReDim Preserve blk_name(blk_total)
                    ReDim Preserve blk_bx(blk_total)
                    ReDim Preserve blk_by(blk_total)
                    ReDim Preserve blk_from(blk_total)
                    ReDim Preserve blk_to(blk_total)
                    blk_name(blk_total) = UCase(dxf_get(i, j, 2, ""))
                    blk_bx(blk_total) = dxf_num(i, j, 10, 0)
                    blk_by(blk_total) = dxf_num(i, j, 20, 0)
                    blk_from(blk_total) = j
                    j = dxf_find(j, "ENDBLK")
                    blk_to(blk_total) = j
                    blk_total = blk_total + 1
                End If
                If sect = "ENTITIES" And tp = "SECTION" Then
                    k = dxf_find(j, "ENDSEC")
                    dxf_ents(j, k)
                    j = k
                End If
            End If
            i = j
        Loop

        dxf_c = Nothing
        dxf_v = Nothing
        recount_layer_ents()
        set_progres(False, 0, " ", 0)
        If lipoo_total = 0 Then
            MsgBox("The file holds no entity that can be converted." & nl & nl & cux, MsgBoxStyle.Exclamation, "Import DXF File")
        End If
        Return lipoo_total
    End Function

    ''' <summary>
    ''' Reads the entity records from pair fr up to pair tu. Inside a block (dxf_blk 0 or more) an
    ''' insert is a nested block and is only counted.
    ''' </summary>
    Private Sub dxf_ents(ByVal fr As Integer, ByVal tu As Integer)
        Dim i, j, k, n, fl As Integer
        Dim b As Short
        Dim pw, fw As Double
        Dim ek As String

        i = fr
        Do While i < tu
            j = dxf_end(i)
            ek = UCase(dxf_v(i))
            Select Case ek
                Case "LINE", "CIRCLE", "ARC", "ELLIPSE", "LWPOLYLINE", "POLYLINE", "POINT", "INSERT"
                    ' paper space is not part of the drawing
                    If dxf_num(i, j, 67, 0) <> 1 Then
                        dxf_lay = get_layer(dxf_get(i, j, 8, "0"))
                        dxf_mir = dxf_num(i, j, 230, 1) < 0
                        If ek = "LINE" Or ek = "POINT" Or ek = "ELLIPSE" Then dxf_mir = False
                        x1 = dxf_num(i, j, 10, 0)
                        y1 = dxf_num(i, j, 20, 0)
                        If ek = "LINE" Then
                            add_dxf_seg(20, x1, y1, dxf_num(i, j, 11, 0), dxf_num(i, j, 21, 0))
                        End If
                        If ek = "POINT" Then
                            dxf_xy(x1, y1)
                            add_dxf_row(30, x1, y1, 0, 0, 0, 0)
                        End If
                        If ek = "CIRCLE" Then
                            add_dxf_circ(10, x1, y1, dxf_num(i, j, 40, 0))
                        End If
                        If ek = "ARC" Then
                            x2 = dxf_num(i, j, 50, 0)
                            y2 = dxf_num(i, j, 51, 0)
                            If y2 < x2 Then y2 = y2 + 360
                            x3 = dxf_num(i, j, 40, 0)
                            dxf_curve(22, x1, y1, x3, 0, 1, x2 * one_degree, y2 * one_degree)
                        End If
                        If ek = "ELLIPSE" Then
                            x3 = dxf_num(i, j, 11, 0)
                            y3 = dxf_num(i, j, 21, 0)
                            z1 = dxf_num(i, j, 40, 1)
                            x2 = dxf_num(i, j, 41, 0)
                            y2 = dxf_num(i, j, 42, pi_2)
                            If y2 < x2 Then y2 = y2 + pi_2
                            ' a whole ellipse of ratio 1 is a circle
                            If Math.Abs(y2 - x2 - pi_2) < 0.0001 And Math.Abs(z1 - 1) < 0.0001 Then
                                add_dxf_circ(11, x1, y1, get_dist(x3, y3))
                            Else
                                dxf_curve(21, x1, y1, x3, y3, z1, x2, y2)
                            End If
                        End If
                        If ek = "LWPOLYLINE" Then
                            n = 0
                            pw = -1
                            fw = 0
                            fl = CInt(dxf_num(i, j, 70, 0))
                            For k = i + 1 To j - 1
                                If dxf_c(k) = 10 Then
                                    add_vtx(n)
                                    n = n + 1
                                    vtx_x(n - 1) = Val(dxf_v(k))
                                End If
                                If n > 0 Then
                                    If dxf_c(k) = 20 Then vtx_y(n - 1) = Val(dxf_v(k))
                                    If dxf_c(k) = 42 Then vtx_b(n - 1) = Val(dxf_v(k))
                                    If dxf_c(k) = 40 And n = 1 Then fw = Val(dxf_v(k))
                                End If
                                If dxf_c(k) = 43 Then pw = Val(dxf_v(k))
                            Next
                            If pw < 0 Then pw = fw
                            dxf_poly(n, (fl And 1) = 1, pw)
                        End If
                        If ek = "POLYLINE" Then
                            n = 0
                            pw = dxf_num(i, j, 40, -1)
                            fw = 0
                            fl = CInt(dxf_num(i, j, 70, 0))
                            Do While j < tu
                                If UCase(dxf_v(j)) <> "VERTEX" Then Exit Do
                                k = dxf_end(j)
                                add_vtx(n)
                                vtx_x(n) = dxf_num(j, k, 10, 0)
                                vtx_y(n) = dxf_num(j, k, 20, 0)
                                vtx_b(n) = dxf_num(j, k, 42, 0)
                                If n = 0 Then fw = dxf_num(j, k, 40, 0)
                                n = n + 1
                                j = k
                            Loop
                            If j < tu Then
                                If UCase(dxf_v(j)) = "SEQEND" Then j = dxf_end(j)
                            End If
                            If pw < 0 Then pw = fw
                            dxf_poly(n, (fl And 1) = 1, pw)
                        End If
                        If ek = "INSERT" Then
                            If dxf_blk >= 0 Then
                                ' blocks are only exploded to 1 level
                                error_count_nest = error_count_nest + 1
                            Else
                                tp = UCase(dxf_get(i, j, 2, ""))
                                b = -1
                                For k = 0 To blk_total - 1
                                    If blk_name(k) = tp Then
                                        b = CShort(k)
                                        Exit For
                                    End If
                                Next
                                ins_x = x1
                                ins_y = y1
                                ins_sx = dxf_num(i, j, 41, 1)
                                ins_sy = dxf_num(i, j, 42, 1)
                                ins_rot = dxf_num(i, j, 50, 0)
                                ins_mir = dxf_mir
                                dxf_xy(x1, y1)
                                add_dxf_row(50, x1, y1, ins_sx, ins_sy, CSng(ins_rot), b)
                                If b >= 0 Then
                                    ins_rot = ins_rot * one_degree
                                    dxf_ilay = dxf_lay
                                    dxf_blk = b
                                    dxf_ents(blk_from(b), blk_to(b))
                                    dxf_blk = -1
                                    dxf_ilay = -1
                                End If
                            End If
                        End If
                    End If
            End Select
            i = j
        Loop
    End Sub

    ''' <summary>
    ''' Line segments of kind vk along the curve centre + cos(t) * major + sin(t) * minor, from t0
    ''' to t1 in steps of pi12; the minor axis is the major turned 90 degrees times rat.
    ''' </summary>
    Private Sub dxf_curve(ByVal vk As Short, ByVal cx As Double, ByVal cy As Double, ByVal mx As Double, ByVal my As Double, ByVal rat As Double, ByVal t0 As Double, ByVal t1 As Double)
        Dim t2 As Double
        Do While t0 < t1
            t2 = t0 + pi12
            If t2 > t1 - 0.0001 Then t2 = t1
            add_dxf_seg(vk, cx + Math.Cos(t0) * mx - Math.Sin(t0) * my * rat, cy + Math.Cos(t0) * my + Math.Sin(t0) * mx * rat, _
                            cx + Math.Cos(t2) * mx - Math.Sin(t2) * my * rat, cy + Math.Cos(t2) * my + Math.Sin(t2) * mx * rat)
            t0 = t2
        Loop
    End Sub

    ''' <summary>
    ''' Segments of kind 23 between the n vertices, closed back to the first when clo. A closed pair
    ''' with both bulges 1 or both -1 is a donut, one circle of the largest diameter.
    ''' </summary>
    Private Sub dxf_poly(ByVal n As Integer, ByVal clo As Boolean, ByVal wid As Double)
        Dim a As Integer
        If n = 2 And clo = True Then
            If (vtx_b(0) = 1 And vtx_b(1) = 1) Or (vtx_b(0) = -1 And vtx_b(1) = -1) Then
                add_dxf_circ(12, (vtx_x(0) + vtx_x(1)) / 2, (vtx_y(0) + vtx_y(1)) / 2, _
                    get_distance_double(vtx_x(0), vtx_y(0), vtx_x(1), vtx_y(1)) / 2 + wid / 2)
                Exit Sub
            End If
        End If
        For a = 1 To n - 1
            add_dxf_seg(23, vtx_x(a - 1), vtx_y(a - 1), vtx_x(a), vtx_y(a))
        Next
        If clo = True And n > 1 Then
            add_dxf_seg(23, vtx_x(n - 1), vtx_y(n - 1), vtx_x(0), vtx_y(0))
        End If
    End Sub

    Private Sub add_vtx(ByVal n As Integer)
        If n = 0 Then
            ReDim vtx_x(10)
            ReDim vtx_y(10)
            ReDim vtx_b(10)
        End If
        If n > UBound(vtx_x) Then
            ReDim Preserve vtx_x(n * 2)
            ReDim Preserve vtx_y(n * 2)
            ReDim Preserve vtx_b(n * 2)
        End If
    End Sub

    ''' <summary>
    ''' Entity plane to drawing: the mirror, then for a block entity the base point, scale,
    ''' rotation and insertion point of its insert, then y negated.
    ''' </summary>
    Private Sub dxf_xy(ByRef x As Double, ByRef y As Double)
        If dxf_mir = True Then x = -x
        If dxf_blk >= 0 Then
            x = (x - blk_bx(dxf_blk)) * ins_sx
            y = (y - blk_by(dxf_blk)) * ins_sy
            gp_dubar = x * Math.Cos(ins_rot) - y * Math.Sin(ins_rot)
            y = x * Math.Sin(ins_rot) + y * Math.Cos(ins_rot) + ins_y
            x = gp_dubar + ins_x
            If ins_mir = True Then x = -x
        End If
        y = -y
    End Sub

    Private Sub add_dxf_seg(ByVal vk As Short, ByVal xa As Double, ByVal ya As Double, ByVal xb As Double, ByVal yb As Double)
        dxf_xy(xa, ya)
        dxf_xy(xb, yb)
        add_dxf_row(vk, xa, ya, xb, yb, CSng(get_distance_double(xa, ya, xb, yb)), 0)
    End Sub

    Private Sub add_dxf_circ(ByVal vk As Short, ByVal xa As Double, ByVal ya As Double, ByVal rad As Double)
        dxf_xy(xa, ya)
        If dxf_blk >= 0 Then rad = rad * Math.Abs(ins_sx)
        add_dxf_row(vk, xa, ya, rad, 0, 0, 0)
    End Sub

    Private Sub add_dxf_row(ByVal vk As Short, ByVal d0 As Double, ByVal d1 As Double, ByVal d2 As Double, ByVal d3 As Double, ByVal s0 As Single, ByVal s1 As Single)
        chk_array_room()
        lipoka(0, lipoo_total) = vk
        lipoka(1, lipoo_total) = dxf_lay
        lipoka(2, lipoo_total) = dxf_blk
        lipoka(3, lipoo_total) = dxf_ilay
        lipod(0, lipoo_total) = d0
        lipod(1, lipoo_total) = d1
        lipod(2, lipoo_total) = d2
        lipod(3, lipoo_total) = d3
        lipos(0, lipoo_total) = s0
        lipos(1, lipoo_total) = s1
        lipoo_total = lipoo_total + 1
    End Sub

    ''' <summary>
    ''' The index of the layer named lnam, matched without regard to case. A layer not yet listed is
    ''' added, switched on.
    ''' </summary>
    Private Function get_layer(ByVal lnam As String) As Short
        Dim a As Short
        For a = 0 To CShort(total_nlayers - 1)
            If UCase(nlayers(a)) = UCase(lnam) Then Return a
        Next
        ReDim Preserve nlayers(total_nlayers)
        ReDim Preserve nlayers_stata(total_nlayers)
        ReDim Preserve nlayers_count(total_nlayers)
        nlayers(total_nlayers) = lnam
        nlayers_stata(total_nlayers) = True
        total_nlayers = CShort(total_nlayers + 1)
        Return CShort(total_nlayers - 1)
    End Function

    ''' <summary>
    ''' The pair that starts the next record after the one at pair i.
    ''' </summary>
    Private Function dxf_end(ByVal i As Integer) As Integer
        i = i + 1
        Do While i < dxf_n
            If dxf_c(i) = 0 Then Exit Do
            i = i + 1
        Loop
        Return i
    End Function

    ''' <summary>
    ''' The record named nam, from the record at pair i on.
    ''' </summary>
    Private Function dxf_find(ByVal i As Integer, ByVal nam As String) As Integer
        Do While i < dxf_n
            If UCase(dxf_v(i)) = nam Then Exit Do
            i = dxf_end(i)
        Loop
        Return i
    End Function

    ''' <summary>
    ''' The value of the first pair with group code gc in the record from pair i to j, else def.
    ''' </summary>
    Private Function dxf_get(ByVal i As Integer, ByVal j As Integer, ByVal gc As Integer, ByVal def As String) As String
        For i = i + 1 To j - 1
            If dxf_c(i) = gc Then Return dxf_v(i)
        Next
        Return def
    End Function

    Private Function dxf_num(ByVal i As Integer, ByVal j As Integer, ByVal gc As Integer, ByVal def As Double) As Double
        For i = i + 1 To j - 1
            If dxf_c(i) = gc Then Return Val(dxf_v(i))
        Next
        Return def
    End Function

End Class
