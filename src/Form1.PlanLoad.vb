Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Compacts the item arrays in place, keeping only items whose type code in lipoka(0) is not 0.
    ''' The write index p never passes the read index, so no entry is overwritten before it has been
    ''' read.
    ''' </summary>
    Private Sub remove_empty()

        ' remove those lines where we have set color to 0, these have been printed
        ' but not removed above
        Dim p As Integer
        p = 0

        ' gp_int2 and gp_int3 are form fields, not locals, so nothing called from inside this loop
        ' may use them as counters.
        For gp_int2 = 0 To lipoo_total - 1
            If lipoka(0, gp_int2) <> 0 Then
                For gp_int3 = 0 To 3
                    lipoka(gp_int3, p) = lipoka(gp_int3, gp_int2)
                Next gp_int3
                For gp_int3 = 0 To 1
                    lipos(gp_int3, p) = lipos(gp_int3, gp_int2)
                Next gp_int3
                For gp_int3 = 0 To 3
                    lipod(gp_int3, p) = lipod(gp_int3, gp_int2)
                Next gp_int3
                p = p + 1
            End If
        Next gp_int2

        ' now reset the total
        lipoo_total = p
        ' The bounds are cut to the kept count, which leaves one spare slot past the last item;
        ' with nothing kept, each array still has one element.
        lip_bounda = lipoo_total

        ' force array bounds
        ReDim Preserve lipod(0 To 3, 0 To lipoo_total)
        ' ReDim Preserve can only change the last dimension, which is why the item index is always
        ' the second subscript of these arrays.
        ReDim Preserve lipoka(0 To 3, 0 To lipoo_total)
        ReDim Preserve lipos(0 To 1, 0 To lipoo_total)

    End Sub
    ''' <summary>
    ''' A value of -2 is counted in error_counta_m before True is returned.
    ''' </summary>
    Private Function chk_min_2(ByVal hg As Short) As Boolean
        If hg = -2 Then
            error_counta_m = error_counta_m + 1
            Return True
        End If
        Return False
    End Function
    Friend Sub set_progres(ByVal dspi As Boolean, ByVal maxy As Integer, ByVal tc As String, ByVal pozz As Byte)

        ' control and display a progress bar
        ' and / or change the caption above it

        If dspi = True Then
            If pozz = 1 Then
                ' position it
            End If
            If pozz = 0 Then
                ' top / left of screen
            End If

            ' Caption and maximum change only when the bar is shown; hiding it leaves both as they
            ' were. ProgressBar rejects a negative Maximum, so maxy must be 0 or more.
            pbt.Text = tc
            ' set max
            pbar.Value = 0
            pbar.Maximum = maxy
        End If

        ppan.Visible = dspi
        ppan.Refresh()
        pbt.Refresh()

    End Sub
    Friend Sub progress_it(ByVal cd As Integer)

        ' Values above Maximum are skipped rather than clamped. ProgressBar throws for a value
        ' below Minimum, so cd must not be negative.
        If cd <= pbar.Maximum Then
            pbar.Value = cd
            ppan.Refresh()
            pbar.Refresh()
        End If

    End Sub
    Private Sub setup_cbx(ByVal bux As Integer)
        ' used for dxf and pbs grids

        ' sets up the cbx for visual reference

        nuk.Left = 5
        nuk.Width = nuk_w - 10
        ' maximum value, minimum is 0
        nuk.Minimum = 0
        nuk.Maximum = bux
        nuk.Value = 0

    End Sub
    Private Sub setup_cb(ByVal mux As String)
        ' is used for loading a pbs / gps file

        ' sets up the cbx for visual reference
        ' add_rate is calculated
        Dim dabox As New System.IO.FileInfo(mux)

        ' CInt throws OverflowException for files larger than Integer.MaxValue bytes.
        fl_pointer = CInt(dabox.Length)
        ' An 8000 byte file gives an add_rate of 100. A 400 byte file gives 5, which is raised to
        ' 10.
        add_rate = CInt(fl_pointer / 80)
        ' adjust if less than 10
        If add_rate < 10 Then add_rate = 10

        nuk.Left = 5
        nuk.Width = nuk_w - 10
        ' maximum value, minimum is 0
        nuk.Minimum = 0
        nuk.Maximum = fl_pointer
        nuk.Value = 0

        nuk.Visible = True

        ' fl_pointer held the file length only long enough to set Maximum. From here on it counts
        ' the read position from 0.
        fl_pointer = 0

    End Sub
    Friend Function chk_cent_layer(ByVal foj As Short) As Boolean

        If tcent.Items.Count = 0 Then Return False

        Dim xx As Short = 0
        ' check whether layer is in tcenter
        For xx = 0 To tcent.Items.Count - 1
            ' foj indexes rtf, so it must be below rtf.Items.Count. The Short counter overflows if
            ' tcent holds more than 32768 entries.
            If rtf.Items.Item(foj) = tcent.Items.Item(xx) Then
                Return True
            End If
        Next xx
        Return False
    End Function
    ''' <summary>
    ''' Turns each used point about 0,0 by akle degrees while keeping its distance from the origin.
    ''' </summary>
    Friend Sub update_array(ByVal akle As Double)

        ' approximates the new coordinates of the path
        ' from the old coordinates in preview_plot_array
        ' as calculated in read_diva and read_pebal

        ' akle is the angle change in degrees

        Dim fupd_angle As Double, fupd_dist As Double
        Dim counter As Short
        For counter = 0 To 359

            If preview_plot_array(counter, 0) = -1 And _
            preview_plot_array(counter, 1) = -1 Then
                ' nowt
            Else

                ' b1 = get bearing from 0, 0 to x, y
                fupd_angle = get_bearing(0, 0, preview_plot_array(counter, 0), preview_plot_array(counter, 1))
                ' NaN from either helper is replaced by 0, so no NaN is ever written back into the
                ' array.
                If Double.IsNaN(fupd_angle) Then fupd_angle = 0
                ' d1 = get distance from 0, 0 to x, y
                fupd_dist = get_distance_double(0, 0, preview_plot_array(counter, 0), preview_plot_array(counter, 1))
                If Double.IsNaN(fupd_dist) Then fupd_dist = 0

                ' (add b_change to angle)
                fupd_angle = fupd_angle + akle
                ' Only one turn is removed, and only upward; an angle below 0 is passed on
                ' unchanged.
                If fupd_angle >= 360 Then fupd_angle = fupd_angle - 360

                ' The turned point is read back from pixel_x and pixel_y.
                get_xy_dub(fupd_angle, fupd_dist, fupd_dist, fupd_dist, fupd_dist)
                If Double.IsNaN(pixel_x) Then pixel_x = 0
                If Double.IsNaN(pixel_y) Then pixel_y = 0

                ' update array
                preview_plot_array(counter, 0) = pixel_x
                preview_plot_array(counter, 1) = pixel_y

            End If

        Next counter

    End Sub
    Friend Sub loada_pb(ByVal bn As String)

        ' used only by the command line loader

        notyeti = True

        ' Both flags stay True while the file and the layer list load, and are cleared just before
        ' dsp_zall, so the final draw sees them as False.
        ignore_rtf = True

        clr_shop()

        ' ok, set up the grids and load dxf
        load_pb_file(bn)

        countar()

        ' set up the layers
        load_rtf()


        notyeti = False
        ignore_rtf = False
        dsp_zall()


    End Sub
    Friend Function load_pb_file(ByVal buv As String)

        Dim error_count As Short = 0
        Dim layer_on As Boolean
        Dim layer_name As String
        Dim state As Short = 0
        Dim item_total As Integer = 0
        Me.pbar.Value = 0

        ' reset all opimisation variables
        orga_circle_c_count = 0
        orga_circle_e_count = 0
        orga_circle_p_count = 0
        orga_point_counta = 0

        ' r = found layer total
        ' note, the layer names are stored in nlayers

        Dim dxf_inx1 As Integer = 0

        layer_name = ""
        layer_on = False

        sr = New IO.StreamReader(IO.File.Open(buv, IO.FileMode.Open))
        Try
            tp = sr.ReadLine  ' project name
            tp = sr.ReadLine ' max bounds
            tp = sr.ReadLine ' drawing units
            load_orga_unit = CShort(Val(tp))
            ' The item count is clamped to between 0 and the file length. This keeps a bad header from
            ' sizing the arrays beyond what the file could hold; ensure_lip_capacity grows them if the
            ' count is too low.
            tp = sr.ReadLine  ' set S to total_arkd_items
            ' every item takes more than one byte of the file
            item_total = CInt(Math.Max(0, Math.Min(Val(tp), sr.BaseStream.Length)))
            tp = sr.ReadLine ' C	0.8164209
            tp = sr.ReadLine ' E	1
            load_map_x1 = Val(tp)
            tp = sr.ReadLine ' E	69.99882
            load_map_x2 = Val(tp)
            tp = sr.ReadLine ' F	49.99829
            load_map_y1 = Val(tp)
            tp = sr.ReadLine ' F	49.99829
            load_map_y2 = Val(tp)
            tp = sr.ReadLine ' T	0.0001
            tp = sr.ReadLine ' G	0.0001
            gp_int = 0
            ReDim lipod(0 To 3, 0 To item_total)
            ReDim lipoka(0 To 3, 0 To item_total)
            ReDim lipos(0 To 1, 0 To item_total)

            ' x5 is left out of this reset, so the first item keeps whatever x5 held before the call.
            x1 = 0 : y1 = 0 : x2 = 0 : y2 = 0 : x3 = 0 : y3 = 0 : x4 = -1 : y4 = 0 : z1 = 0

            ' The loop ends at a line reading ENDSTAK, or at the end of a file cut short. Lines are
            ' trimmed and upper-cased, so matching ignores case and surrounding spaces.
            Do
                If sr.EndOfStream Then Exit Do
                tp = Trim(sr.ReadLine)
                tp = tp.ToUpper
                ' new item found
                ' check for start of ARKD item
                ' what are we looking at?
                ' if variable state is 0
                If Len(tp) = 7 Then
                    ' This is tested before the state, so ENDSTAK ends the read even in the middle of
                    ' an item.
                    If Mid(tp, 1, 7) = "ENDSTAK" Then
                        Exit Do
                    End If
                End If
                If state = 0 Then
                    ' we are looking at a new item
                    ' try to determine what it is and if it is worth
                    ' looking at
                    ' set state to found item in dxf file
                    If Len(tp) = 9 Then
                        If Mid(tp, 1, 9) = "CIRCLE(C)" Then state = 10
                        If Mid(tp, 1, 9) = "CIRCLE(E)" Then state = 11
                        If Mid(tp, 1, 9) = "CIRCLE(P)" Then state = 12
                        If Mid(tp, 1, 9) = "INSERT(B)" Then state = 50
                    End If
                    If Len(tp) = 7 Then
                        If Mid(tp, 1, 7) = "LINE(L)" Then state = 20
                        If Mid(tp, 1, 7) = "LINE(E)" Then state = 21
                        If Mid(tp, 1, 7) = "LINE(A)" Then state = 22
                        If Mid(tp, 1, 7) = "LINE(P)" Then state = 23
                    End If
                    If Len(tp) = 8 Then
                        If Mid(tp, 1, 8) = "POINT(P)" Then state = 30
                    End If
                    If Len(tp) = 5 Then
                        If Mid(tp, 1, 5) = "LAYER" Then state = 4
                    End If
                    If Len(tp) = 6 Then
                        If Mid(tp, 1, 6) = "CLAYER" Then state = 5
                    End If
                    ' K gives the layer count and reallocates the layer arrays, throwing away any
                    ' layers read earlier.
                    If Mid(tp, 1, 1) = "K" Then
                        dxf_inx1 = 0
                        total_nlayers = CShort(Val(Mid(tp, 2)))
                        If total_nlayers < 0 Then total_nlayers = 0
                        ' counter = layer_no
                        ReDim nlayers(0 To total_nlayers)
                        ReDim nlayers_stata(0 To total_nlayers)
                        ReDim nlayers_count(0 To total_nlayers)
                    End If
                    ' POINT(P) also starts with P, so it resets gp_int2 as well as setting state 30.
                    If Mid(tp, 1, 1) = "P" Then
                        gp_int2 = 0
                    End If
                Else
                    ' have found the first record of an ARKD item
                    ' first test for END
                    If Mid(tp, 1, 3) = "END" Then
                        ' Any line beginning with END closes the current item.
                        If state <> 0 Then
                            ' Called for layer records too, although only drawing items take a slot.
                            ensure_lip_capacity(gp_int)
                            ' ok, write the first variable only
                            ' actually, this varies not only in color
                            ' but also in linetype etc but we will limit
                            ' the data to color and linetype for the moment
                            If state = 4 Then

                                ' More layer records than K announced are still kept, because the
                                ' layer arrays grow one slot at a time.
                                If nlayers Is Nothing OrElse dxf_inx1 > nlayers.GetUpperBound(0) Then
                                    ReDim Preserve nlayers(0 To dxf_inx1)
                                    ReDim Preserve nlayers_stata(0 To dxf_inx1)
                                    ReDim Preserve nlayers_count(0 To dxf_inx1)
                                End If
                                nlayers(dxf_inx1) = layer_name
                                nlayers_stata(dxf_inx1) = layer_on
                                nlayers_count(dxf_inx1) = CInt(x1)
                                dxf_inx1 = dxf_inx1 + 1
                            End If
                            If state = 5 Then
                                tcent.Items.Add(layer_name)
                            End If
                            If state = 10 Or state = 11 Or state = 12 Then
                                ' CShort throws OverflowException for layer, X or Q values outside
                                ' -32768 to 32767.
                                lipoka(0, gp_int) = state
                                lipoka(1, gp_int) = CShort(y3)    ' layer
                                lipoka(2, gp_int) = CShort(x4)
                                lipoka(3, gp_int) = CShort(x5)
                                ' line type
                                lipod(0, gp_int) = x1
                                lipod(1, gp_int) = y1
                                lipod(2, gp_int) = x2
                                lipod(3, gp_int) = 0
                                gp_int = gp_int + 1
                            End If
                            If state = 30 Then
                                lipoka(0, gp_int) = state
                                lipoka(1, gp_int) = CShort(y3)    ' layer
                                lipoka(2, gp_int) = CShort(x4)
                                lipoka(3, gp_int) = CShort(x5)
                                ' line type
                                lipod(0, gp_int) = x1
                                lipod(1, gp_int) = y1
                                lipod(2, gp_int) = 0 ' x2
                                lipod(3, gp_int) = 0 ' y2

                                gp_int = gp_int + 1
                            End If
                            If state = 20 Or state = 21 Or state = 22 Or state = 23 Then
                                lipoka(0, gp_int) = state
                                lipoka(1, gp_int) = CShort(y3)    ' layer
                                lipoka(2, gp_int) = CShort(x4)
                                lipoka(3, gp_int) = CShort(x5)
                                ' line type
                                lipod(0, gp_int) = x1
                                lipod(1, gp_int) = y1
                                lipod(2, gp_int) = x2
                                lipod(3, gp_int) = y2
                                ' For lines, the E field goes to lipos(0). For inserts, W and Y go to
                                ' lipos(0) and lipos(1).
                                lipos(0, gp_int) = CSng(x3)
                                gp_int = gp_int + 1
                            End If
                            If state = 50 Then
                                lipoka(0, gp_int) = state
                                lipoka(1, gp_int) = CShort(y3)    ' layer
                                lipoka(2, gp_int) = CShort(x4)
                                lipoka(3, gp_int) = CShort(x5)
                                ' line type
                                lipod(0, gp_int) = x1
                                lipod(1, gp_int) = y1
                                lipod(2, gp_int) = x2
                                lipod(3, gp_int) = y2
                                lipos(0, gp_int) = CSng(y4)
                                lipos(1, gp_int) = CSng(z1)

                                gp_int = gp_int + 1
                                error_count = error_count + 1
                            End If
                        End If
                        ' reset state
                        x1 = 0 : y1 = 0 : x2 = 0 : y2 = 0 : x3 = 0 : x5 = -33 : y3 = 0 : x4 = -1 : y4 = 0 : z1 = 0
                        ' The reset before this line gives fields missing from the next item these
                        ' defaults: X reads as -1 and Q as -33.
                        state = 0
                    Else
                        ' A and O both write x1, C and U both write x2, and D and V both write y2.
                        ' When both letters of a pair appear, the later line wins.
                        If Mid(tp, 1, 1) = "A" Then x1 = Val(Mid(tp, 2))
                        If Mid(tp, 1, 1) = "B" Then y1 = Val(Mid(tp, 2))
                        If Mid(tp, 1, 1) = "C" Then x2 = Val(Mid(tp, 2))
                        If Mid(tp, 1, 1) = "D" Then y2 = Val(Mid(tp, 2))
                        If Mid(tp, 1, 1) = "E" Then x3 = Val(Mid(tp, 2))
                        If Mid(tp, 1, 1) = "L" Then y3 = Val(Mid(tp, 2))
                        If Mid(tp, 1, 1) = "X" Then x4 = Val(Mid(tp, 2))
                        If Mid(tp, 1, 1) = "Q" Then x5 = Val(Mid(tp, 2))
                        If Mid(tp, 1, 1) = "M" Then layer_name = Mid(tp, 2)
                        ' CBool throws InvalidCastException unless the text is a boolean word or a
                        ' number.
                        If Mid(tp, 1, 1) = "N" Then layer_on = CBool(Mid(tp, 2))
                        If Mid(tp, 1, 1) = "O" Then x1 = Val(Mid(tp, 2))
                        If Mid(tp, 1, 1) = "U" Then x2 = Val(Mid(tp, 2))
                        If Mid(tp, 1, 1) = "V" Then y2 = Val(Mid(tp, 2))
                        If Mid(tp, 1, 1) = "W" Then y4 = Val(Mid(tp, 2))
                        If Mid(tp, 1, 1) = "Y" Then z1 = Val(Mid(tp, 2))
                    End If
                End If

            Loop
        Finally
            ' the file is closed even when a bad value throws mid-read
            sr.Close()
        End Try
        lipoo_total = gp_int
        Return True 'brim ok

    End Function
    Private Sub ensure_lip_capacity(ByVal idx As Integer)
        ' grows the item arrays so that idx can be written
        Dim ub As Integer = lipod.GetUpperBound(1)
        If idx <= ub Then Exit Sub
        ' Grows by half plus one, or straight to idx if that is larger. With ub = 10, nb = 16;
        ' with ub = 0, nb = 1.
        Dim nb As Integer = Math.Max(idx, ub + (ub \ 2) + 1)
        ReDim Preserve lipod(0 To 3, 0 To nb)
        ReDim Preserve lipoka(0 To 3, 0 To nb)
        ReDim Preserve lipos(0 To 1, 0 To nb)
    End Sub
    Friend Sub update_siza(ByVal ex1 As Double, ByVal ey1 As Double)
        ' determines the size of the drawing

        If load_map_stat = False Then
            ' The first point after load_map_stat is cleared seeds all four extents, so bounds
            ' from an earlier load are not carried over.
            load_map_x1 = ex1
            load_map_x2 = ex1
            load_map_y1 = ey1
            load_map_y2 = ey1
        End If
        If ex1 < load_map_x1 Then load_map_x1 = ex1
        If ex1 > load_map_x2 Then load_map_x2 = ex1
        If ey1 < load_map_y1 Then load_map_y1 = ey1
        If ey1 > load_map_y2 Then load_map_y2 = ey1
        ' important, otherwise no point range
        load_map_stat = True
    End Sub
    Private Sub set_limits()

        ' The flag must be cleared here so that the first point seeds the extents.
        load_map_stat = False
        clrr_map_xywh()

        For gp_int = 0 To lipoo_total - 1
            ' Type 5 records and inserts do not widen the extents.
            If lipoka(0, gp_int) = 5 Or lipoka(0, gp_int) = 50 Then
                ' skip those indicated as layer data or blocks
            Else
                If lipoka(0, gp_int) = 10 Or lipoka(0, gp_int) = 11 Or lipoka(0, gp_int) = 12 Then
                    ' circle variables x1 and y1 are the centre
                    x1 = lipod(0, gp_int)
                    y1 = lipod(1, gp_int)
                    ' For circles lipod(2) is the radius, so the four axis points bound the
                    ' circle. A centre of (5,5) with radius 2 gives 3 to 7 on both axes.
                    update_siza(x1 - lipod(2, gp_int), y1)
                    update_siza(x1, y1 - lipod(2, gp_int))
                    update_siza(x1 + lipod(2, gp_int), y1)
                    update_siza(x1, y1 + lipod(2, gp_int))
                End If
                If lipoka(0, gp_int) = 20 Or lipoka(0, gp_int) = 21 Or lipoka(0, gp_int) = 22 Or lipoka(0, gp_int) = 23 Then

                    update_siza(lipod(0, gp_int), lipod(1, gp_int))
                    update_siza(lipod(2, gp_int), lipod(3, gp_int))

                End If
                If lipoka(0, gp_int) = 30 Then

                    update_siza(lipod(0, gp_int), lipod(1, gp_int))

                End If

            End If
        Next gp_int

        ' A zero range is widened by 10 on each side; a single point at x = 4 gives -6 to 14.
        If load_map_x1 = load_map_x2 Then
            load_map_x1 -= 10
            load_map_x2 += 10
        End If

        If load_map_y1 = load_map_y2 Then
            load_map_y1 -= 10
            load_map_y2 += 10
        End If

    End Sub
    Friend Sub reset_unitz()

        ' This undoes the scaling of set_units on the item coordinates only; the extents are not
        ' divided.
        z1 = 1
        If load_orga_unit = 1000 Then z1 = 1000
        For gp_int = 0 To lipoo_total - 1
            ' CByte throws for a type code outside 0 to 255.
            gp_dx_byte1 = CByte(lipoka(0, gp_int))
            lipod(0, gp_int) = lipod(0, gp_int) / z1
            lipod(1, gp_int) = lipod(1, gp_int) / z1
            If gp_dx_byte1 = 10 Or gp_dx_byte1 = 11 Or gp_dx_byte1 = 12 Then
                lipod(2, gp_int) = lipod(2, gp_int) / z1
            End If
            If gp_dx_byte1 = 20 Or gp_dx_byte1 = 21 Or gp_dx_byte1 = 22 Or gp_dx_byte1 = 23 Then
                lipod(2, gp_int) = lipod(2, gp_int) / z1
                lipod(3, gp_int) = lipod(3, gp_int) / z1
                lipos(0, gp_int) = CSng(lipos(0, gp_int) / z1)
            End If
        Next gp_int
    End Sub
    Friend Sub set_units()

        ' loads in those points from dxf files as metres..
        ' and then changes them to mm or cm
        Dim osub As Double
        ' The unit choice follows whatever the extents hold, so set_limits needs to have filled
        ' them first.
        osub = load_map_x2 - load_map_x1
        If osub < load_map_y2 - load_map_y1 Then osub = load_map_y2 - load_map_y1
        ' A drawing 70 wide and 50 high gives osub 70 and unit 1000, so x2 = 70 becomes 70000. A
        ' span of 12000 keeps unit 1.
        If osub < 10000 Then
            load_orga_unit = 1000
        Else
            load_orga_unit = 1
        End If

        ' reset variables if load_orga_unit = 1000
        If load_orga_unit = 1000 Then
            load_map_x1 = load_map_x1 * 1000
            load_map_x2 = load_map_x2 * 1000
            load_map_y1 = load_map_y1 * 1000
            load_map_y2 = load_map_y2 * 1000
        End If

        z1 = 1
        If load_orga_unit = 1000 Then z1 = 1000

        For gp_int = 0 To lipoo_total - 1

            gp_dx_byte1 = CByte(lipoka(0, gp_int))

            ' Each call multiplies again, so running this twice without reset_unitz in between
            ' scales by 1000000. Insert lipos values are never scaled.
            lipod(0, gp_int) = lipod(0, gp_int) * z1
            lipod(1, gp_int) = lipod(1, gp_int) * z1

            If gp_dx_byte1 = 10 Or gp_dx_byte1 = 11 Or gp_dx_byte1 = 12 Then
                lipod(2, gp_int) = lipod(2, gp_int) * z1
            End If
            If gp_dx_byte1 = 20 Or gp_dx_byte1 = 21 Or gp_dx_byte1 = 22 Or gp_dx_byte1 = 23 Then
                lipod(2, gp_int) = lipod(2, gp_int) * z1
                lipod(3, gp_int) = lipod(3, gp_int) * z1
                lipos(0, gp_int) = CSng(lipos(0, gp_int) * z1)
            End If
        Next gp_int

    End Sub

    ''' <summary>
    ''' Rebuilds the screen bitmap from the saved s_bit and draws the selection rectangle over it.
    ''' s_bit must already exist, or DrawImage throws.
    ''' </summary>
    Private Sub dsp_cscrna()

        ' no action - called from in-pb resize
        If Me.WindowState = FormWindowState.Minimized Then Exit Sub
        ' set and display progress bar?
        set_progres(False, 0, " ", 0)

        ' Bitmap rejects a width or height of 0, which is why a minimized window leaves this
        ' method first.
        m_bit_height = pb_main.Height
        m_bit_width = pb_main.Width

        ' The old bitmap is disposed while pb_main still shows it, so the new one must be assigned
        ' to pb_main.Image before the next repaint.
        If m_bit IsNot Nothing Then m_bit.Dispose()
        If m_gra IsNot Nothing Then m_gra.Dispose()

        m_bit = New Bitmap(m_bit_width, m_bit_height)
        m_gra = Graphics.FromImage(m_bit)
        pb_main.Image = m_bit

        ' m_bit now exists
        ' copy from s_bit
        m_gra.DrawImage(s_bit, 0, 0)

        ' need to check if target map coordinates are set...
        If moge = 4 Or moge = 51 Or moge = 104 Then

            ' draw in target at 1 pixel line with
            sx1 = CSng(hold_view_xp)
            sy1 = CSng(hold_view_yp)
            sx2 = CSng(hold_sview_xp)
            sy2 = CSng(hold_sview_yp)
            Dim fab As Single
            ' The corners are swapped so that the width and height below are never negative,
            ' whichever way the rectangle was dragged.
            If sx1 > sx2 Then
                fab = sx1
                sx1 = sx2
                sx2 = fab
            End If
            If sy1 > sy2 Then
                fab = sy1
                sy1 = sy2
                sy2 = fab
            End If

            sx2 = sx2 - sx1
            sy2 = sy2 - sy1

            gp_pen.Width = 1
            If moge = 4 Then
                gp_pen.Color = Color.Green
            End If
            If moge = 104 Then
                gp_pen.Color = Color.Red
            End If
            If moge = 51 Then
                gp_pen.Color = Color.Red
            End If
            ' The rectangle is kept as position and size, not as two corners.
            rect_x = sx1
            rect_y = sy1
            rect_w = sx2
            rect_h = sy2

            m_gra.DrawRectangle(gp_pen, sx1, sy1, sx2, sy2)

        End If

        pb_main.Refresh()

    End Sub
    Private Sub copy_scrn()
        If s_bit IsNot Nothing Then s_bit.Dispose()
        If m_gra IsNot Nothing Then m_gra.Dispose()

        s_bit = New Bitmap(m_bit_width, m_bit_height)
        ' From here on m_gra draws on s_bit, not on m_bit, until a method that rebuilds m_bit
        ' gives it a new Graphics.
        m_gra = Graphics.FromImage(s_bit)
        m_gra.DrawImage(m_bit, 0, 0)
    End Sub
    Private Sub dsp_scrna(ByVal sabb As Short, ByVal fn As String)

        ' dsp variation - sabb 1 drag pointer in, 2 doagle, 3 normal, 4 reset
        ' leave fn as "" unless 1 or 2

        If Me.WindowState = FormWindowState.Minimized Then Exit Sub

        ' Keeps p3 in the bottom right corner of pb_main with a 2 pixel margin.
        p3.Left = (pb_main.Left + pb_main.Width) - (p3.Width + 2)
        p3.Top = (pb_main.Top + pb_main.Height) - (p3.Height + 2)

        ' With no items, this only shows a blank canvas and clears the label.
        If lipoo_total = 0 Then

            ' the following code draws on the bitmap canvas
            ' m_gra is associated with m_bit
            ' no action - called from in-pb resize
            If m_bit IsNot Nothing Then m_bit.Dispose()
            If m_gra IsNot Nothing Then m_gra.Dispose()

            m_bit = New Bitmap(pb_main.Width, pb_main.Height)
            m_gra = Graphics.FromImage(m_bit)

            pb_main.Image = m_bit

            m_gra.Clear(Color.WhiteSmoke)
            pb_main.Refresh()
            Me.plab.Text = ""

            Exit Sub
        End If


        ' see if we are already running this, if so get out
        run_stata = 1
        ' The request is recorded before the busy test, so a call made during a draw leaves the
        ' newest view in run_vx, run_vy and run_vz.
        run_vx = CSng(pview_x)
        run_vy = CSng(pview_y)
        run_vz = CSng(pzoom_rate)
        If map_running Then
            Exit Sub
        End If

        ' The loop runs again only when run_stata has been set back to 1 during dspar; 0 or 2 ends
        ' it. Modes other than 0 and 4 always make a single pass.
        Do Until run_stata = 0 Or run_stata = 2
            ' is this slow or fast?
            view_xx = run_vx
            view_yy = run_vy
            zoom_rrate = run_vz
            run_stata = 0

            ' With hlent checked, mode 0 is drawn as mode 4.
            If Me.hlent.Checked = True And sabb = 0 Then
                ' just use layers check
                dspar(4, fn)
            Else
                dspar(sabb, fn)
            End If

            ' if run_stata = 1 then somthing new
            ' automatically default again
            If sabb = 0 Or sabb = 4 Then
                ' changed due to change in zero value for button in dsp_zall
            Else
                Exit Do
            End If

        Loop

    End Sub

    ' display met
    Private Sub show_met(ByVal dx As Byte)
        ' used by set_clear_screen and dsp_scrna
        ' shows version and met when drwing nothing

        Me.Text = "ValbeFen Plan Builder V" & version
        ' The unit and the file tags are shown only when dx is 0; any other value shows the name
        ' and version alone.
        If dx = 0 Then
            Me.Text = Me.Text & "  1 AutoCAD Unit = " & load_orga_unit & "mm"
            If dxf_tag <> "" Then Me.Text = Me.Text & "   " & dxf_tag
            If pbs_tag <> "" Then Me.Text = Me.Text & "   " & pbs_tag
        End If

    End Sub
    Private Sub set_clear_scr(ByVal ik As Boolean)

        ' same as setup_map
        m_bit_height = pb_main.Height
        m_bit_width = pb_main.Width
        ' the following code draws on the bitmap canvas
        ' m_gra is associated with m_bit
        ' no action - called from in-pb resize
        If m_bit IsNot Nothing Then m_bit.Dispose()
        If m_gra IsNot Nothing Then m_gra.Dispose()

        m_bit = New Bitmap(m_bit_width, m_bit_height)
        m_gra = Graphics.FromImage(m_bit)

        pb_main.Image = m_bit

        m_gra.Clear(Color.WhiteSmoke)

        ' When ik is True, the second call replaces this title with the name and version alone.
        show_met(0)
        If ik = True Then
            show_met(1)
            Me.plab.Text = ""
            Me.llab.Text = ""
            plab.Refresh()
            llab.Refresh()
            pb_main.Refresh()
        End If

    End Sub

End Class
