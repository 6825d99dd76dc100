' Draws, erases, counts and exports the entity stack, which is held in parallel arrays indexed by
' entity number up to lipoo_total. lipoka holds each entity's type and layer indexes, lipod its
' coordinates and lipos further single values. dspar walks the stack once (twice for mode 4),
' applies the layer checkbox filters, and hands each entity to do_an_enta, which acts by mode:
' draw, blank, erase, reload, count or write a binary record through the shared xw writer.
' save_pb_file writes the same arrays as text, sort_staka reorders them by type through do_swop,
' and the range checks report or delete out-of-range entities. dspar guards against re-entry with
' map_running because its loop calls Application.DoEvents while form fields such as gp_int, via
' and the tota_ counters are in use.
Imports System.IO

Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' Mode sabba selects the action. Besides the listed modes, 2 writes an AQF binary file to path
    ''' gn, which is used only in that mode. Mode 4 makes two passes: the first hands each entity's
    ''' region to draw_reg, then sabba is switched to 0 and the second pass draws.
    ''' </summary>
    Private Sub dspar(ByVal sabba As Short, ByVal gn As String)
        ' Draws map - various options
        ' 0=plan n  4 = blank for biggus print 5 = erase entities 6 = reload as blue
        ' 9=read pb file to count stats!

        Dim dc As Integer = 250

        ' Re-entry guard: the loop below calls Application.DoEvents, so a UI event could otherwise
        ' start a second walk over the same shared fields mid-pass.
        If map_running = True Then
            Return
        End If
        If notyeti = True Then
            Return
        End If
        set_progres(False, 0, " ", 0)
        ' This returns before map_running is set, so a minimized window leaves no stale lock.
        If Me.WindowState = FormWindowState.Minimized Then
            Return
        End If
        map_running = True
        ' Per-pass counters incremented by do_an_enta; the _c_ ones count entities whose layer is
        ' listed in tcent.
        tota_linez = 0
        tota_circlez = 0
        tota_pointz = 0
        tota_inserts = 0
        tota_c_circlez = 0
        tota_c_pointz = 0
        tota_c_inserts = 0
        ' Mode 9 rebuilds pre_count from zero; its value is set at the end from the counters.
        If sabba = 9 Then
            pre_count = 0
        End If

        Dim cvb As Short, cvbi As Short
        If sabba = 0 Or sabba = 4 Then  ' ... is a clear request ?
            set_clear_scr(False)
            ' An all-zero extent means no map is loaded, so the lock is released before returning.
            If load_map_x1 = 0 And load_map_y1 = 0 And load_map_x2 = 0 And load_map_y2 = 0 Then
                plab.Text = ""
                plab.Refresh()
                map_running = False
                Return
            End If
        End If
        If sabba = 2 Or sabba = 9 Then
            set_progres(True, lipoo_total, "Building ArborTrail AQF File", 0)
        End If
        ' AQF header: the id, two x1 values, load_orga_unit, twelve more x1 values, then
        ' pre_count. x1 is zeroed first, so only its declared type decides the width of the
        ' padding. pre_count comes from the last mode 9 run, so that run must come first for the
        ' header count to match the records that follow.
        If sabba = 2 Then
            x1 = 0
            ' FileMode.Create replaces any existing file at gn.
            xw = New BinaryWriter(File.Open(gn, FileMode.Create))
            xw.Write(aqf_file_id)
            xw.Write(x1)
            xw.Write(x1)
            xw.Write(load_orga_unit)
            xw.Write(x1)
            xw.Write(x1)
            xw.Write(x1)
            xw.Write(x1)
            xw.Write(x1)
            xw.Write(x1)
            xw.Write(x1)
            xw.Write(x1)
            xw.Write(x1)
            xw.Write(x1)
            xw.Write(x1)
            xw.Write(x1)
            xw.Write(pre_count)
        End If
        plab.ForeColor = Color.White
        plab.BackColor = Color.Red
        llab.Text = ""
        ' show important selected layer
        If rtf.SelectedIndex >= 0 Then
            llab.Text = llab.Text & nlayers(rtf.SelectedIndex) & nl
            llab.Text = llab.Text & "Entities: " & nlayers_count(rtf.SelectedIndex)
        End If

        ' World to screen: subtract the view centre, divide by the zoom, then offset by half the
        ' bitmap size. For example, load_map_x1 = 1000, view_xx = 900, zoom_rrate = 2 and
        ' m_bit_width = 800 give 50 + 400 = 450.
        sx1 = ((load_map_x1 - view_xx) / zoom_rrate)
        sy1 = ((load_map_y1 - view_yy) / zoom_rrate)
        sx1 = sx1 + m_bit_width / 2
        sy1 = sy1 + m_bit_height / 2
        sx2 = ((load_map_x2 - view_xx) / zoom_rrate)
        sy2 = ((load_map_y2 - view_yy) / zoom_rrate)
        sx2 = sx2 + m_bit_width / 2
        sy2 = sy2 + m_bit_height / 2
        ' From here sx2 and sy2 hold the extent's width and height in pixels, as FillRectangle
        ' expects, not its far corner.
        sx2 = sx2 - sx1
        sy2 = sy2 - sy1

        last_widdy = sx2
        If sabba = 0 Or sabba = 4 Then
            ' Clears the loaded extent to white; in mode 4 this happens once, before the blanking
            ' pass.
            m_gra.FillRectangle(Brushes.White, sx1, sy1, sx2, sy2)
        End If
        ' scroll_rate is a quarter of the bitmap width in world units; width 800 at zoom 2 gives
        ' 800/2*2/2 = 400.
        scroll_rate = (m_bit_width / 2 * zoom_rrate) / 2
        cvb = 1
        If sabba = 4 Or sabba = 5 Or sabba = 6 Then
            plab.Text = "Processing..."
            plab.Refresh()
            If sabba = 4 Then
                cvb = 2
            End If
        End If
        For cvbi = 0 To cvb - 1
            For gp_int = 0 To lipoo_total - 1
                via = False
                ' do a layer display check here
                If lipoka(1, gp_int) >= 0 Then
                    ' Does it have a entity ?
                    If rtf.GetItemChecked(lipoka(1, gp_int)) = True Then
                        ' Is this layer on ?
                        If lipoka(3, gp_int) >= 0 Then
                            If rtf.GetItemChecked(lipoka(3, gp_int)) = True Then
                                do_an_enta(sabba, gp_int)    ' attrib layer is off ?
                            End If
                        Else
                            do_an_enta(sabba, gp_int)   ' no attrib 
                        End If
                    End If
                End If
                If sabba = 0 Or sabba = 4 Or sabba = 5 Or sabba = 6 Then
                    ' The display modes keep the UI responsive and let a non-zero run_stata end
                    ' the current pass early; modes 2 and 9 do neither.
                    Application.DoEvents()
                    If run_stata <> 0 Then
                        Exit For
                    End If
                    ' Label refresh throttle: it fires when gp_int is a multiple of dc, after
                    ' which dc grows by 500, capped at 4000. Starting from 250, it fires at 0 (dc
                    ' becomes 750), then 750 (1250), 1250 (1750), 1750, and so on, and finally
                    ' every 4000.
                    If Int((gp_int / dc)) * dc = gp_int Then
                        dc = dc + 500
                        If dc > 4000 Then
                            dc = 4000
                        End If
                        plab.Text = gp_int & "/" & lipoo_total
                        pb_main.Refresh()
                    End If
                End If
                ' Export and count modes step dc once per entity and report when it passes 5000.
                ' Since dc starts at 250, the first report comes after 4751 entities and each
                ' later one after 5001.
                If sabba = 2 Or sabba = 9 Then
                    dc = dc + 1
                    If dc > 5000 Then
                        dc = 0
                        progress_it(gp_int)
                    End If
                End If
            Next
            ' Switches the second pass of mode 4 from blanking to drawing.
            If sabba = 4 Then
                pb_main.Refresh()
                sabba = 0
            End If
        Next
        ' Writes a trailing byte after the records and closes the writer, which is opened only in
        ' mode 2.
        If sabba = 2 Then
            gp_byte = 77
            xw.Write(gp_byte)
            xw.Close()
        End If
        If sabba = 9 Then
            ' This sum equals the number of entity records a mode 2 run with the same filters
            ' writes. Both modes skip the same entities, and both count or write inserts only when
            ' via is set.
            pre_count = tota_linez + tota_circlez + tota_pointz + tota_inserts
        End If
        plab.Text = ""
        dsp_olab()
        plab.BackColor = Color.White
        plab.ForeColor = Color.Black
        pb_main.Refresh()
        set_progres(False, 0, " ", 0)
        map_running = False
        pb_main.Focus()
    End Sub

    ''' <summary>
    ''' Enables or disables pb_main together with p2 and ms.
    ''' </summary>
    Private Sub disableit(ByVal jun As Boolean)
        pb_main.Enabled = jun
        p2.Enabled = jun
        ms.Enabled = jun
    End Sub

    ''' <summary>
    ''' Writes the stack as line-based text: an eleven-line header, a record for each line, circle,
    ''' insert or point entity, then the layer list and the tcent list, closed by ENDSTAK. Each
    ''' record is a type tag, letter-prefixed values and END. The function returns True whenever it
    ''' completes; an exception from File.Open propagates to the caller.
    ''' </summary>
    Friend Function save_pb_file(ByVal cux As String) As Boolean
        ' saves plan builder file
        set_progres(True, lipoo_total, "Saving Plan Builder File", 0)
        Dim acount As Short = 0
        sw = New StreamWriter(File.Open(cux, FileMode.Create))
        sw.WriteLine(psx_file_id)
        sw.WriteLine(0)
        sw.WriteLine(load_orga_unit) ' orig
        ' This count is lipoo_total, the whole stack, while entities of other types, including
        ' ones invalidated to type 0, produce no record.
        sw.WriteLine(lipoo_total)
        sw.WriteLine(0) ' original
        sw.WriteLine(load_map_x1)
        sw.WriteLine(load_map_x2)
        sw.WriteLine(load_map_y1)
        sw.WriteLine(load_map_y2)
        sw.WriteLine(0)
        sw.WriteLine(0)
        For gp_int = 0 To lipoo_total - 1
            cas1_short = lipoka(0, gp_int)
            If cas1_short = 20 Or cas1_short = 21 Or cas1_short = 22 Or cas1_short = 23 Then
                If cas1_short = 20 Then
                    sw.WriteLine("LINE(L)")
                End If
                If cas1_short = 21 Then
                    sw.WriteLine("LINE(E)")
                End If
                If cas1_short = 22 Then
                    sw.WriteLine("LINE(A)")
                End If
                If cas1_short = 23 Then
                    sw.WriteLine("LINE(P)")
                End If
                ' Fields: L is the layer index, X is lipoka(2), Q is the attribute layer index, A
                ' to D are the two endpoints, and E is lipos(0).
                sw.WriteLine("L" & lipoka(1, gp_int))
                sw.WriteLine("X" & lipoka(2, gp_int))
                sw.WriteLine("Q" & lipoka(3, gp_int))
                sw.WriteLine("A" & lipod(0, gp_int))
                sw.WriteLine("B" & lipod(1, gp_int))
                sw.WriteLine("C" & lipod(2, gp_int))
                sw.WriteLine("D" & lipod(3, gp_int))
                sw.WriteLine("E" & lipos(0, gp_int))
                sw.WriteLine("END")
            End If
            If cas1_short = 10 Or cas1_short = 11 Or cas1_short = 12 Then
                If cas1_short = 10 Then
                    sw.WriteLine("CIRCLE(C)")
                End If
                If cas1_short = 11 Then
                    sw.WriteLine("CIRCLE(E)")
                End If
                If cas1_short = 12 Then
                    sw.WriteLine("CIRCLE(P)")
                End If
                ' Circles store the centre in A and B and the radius in C.
                sw.WriteLine("L" & lipoka(1, gp_int))
                sw.WriteLine("X" & lipoka(2, gp_int))
                sw.WriteLine("Q" & lipoka(3, gp_int))
                sw.WriteLine("A" & lipod(0, gp_int))
                sw.WriteLine("B" & lipod(1, gp_int))
                sw.WriteLine("C" & lipod(2, gp_int))
                sw.WriteLine("END")
            End If
            If cas1_short = 50 Then
                If cas1_short = 50 Then
                    sw.WriteLine("INSERT(B)")
                End If
                ' Insert fields use a different order from the other records, with Q between U and
                ' V, so a reader must follow this exact sequence.
                sw.WriteLine("L" & lipoka(1, gp_int))
                sw.WriteLine("X" & lipoka(2, gp_int))
                sw.WriteLine("A" & lipod(0, gp_int))
                sw.WriteLine("B" & lipod(1, gp_int))
                sw.WriteLine("U" & lipod(2, gp_int))
                sw.WriteLine("Q" & lipoka(3, gp_int))
                sw.WriteLine("V" & lipod(3, gp_int))
                sw.WriteLine("W" & lipos(0, gp_int))
                sw.WriteLine("Y" & lipos(1, gp_int))
                sw.WriteLine("END")
            End If
            If cas1_short = 30 Then
                If cas1_short = 30 Then
                    sw.WriteLine("POINT(P)")
                End If
                ' Points store only the layer indexes and the A/B position.
                sw.WriteLine("L" & lipoka(1, gp_int))
                sw.WriteLine("X" & lipoka(2, gp_int))
                sw.WriteLine("Q" & lipoka(3, gp_int))
                sw.WriteLine("A" & lipod(0, gp_int))
                sw.WriteLine("B" & lipod(1, gp_int))
                sw.WriteLine("END")
            End If

            ' Progress is reported every 21 entities: acount counts from 1 to 21, then resets.
            acount = acount + 1
            If acount > 20 Then
                acount = 0
                progress_it(gp_int)
            End If
        Next
        ' Layer section: a K count, then for each layer its name, its nlayers_stata value and its
        ' entity count.
        sw.WriteLine("K" & total_nlayers)
        If total_nlayers <> 0 Then
            For gp_int = 0 To total_nlayers - 1
                sw.WriteLine("LAYER")
                sw.WriteLine("M" & nlayers(gp_int))
                sw.WriteLine("N" & nlayers_stata(gp_int))
                sw.WriteLine("O" & nlayers_count(gp_int))
                sw.WriteLine("END")
            Next
        End If
        ' Names from tcent, the list that isit checks when do_an_enta sets via.
        sw.WriteLine("P" & tcent.Items.Count)
        If tcent.Items.Count <> 0 Then
            For gp_int = 0 To tcent.Items.Count - 1
                sw.WriteLine("CLAYER")
                sw.WriteLine("M" & tcent.Items(gp_int))
                sw.WriteLine("END")
            Next
        End If

        sw.WriteLine("ENDSTAK")
        sw.Close()
        set_progres(False, 0, " ", 0)
        Return True
    End Function

    ''' <summary>
    ''' Handles entity gp_mint for dspar's mode sabba. Early returns drop types disabled by igelli,
    ''' igellic and igarc. When odsl is checked, they also drop any entity whose layer and attribute
    ''' layer both differ from the rtf selection. via marks entities whose layer name appears in
    ''' tcent; it changes the drawn symbol and the AQF id byte, and for inserts it decides whether
    ''' they are counted or written at all.
    ''' </summary>
    Private Sub do_an_enta(ByVal sabba As Short, ByVal gp_mint As Integer)
        cas1_short = lipoka(0, gp_mint) ' 10=circle 11=elev 12=point
        ' 19 = splined text   20=line layer 21=elev 22=archi 23=pillar 30=point
        ' 40 = tree point 50 = inserted block
        If igelli.Checked = True And cas1_short = 21 Then
            Return
        End If
        If igellic.Checked = True And cas1_short = 11 Then
            Return
        End If
        If igarc.Checked = True And cas1_short = 22 Then
            Return
        End If
        ' Pen colour is gray by default and blue for inserts. It is red when the entity's layer or
        ' attribute layer is the one selected in rtf.
        via = False
        gp_pen.Color = Color.Gray
        If cas1_short = 50 Then
            gp_pen.Color = Color.Blue
        End If
        gp_pen.Width = 1
        If rtf.SelectedIndex >= 0 Then
            ' assigned to a layer
            If rtf.SelectedIndex = lipoka(1, gp_mint) Then
                gp_pen.Color = Color.Red
            Else
                If lipoka(3, gp_mint) >= 0 Then ' has a best layer ?
                    If rtf.SelectedIndex = lipoka(3, gp_mint) Then ' best layer ?
                        gp_pen.Color = Color.Red
                    Else
                        If odsl.Checked = True Then
                            Return ' on screen disp selected only
                        End If
                    End If
                Else
                    If odsl.Checked = True Then
                        Return ' on screen disp selected only
                    End If
                End If
            End If
        Else
            If odsl.Checked = True Then ' nothing selected in layers lbox
                Return
            End If

        End If

        ' Lines ignore via and are drawn as segments from (lipod 0, 1) to (lipod 2, 3).
        If cas1_short = 20 Or cas1_short = 21 Or cas1_short = 22 Or cas1_short = 23 Then   ' line
            px1 = lipod(0, gp_mint)
            py1 = lipod(1, gp_mint)
            px2 = lipod(2, gp_mint) ' die1
            py2 = lipod(3, gp_mint) ' die2

            ' Record: an id byte, then four doubles.
            If sabba = 2 Then
                gp_byte = 1
                xw.Write(gp_byte) ' id
                gp_double = lipod(0, gp_mint)
                xw.Write(gp_double)
                gp_double = lipod(1, gp_mint)
                xw.Write(gp_double)
                gp_double = lipod(2, gp_mint)
                xw.Write(gp_double)
                gp_double = lipod(3, gp_mint)
                xw.Write(gp_double)
            End If
            If sabba = 9 Then   ' pre-count id endstaks
                tota_linez = tota_linez + 1
                Return
            End If
            If sabba = 0 Then '   draw
                draw_lina(0, px1, py1, px2, py2, 0)
                tota_linez = tota_linez + 1
            End If
            ' A successful erase sets the type to 0. That matches none of the type branches here
            ' or in save_pb_file, so later passes and saves skip the entity.
            If sabba = 5 Then
                ' erase
                If draw_lina(1, px1, py1, px2, py2, 0) = True Then ' success
                    lipoka(0, gp_mint) = 0 ' invalidate
                    erase_l_count = erase_l_count + 1
                    Return
                End If
            Else
                ' Mode 4 hands the endpoints to draw_reg and returns before any drawing.
                If sabba = 4 Then ' blank
                    draw_reg(px1, py1, px2, py2)
                    Return
                Else
                    If sabba = 6 Then ' reload
                        If draw_lina(2, px1, py1, px2, py2, 0) = True Then
                            Return
                        End If
                    End If
                End If
            End If
        Else
            ' if line do *NOT* draw complex entity line!
            If cas1_short = 50 Then ' insert w scale
                ' check layer
                If lipoka(1, gp_mint) >= 0 Then
                    ' via is set only when the layer index is valid and its rtf entry equals an
                    ' entry in tcent.
                    If tcent.Items.Count <> 0 Then   ' do we have checked layers
                        If isit(lipoka(1, gp_mint)) = True Then
                            via = True
                            ' draw centre circle
                        End If
                    End If
                End If
                ' do block base layer
                px1 = lipod(0, gp_mint)
                py1 = lipod(1, gp_mint)

                ' Erase and reload act on the insert's base point only.
                If sabba = 5 Then
                    If draw_block_cen(1, px1, py1) = True Then
                        lipoka(0, gp_mint) = 0
                        erase_b_count = erase_b_count + 1
                        Return
                    End If
                Else
                    ' Mode 9 counts inserts only when via is set, matching mode 2, which writes
                    ' records only for those inserts.
                    If sabba = 9 Then ' pre-count dxf only
                        If via = True Then
                            tota_inserts = tota_inserts + 1
                        End If
                        Return
                    Else
                        If sabba = 2 Then
                            If via = True Then
                                gp_byte = 50
                                xw.Write(gp_byte) ' id
                                gp_double = lipod(0, gp_mint)
                                xw.Write(gp_double)
                                gp_double = lipod(1, gp_mint)
                                xw.Write(gp_double)
                            End If
                        End If
                    End If
                End If
                ' Mode 4 returns here, so inserts are never passed to draw_reg.
                If sabba = 4 Then
                    Return
                End If
                If sabba = 6 Then
                    If draw_block_cen(2, px1, py1) = True Then
                        Return
                    End If
                Else
                    ' In mode 0, via inserts get the tree symbol unless hcm is checked, in which
                    ' case nothing is drawn or counted. Other inserts are drawn as blocks and
                    ' counted in tota_inserts.
                    If sabba = 0 Then
                        If via = True Then
                            If hcm.Checked = False Then
                                draw_tree_symbola(px1, py1)
                                tota_c_inserts = tota_c_inserts + 1
                            End If
                        Else
                            tota_inserts = tota_inserts + 1
                            draw_block_cen(0, px1, py1) ' draw for real
                        End If
                        Return
                    End If
                End If
            Else
                If cas1_short = 30 Then ' point trees with layers exc mistl,lbump,shru & mark points
                    ' mark check
                    If lipoka(1, gp_mint) >= 0 Then
                        If tcent.Items.Count <> 0 Then
                            If isit(lipoka(1, gp_mint)) = True Then
                                via = True
                            End If
                        End If
                    End If
                    px1 = lipod(0, gp_mint)
                    py1 = lipod(1, gp_mint)
                    ' The id byte differs for via points; the record is the id plus two doubles.
                    If sabba = 2 Then
                        gp_byte = 4
                        If via = True Then
                            gp_byte = 40 ' tree
                        End If
                        xw.Write(gp_byte) ' id
                        gp_double = lipod(0, gp_mint)
                        xw.Write(gp_double)
                        gp_double = lipod(1, gp_mint)
                        xw.Write(gp_double)
                    End If
                    If sabba = 5 Then       ' erase
                        If draw_pointa(1, px1, py1) = True Then ' success
                            lipoka(0, gp_mint) = 0 ' invalidate
                            erase_p_count = erase_p_count + 1
                            Return
                        End If
                    Else
                        If sabba = 4 Then ' blank
                            ' The region passed for a point is a square extending 5 units each way
                            ' around it.
                            draw_reg(px1 - 5, py1 - 5, px1 + 5, py1 + 5)
                            Return
                        Else
                            If sabba = 6 Then       ' reload
                                If draw_pointa(2, px1, py1) = True Then
                                    Return
                                End If
                            Else
                                If sabba = 9 Then
                                    tota_pointz = tota_pointz + 1
                                    Return
                                Else
                                    If sabba = 0 Then
                                        ' A via point gets the tree symbol and still gets the
                                        ' point mark below; only its counter differs.
                                        If via = True Then
                                            draw_tree_symbola(px1, py1)
                                            tota_c_pointz = tota_c_pointz + 1
                                        Else
                                            tota_pointz = tota_pointz + 1
                                        End If
                                        draw_pointa(0, px1, py1)
                                        Return
                                    End If
                                End If
                            End If
                        End If
                    End If
                Else
                    If cas1_short = 10 Or cas1_short = 11 Or cas1_short = 12 Then   ' do circle
                        If lipoka(1, gp_mint) >= 0 Then
                            If tcent.Items.Count <> 0 Then ' centre mark
                                If isit(lipoka(1, gp_mint)) = True Then
                                    via = True
                                End If
                            End If
                        End If
                        ' For circles, lipod(2) is the radius, kept in px2.
                        px2 = lipod(2, gp_mint) ' rad
                        px1 = lipod(0, gp_mint)
                        py1 = lipod(1, gp_mint)
                        ' Record: an id byte (changed when via is set), then the centre and radius
                        ' as doubles.
                        If sabba = 2 Then
                            gp_byte = 2 ' circle
                            If via = True Then
                                gp_byte = 20 ' tree (a)
                            End If
                            xw.Write(gp_byte) ' id
                            gp_double = lipod(0, gp_mint)
                            xw.Write(gp_double)
                            gp_double = lipod(1, gp_mint)
                            xw.Write(gp_double)
                            gp_double = lipod(2, gp_mint)
                            xw.Write(gp_double)
                        End If
                        If sabba = 4 Then   ' blank
                            ' The square spans centre ± radius; for example, centre (10, 20) with
                            ' radius 3 gives (7, 17) to (13, 23).
                            draw_reg(px1 - px2, py1 - px2, px1 + px2, py1 + px2)
                            Return
                        Else
                            If sabba = 5 Then       ' erase
                                If draw_circlea(1, px1, py1, px2) = True Then ' success
                                    lipoka(0, gp_mint) = 0 ' invalidate
                                    erase_c_count = erase_c_count + 1
                                    Return
                                End If
                            Else
                                If sabba = 6 Then       ' reload
                                    If draw_circlea(2, px1, py1, px2) = True Then
                                        Return
                                    End If
                                Else
                                    If sabba = 9 Then
                                        tota_circlez = tota_circlez + 1
                                        Return
                                    Else
                                        If sabba = 0 Then      ' draw normal
                                            ' Every circle is drawn; via adds the tree symbol at
                                            ' its centre.
                                            draw_circlea(0, px1, py1, px2)
                                            If via = True Then
                                                draw_tree_symbola(px1, py1)
                                                tota_c_circlez = tota_c_circlez + 1
                                            Else
                                                tota_circlez = tota_circlez + 1
                                            End If
                                            Return
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Formats a byte count as whole kilobytes of 1000 bytes, floored and at least 1, with a
    ''' thousands comma above 999. For example, 1,234,567 gives 1234, shown as "1,234 KB", and 500
    ''' floors to 0 and is raised to "1 KB". Format "000" keeps inner zeros, so 1,005,000 gives
    ''' "1,005 KB".
    ''' </summary>
    Private Function get_kb(ByVal gv As Integer) As String
        gv = Int(gv / 1000)
        If gv < 1 Then
            gv = 1
        End If
        If gv > 999 Then
            get_kb = Int(gv / 1000) & "," & Format(gv - Int(gv / 1000) * 1000, "000") & " KB"
        Else
            get_kb = gv & " KB"
        End If
    End Function

    ''' <summary>
    ''' Returns True when the rtf entry at index nb equals any tcent entry. It is a linear scan, so
    ''' the cost grows with the size of tcent for every entity checked.
    ''' </summary>
    Private Function isit(ByVal nb As Short) As Boolean
        If tcent.Items.Count = 0 Then
            Return False
        End If
        For ti As Short = 0 To tcent.Items.Count - 1
            If tcent.Items(ti) = rtf.Items(nb) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns True only when the points differ by under 100 on both axes, which is a square test,
    ''' not a distance. So (0,0) and (99,99) pass although they are about 140 apart, while (0,0) and
    ''' (100,0) fail.
    ''' </summary>
    Private Function chk_prox(ByVal xx1 As Double, ByVal yy1 As Double, ByVal xx2 As Double, ByVal yy2 As Double) As Boolean
        xx1 = Math.Abs(xx2 - xx1)
        yy1 = Math.Abs(yy2 - yy1)
        If xx1 < 1.0 * 100 And yy1 < 1.0 * 100 Then    ' 100 metre swop
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Swaps every field of entity fu with entity gp_int: four lipoka values, two lipos values and
    ''' four lipod values. The other index is the shared gp_int field, so this must be called from
    ''' loops that set gp_int, as sort_staka's loops do. gp_dubar holds each value in between and is
    ''' converted back with CShort or CSng.
    ''' </summary>
    Private Sub do_swop(ByVal fu As Int32)
        For gp_int3 = 0 To 3
            gp_dubar = lipoka(gp_int3, gp_int)
            lipoka(gp_int3, gp_int) = lipoka(gp_int3, fu)
            lipoka(gp_int3, fu) = CShort(gp_dubar)
        Next
        For gp_int3 = 0 To 1
            gp_dubar = lipos(gp_int3, gp_int)
            lipos(gp_int3, gp_int) = lipos(gp_int3, fu)
            lipos(gp_int3, fu) = CSng(gp_dubar)
        Next
        For gp_int3 = 0 To 3
            gp_dubar = lipod(gp_int3, gp_int)
            lipod(gp_int3, gp_int) = lipod(gp_int3, fu)
            lipod(gp_int3, fu) = gp_dubar
        Next
    End Sub

    ''' <summary>
    ''' Four passes each move wanted entities to the front of the unsorted part. Each pass scans
    ''' positions in order; where a position does not yet hold a wanted type, the next wanted entity
    ''' after it is swapped in. Later passes treat earlier types as already placed. Cost is
    ''' quadratic: once a pass runs out of wanted entities, each remaining position still scans to
    ''' the end. Returns False in every case.
    ''' </summary>
    Friend Function sort_staka()
        'sort by entity type
        ' circles first then points then inserts then lines/text by priority

        tp = "Optimizing Entity Stack (" & lipoo_total & _
                                   " entities)" & nl
        If lipoo_total > 40000 Then
            tp = tp & "Please Wait - This process may take a few minutes and the" & nl
            tp = tp & "program may appear to be not-responding during the process." & nl
            tp = tp & "TIP: To save time, once converted, you can Save this file as a PB format file."
        End If
        ' The progress range is four times the stack, one quarter per pass. Each pass offsets its
        ' index by lipoo_total times its pass number and reports every 100 positions.
        set_progres(True, lipoo_total * 4, tp, 0)
        Dim gv As Int32
        ' A stack of 0 or 1 entities needs no sorting.
        If lipoo_total > 1 Then

            ' first circles
            For gp_int = 0 To lipoo_total - 2
                If lipoka(0, gp_int) = 10 Or lipoka(0, gp_int) = 11 Or lipoka(0, gp_int) = 12 Then
                    'yep is a circle
                Else
                    For gp_int2 = gp_int + 1 To lipoo_total - 1
                        If lipoka(0, gp_int2) = 10 Or lipoka(0, gp_int2) = 11 Or lipoka(0, gp_int2) = 12 Then
                            do_swop(gp_int2)
                            Exit For
                        End If
                    Next
                End If
                If Int(gp_int / 100) * 100 = gp_int Then
                    progress_it(gp_int)
                End If
            Next
            ' point elements now
            For gp_int = 0 To lipoo_total - 2
                ' Types 10 to 12 and 30 count as placed; otherwise the next type 30 is pulled
                ' forward.
                If lipoka(0, gp_int) = 30 Or lipoka(0, gp_int) = 10 Or lipoka(0, gp_int) = 11 Or lipoka(0, gp_int) = 12 Then
                    'yep is a circle / point already sorted
                Else
                    For gp_int2 = gp_int + 1 To lipoo_total - 1
                        If lipoka(0, gp_int2) = 30 Then
                            do_swop(gp_int2)
                            Exit For
                        End If
                    Next
                End If
                If Int((lipoo_total + gp_int) / 100) * 100 = lipoo_total + gp_int Then
                    progress_it(lipoo_total + gp_int)
                End If
            Next
            ' block inserts
            For gp_int = 0 To lipoo_total - 2
                ' Types 5 and 50 are both treated as inserts here, while save_pb_file and
                ' do_an_enta handle only 50.
                If lipoka(0, gp_int) = 30 Or lipoka(0, gp_int) = 10 Or lipoka(0, gp_int) = 11 Or lipoka(0, gp_int) = 12 Or lipoka(0, gp_int) = 5 Or lipoka(0, gp_int) = 50 Then
                    'yep is sorted as above
                Else
                    For gp_int2 = gp_int + 1 To lipoo_total - 1
                        If lipoka(0, gp_int2) = 5 Or lipoka(0, gp_int2) = 50 Then
                            do_swop(gp_int2)
                            Exit For
                        End If
                    Next
                End If
                If Int((lipoo_total + lipoo_total + gp_int) / 100) * 100 = lipoo_total + lipoo_total + gp_int Then
                    progress_it(lipoo_total + lipoo_total + gp_int)
                End If
            Next
            ' the rest of them - last
            For gp_int = 0 To lipoo_total - 2
                ' Selection sort on line types: among line entities from gp_int onward, the one
                ' with the largest lipos(0) is swapped into gp_int, so the lines end in descending
                ' lipos(0) order. For example, 1, 5, 3 becomes 5, 3, 1. The strict < keeps the
                ' earliest of equal values, and when gp_int already holds the largest, do_swop
                ' swaps it with itself. Positions holding other types stay in place.
                If lipoka(0, gp_int) = 20 Or lipoka(0, gp_int) = 21 Or lipoka(0, gp_int) = 22 Or lipoka(0, gp_int) = 23 Then
                    gv = gp_int
                    For gp_int2 = gp_int + 1 To lipoo_total - 1
                        If lipoka(0, gp_int2) = 20 Or lipoka(0, gp_int2) = 21 Or lipoka(0, gp_int2) = 22 Or lipoka(0, gp_int2) = 23 Then
                            If lipos(0, gv) < lipos(0, gp_int2) Then
                                gv = gp_int2
                            End If
                        End If
                    Next
                    do_swop(gv)
                End If
                If Int((lipoo_total + lipoo_total + lipoo_total + gp_int) / 100) * 100 = lipoo_total + lipoo_total + lipoo_total + gp_int Then
                    progress_it(lipoo_total + lipoo_total + lipoo_total + gp_int)
                End If
            Next
        End If
        set_progres(False, 0, " ", 0)
        Return False
    End Function

    ''' <summary>
    ''' Returns 0 for an empty stack and 1 otherwise. scabb_ins returns a count that is shown as
    ''' removed inserts, and remove_empty runs only when that count is non-zero.
    ''' </summary>
    Friend Function chk_insert_range() As Short
        ' checks inserts for out of range values
        Dim fr As Integer
        If lipoo_total <= 0 Then
            Return 0 ' nothing 
        End If
        ' first remove inserts beyond range
        fr = scabb_ins()
        If fr <> 0 Then
            MsgBox(fr & " Block Insert positions removed as out of range!", MsgBoxStyle.Exclamation, "Block Insert Range Check")
            remove_empty()
        End If
        Return 1
    End Function

    ''' <summary>
    ''' Returns 0 when the stack is empty or scabb(False) reports nothing, -1 when the user is only
    ''' warned or declines, and 1 after scabb(True) and remove_empty have run.
    ''' </summary>
    Friend Function chk_range() As Short
        ' displays coordinates outside of range

        If lipoo_total <= 0 Then
            Return 0 ' nothing to check
        End If
        ' search entities for out of range
        Dim gino As Integer = scabb(False)
        If gino <> 0 Then ' get count of out of range stuff
            Dim rtr As Single
            ' rtr is the affected share in percent. 30 of 1000 gives 3, which is above 2, so only
            ' the warning is shown; 15 of 1000 gives 1.5, so the user is offered deletion.
            rtr = gino / (lipoo_total / 100)
            If gino = lipoo_total Then
                tp = info.get_note1(CStr(gino), CStr(lipoo_total))
                MsgBox(tp, MsgBoxStyle.Critical, "Entity Range Check")
                Return (-1)
            End If
            If rtr > 2 Then
                tp = info.get_note1(CStr(gino), CStr(lipoo_total))
                MsgBox(tp, MsgBoxStyle.Critical, "Entity Range Check")
                Return (-1)
            End If
            ' otherwise allow it to be erased ?
            tp = info.get_note1(CStr(gino), CStr(lipoo_total))
            tp = tp & nl & nl
            tp = tp & "As the quantity of affected entities is low, you may wish to attempt erasing them here and viewing the results."
            tp = tp & nl
            tp = tp & "Select Yes to delete these out of range entities?    Note: this may remove entities you require!."
            If MsgBox(tp, MsgBoxStyle.YesNo, "Entity Range Check") = MsgBoxResult.Yes Then
                gino = scabb(True) ' do the deed
                remove_empty()
                Return (1)
            End If
            Return (-1)
        End If
        Return 0
    End Function


End Class
