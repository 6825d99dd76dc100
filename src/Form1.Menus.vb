' Handles the main form's menu, button and mouse events: it opens and saves plan files, keeps a
' seven-entry recent-file menu, reports entity counts, erases point or circle entities on visible
' layers, and switches layer visibility in bulk. Most drawing handlers exit early when lipoo_total
' is zero, change shared form state, and then redraw through dsp_scrna(0, ""). Opening a file,
' from the dialog or from a recent slot, calls chk_load_change, then chk_openable, then loada_pb.
' It then resets the tags, calls show_met(0), enables p3 and clears changes. The recent list lives
' in file_loga: add_file_log writes it and load_the_file_log rebuilds the menu from it.
Imports System.Math


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
        infoz(2)
    End Sub

    Private Sub hcm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' An empty drawing leaves moge and the label unchanged and skips the redraw.
        If lipoo_total = 0 Then Exit Sub

        ' moge and the dsp_mlab argument are set as a pair. Every display-toggle handler below
        ' uses the same 1/1 pair and then does a full redraw.
        moge = 1
        dsp_mlab(1)
        dsp_scrna(0, "")

    End Sub

    Private Sub odsl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub


    ''' <summary>
    ''' Returns True only when advice_f was set, and clears the flag before closing adv_form, so a
    ''' second call returns False without touching the form. The callers in this file ignore the
    ''' result.
    ''' </summary>
    Private Function chk_fc() As Boolean

        If advice_f = True Then
            advice_f = False

            adv_form.Close()

            Return True

        End If

        Return False

    End Function

    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        MsgBox(get_help1, MsgBoxStyle.Information, "Plan Builder Help")
    End Sub

    Private Sub pb_main_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pb_main.MouseWheel

        If lipoo_total = 0 Then Exit Sub


        ' A positive Delta (wheel rolled away from the user) always zooms in. A negative Delta
        ' zooms out only while last_widdy is above 40, so at 40 or below wheel-down does nothing
        ' and no redraw happens. Each accepted step redraws once.
        If e.Delta > 0 Then
            zoomin()
            dsp_scrna(0, "")
        ElseIf e.Delta < 0 Then
            If last_widdy > 40 Then
                zoomout()
                dsp_scrna(0, "")
            End If
        End If

    End Sub

    Private Sub ToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem3.Click

        ' A True from chk_load_change stops the open before the dialog appears. The dialog starts
        ' from the last plan path, which serves as both the initial directory and the default file
        ' name.
        If chk_load_change() = True Then Exit Sub

        ofd.InitialDirectory = pbx_filename
        ofd.FileName = get_filename(pbx_filename)

        ofd.Filter = "PB Files [PBX]|*.pbx"

        ofd.Title = "Open Plan Builder File"

        If ofd.ShowDialog() <> DialogResult.OK Then
            Exit Sub
        End If

        ' Any open advice form is closed before the new plan replaces the loaded data.
        chk_fc()

        ' pbx_filename takes the chosen path before the openability check, so it keeps the new
        ' path even when the file is then rejected.
        pbx_filename = ofd.FileName

        If chk_openable(ofd.FileName) = False Then
            MsgBox("Can Not Open File.", MsgBoxStyle.Critical, "File Error")
            Exit Sub
        End If

        ' The recent list is updated and the menu rebuilt before loading. Then pbs_tag gets the
        ' bare file name, dxf_tag is cleared and save_aqf_filename is derived from the path by
        ' remove_tag.
        add_file_log(ofd.FileName)
        load_the_file_log()
        loada_pb(ofd.FileName)
        pbs_tag = get_filename(ofd.FileName)
        dxf_tag = ""
        save_aqf_filename = remove_tag(ofd.FileName)
        show_met(0)

        p3.Enabled = True
        changes = False

    End Sub

    Private Sub ToolStripMenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem4.Click

        ' Saving needs loaded entities. The log, tag and changes flag are updated only when
        ' save_pb_file returns True, so a failed save leaves changes as it was.
        If lipoo_total = 0 Then Exit Sub

        sfd.InitialDirectory = pbx_filename
        sfd.FileName = get_filename(pbx_filename)

        sfd.Filter = "Plan Builder Files [PBX]|*.pbx"

        sfd.Title = "Save Plan Builder File"

        If sfd.ShowDialog() <> DialogResult.OK Then
            Exit Sub
        End If

        pbx_filename = sfd.FileName

        If save_pb_file(sfd.FileName) = True Then
            add_file_log(sfd.FileName)
            load_the_file_log()
            pbs_tag = get_filename(sfd.FileName)
            show_met(0)
            changes = False
        End If

    End Sub

    Private Sub pb_main_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles pb_main.Move

    End Sub

    Private Sub DetailsToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DetailsToolStripMenuItem.Click

        tp = ""
        tp = tp & "Total Lines: " & tota_linez & nl
        tp = tp & "Total Circles: " & tota_circlez & nl
        tp = tp & "Total Points: " & tota_pointz & nl
        tp = tp & "Total Inserts: " & tota_inserts & " (blocks)" & nl
        tp = tp & "Total Circles: " & tota_c_circlez & " (centered)" & nl
        tp = tp & "Total Points: " & tota_c_pointz & " (centered)" & nl
        tp = tp & "Total Inserts: " & tota_c_inserts & " (centered blocks)" & nl
        tp = tp & nl
        ' The final total adds lines, points, circles and inserts; the three centered counts are
        ' listed above but not added in.
        tp = tp & "Total Entities: " & tota_linez + tota_pointz + tota_circlez + tota_inserts & nl

        MsgBox(tp, MsgBoxStyle.Information, "Output Drawing Details")

    End Sub

    Private Sub DetailsToolStripMenuItem_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DetailsToolStripMenuItem.DropDownOpening

    End Sub

    Private Sub sbcm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If lipoo_total = 0 Then Exit Sub

        moge = 1
        dsp_mlab(1)
        dsp_scrna(0, "")

    End Sub

    ''' <summary>
    ''' Clears all seven slots, indices 0 to 6. load_the_file_log must run afterwards for the menu
    ''' items to be hidden.
    ''' </summary>
    Friend Sub clr_file_log()

        Dim i As Short

        For i = 0 To 6
            file_loga(i) = ""
        Next

    End Sub


    ''' <summary>
    ''' Hides every slot, then walks the log in order, setting each item's text and showing it until
    ''' the first empty entry, so the visible slots are always a contiguous run starting at slot 1.
    ''' The separator shows only when file_loga(0) is filled. Example: with three paths logged,
    ''' slots 1 to 3 and the separator show; slot 4 gets "4: " plus trim_fname of an empty string
    ''' but stays hidden; slots 5 to 7 keep their old text.
    ''' </summary>
    Private Sub load_the_file_log()

        mi_sep.Visible = False

        mi_slot2.Visible = False
        mi_slot3.Visible = False
        mi_slot4.Visible = False
        mi_slot5.Visible = False
        mi_slot6.Visible = False
        mi_slot7.Visible = False
        mi_slot1.Visible = False

        mi_slot1.Text = "1: " & trim_fname(file_loga(0))

        If file_loga(0) = "" Then Exit Sub

        mi_sep.Visible = True
        mi_slot1.Visible = True

        mi_slot2.Text = "2: " & trim_fname(file_loga(1))
        If file_loga(1) = "" Then Exit Sub

        mi_slot2.Visible = True

        mi_slot3.Text = "3: " & trim_fname(file_loga(2))
        If file_loga(2) = "" Then Exit Sub

        mi_slot3.Visible = True

        mi_slot4.Text = "4: " & trim_fname(file_loga(3))
        If file_loga(3) = "" Then Exit Sub

        mi_slot4.Visible = True

        mi_slot5.Text = "5: " & trim_fname(file_loga(4))
        If file_loga(4) = "" Then Exit Sub

        mi_slot5.Visible = True

        mi_slot6.Text = "6: " & trim_fname(file_loga(5))
        If file_loga(5) = "" Then Exit Sub

        mi_slot6.Visible = True

        mi_slot7.Text = "7: " & trim_fname(file_loga(6))
        If file_loga(6) = "" Then Exit Sub

        mi_slot7.Visible = True

    End Sub

    Private Sub InputDrawingEntitiesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InputDrawingEntitiesToolStripMenuItem.Click

        tp = ""
        ' Every figure comes from load_ and orga_ fields set during loading; nothing is recomputed
        ' here.
        tp = tp & "Original Left Extent: " & load_map_x1 & nl
        tp = tp & "Original Right Extent: " & load_map_x2 & nl
        tp = tp & "Original Top extent: " & load_map_y1 & nl
        tp = tp & "Original Bottom Extent: " & load_map_y2 & nl
        tp = tp & nl
        tp = tp & "1 AutoCAD Unit = " & load_orga_unit & "mm" & nl
        tp = tp & nl
        tp = tp & "Total True Lines: " & orga_line_l_tot_counta & nl
        tp = tp & "Total Polyline Lines: " & orga_line_p_tot_counta & nl
        tp = tp & "Total Arc Lines: " & orga_line_a_tot_counta & nl
        tp = tp & "Total Ellipse Lines: " & orga_line_e_tot_counta & nl
        tp = tp & nl
        tp = tp & "Total True Circles: " & orga_circle_c_count & nl
        tp = tp & "Total Donut Circles: " & orga_circle_p_count & nl
        tp = tp & "Total Ellipse Circles: " & orga_circle_e_count & nl
        tp = tp & nl
        tp = tp & "Total True Points: " & orga_point_counta & nl
        tp = tp & nl
        tp = tp & "Total Insert Blocks: " & orga_blok_counta & nl
        tp = tp & nl

        MsgBox(tp, MsgBoxStyle.Information, "Input Drawing Details")

    End Sub

    Private Sub SettingsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SettingsToolStripMenuItem.Click


    End Sub

    ''' <summary>
    ''' Handles sbcm.Click with the same mode-1 refresh as the hcm and odsl handlers below.
    ''' </summary>
    Private Sub ShowBlockPositionsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sbcm.Click

        If lipoo_total = 0 Then Exit Sub

        moge = 1
        dsp_mlab(1)
        dsp_scrna(0, "")

    End Sub

    Private Sub HideCentreMarksToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles hcm.Click

        If lipoo_total = 0 Then Exit Sub

        moge = 1
        dsp_mlab(1)
        dsp_scrna(0, "")

    End Sub

    Private Sub OnlyShowSelectedLayerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles odsl.Click

        If lipoo_total = 0 Then Exit Sub

        moge = 1
        dsp_mlab(1)
        dsp_scrna(0, "")

    End Sub

    Private Sub ViewBlockDataToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)


    End Sub

    Private Sub mlab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mlab.Click


    End Sub

    Private Sub mi_slot1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mi_slot1.Click
        ' Each slot handler passes its own log entry: menu slot n reads file_loga(n - 1).
        loagup(file_loga(0))
    End Sub

    Private Sub mi_slot2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mi_slot2.Click
        loagup(file_loga(1))
    End Sub

    Private Sub mi_slot3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mi_slot3.Click
        loagup(file_loga(2))
    End Sub

    Private Sub mi_slot4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mi_slot4.Click
        loagup(file_loga(3))
    End Sub

    Private Sub mi_slot5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mi_slot5.Click
        loagup(file_loga(4))
    End Sub

    Private Sub mi_slot6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mi_slot6.Click
        loagup(file_loga(5))
    End Sub

    Private Sub mi_slot7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mi_slot7.Click
        loagup(file_loga(6))
    End Sub

    ''' <summary>
    ''' Puts df at the front and shifts the others down one place, dropping whatever was in slot 6.
    ''' A path equal to slot 0 is ignored, but the comparison is made only with slot 0, so a path
    ''' further down gets a second entry. Example: log [A, B], then opening C gives [C, A, B], and
    ''' opening A gives [A, C, A, B].
    ''' </summary>
    Private Sub add_file_log(ByVal df As String)

        If df = file_loga(0) Then Exit Sub

        file_loga(6) = file_loga(5)
        file_loga(5) = file_loga(4)
        file_loga(4) = file_loga(3)
        file_loga(3) = file_loga(2)
        file_loga(2) = file_loga(1)
        file_loga(1) = file_loga(0)

        file_loga(0) = df

    End Sub

    ''' <summary>
    ''' Opens a plan from a recent slot with the same checks and resets as the Open dialog. Unlike
    ''' that path, it leaves file_loga and the advice form alone, and it sets pbx_filename only
    ''' after chk_openable passes.
    ''' </summary>
    Private Sub loagup(ByVal fik As String)

        If chk_load_change() = True Then Exit Sub

        If chk_openable(fik) = False Then
            MsgBox("Can Not Open File.", MsgBoxStyle.Critical, "File Error")
            Exit Sub
        End If

        loada_pb(fik)
        pbx_filename = fik

        pbs_tag = get_filename(fik)
        save_aqf_filename = remove_tag(fik)
        dxf_tag = ""

        show_met(0)

        p3.Enabled = True
        changes = False

    End Sub

    Private Sub QuitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub ToolStripMenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem5.Click

        ' Clearing the array alone would leave the old items visible; the rebuild is what hides
        ' them and the separator.
        clr_file_log()
        load_the_file_log()

    End Sub

    Private Sub llab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles llab.Click

    End Sub

    Private Sub igelle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        dsp_scrna(0, "")
    End Sub


    Private Sub iga_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        dsp_scrna(0, "")

    End Sub

    Private Sub kiga_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        dsp_scrna(0, "")

    End Sub

    Private Sub igellic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        dsp_scrna(0, "")

    End Sub

    Private Sub tcent_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tcent.SelectedIndexChanged


    End Sub

    Private Sub HighlightEntitiesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles hlent.Click

        dsp_scrna(0, "")

    End Sub

    Private Sub SelectAndEraseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAndEraseToolStripMenuItem.Click

        If lipoo_total = 0 Then Exit Sub

        ' Only changes moge to 50, the label to 5 and the cursor through x_cursor; nothing is
        ' erased in this handler.
        moge = 50
        dsp_mlab(5)
        x_cursor()


    End Sub

    Private Sub RemoveAllDisplayedPointEntitiesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveAllDisplayedPointEntitiesToolStripMenuItem.Click

        ' An entity counts as displayed when its layer index lipoka(1, i) is negative or that
        ' layer's item in rtf is checked. Only displayed entities with type code 30 get their code
        ' set to 0, and each one adds one to erase_p_count. remove_empty, countar and
        ' recount_layer_ents run once after the loop, before the count is shown and the view is
        ' redrawn.
        If MsgBox("Do you wish to continue and Erase All Point Entities which are not hidden by a switched off Layer?" & nl & nl & "Select the Yes to continue with Erase", MsgBoxStyle.YesNo, "Erase Point Entities") = MsgBoxResult.No Then Exit Sub

        erase_p_count = 0

        Dim tg As Boolean = True

        For gp_int = 0 To lipoo_total - 1

            tg = True

            If lipoka(1, gp_int) >= 0 Then
                If rtf.GetItemChecked(lipoka(1, gp_int)) = False Then
                    tg = False
                End If
            End If

            If tg = True Then
                If lipoka(0, gp_int) = 30 Then
                    lipoka(0, gp_int) = 0
                    erase_p_count = erase_p_count + 1
                End If
            End If

        Next

        remove_empty()
        countar()
        recount_layer_ents()


        tp = ""
        tp = tp & erase_p_count & " Point Entities Erased" & nl

        MsgBox(tp, MsgBoxStyle.Information, "Erase Point Entities")


        dsp_scrna(0, "")

    End Sub

    Private Sub RemoveAllDisplayedCircleEntitiesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveAllDisplayedCircleEntitiesToolStripMenuItem.Click

        ' Uses the same visibility filter as the point erase, but counts type codes 10, 11 and 12
        ' all as circles. Example: a code-11 entity on a checked layer is zeroed and counted,
        ' while the same entity on an unchecked layer is kept.
        If MsgBox("Do you wish to continue and Erase All Circle Entities which are not hidden by a switched off Layer?" & nl & nl & "Select the Yes to continue with Erase", MsgBoxStyle.YesNo, "Erase Circle Entities") = MsgBoxResult.No Then Exit Sub

        erase_c_count = 0

        Dim tg As Boolean = True

        For gp_int = 0 To lipoo_total - 1

            tg = True

            If lipoka(1, gp_int) >= 0 Then
                If rtf.GetItemChecked(lipoka(1, gp_int)) = False Then
                    tg = False
                End If
            End If

            If tg = True Then
                If lipoka(0, gp_int) = 10 Or lipoka(0, gp_int) = 11 Or lipoka(0, gp_int) = 12 Then
                    lipoka(0, gp_int) = 0
                    erase_c_count = erase_c_count + 1
                End If
            End If

        Next

        remove_empty()
        countar()
        recount_layer_ents()


        tp = ""
        tp = tp & erase_c_count & " Circle Entities Erased" & nl

        MsgBox(tp, MsgBoxStyle.Information, "Erase Circle Entities")


        dsp_scrna(0, "")

    End Sub

    Private Sub pb_main_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pb_main.MouseLeave

    End Sub

    Private Sub HelpToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpToolStripMenuItem.Click

    End Sub

    Private Sub ToolStripMenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem7.Click

        ' ignore_rtf stays True while the checks change and is reset on both exits, including the
        ' empty-list return. nlayers_stata is kept equal to each item's checked state. Clearing
        ' SelectedIndex first leaves no layer selected.
        ignore_rtf = True
        rtf.SelectedIndex = -1

        If rtf.Items.Count = 0 Then
            ignore_rtf = False
            Exit Sub
        End If

        For cas1_short = 0 To rtf.Items.Count - 1
            rtf.SetItemChecked(cas1_short, False)
            nlayers_stata(cas1_short) = False
        Next

        ignore_rtf = False
        dsp_scrna(0, "")

    End Sub

    Private Sub ToolStripMenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem6.Click

        ' Follows the same pattern as the hide-all handler above, but sets every layer checked.
        ignore_rtf = True
        rtf.SelectedIndex = -1

        If rtf.Items.Count = 0 Then
            ignore_rtf = False
            Exit Sub
        End If

        For cas1_short = 0 To rtf.Items.Count - 1
            rtf.SetItemChecked(cas1_short, True)
            nlayers_stata(cas1_short) = True
        Next

        ignore_rtf = False
        dsp_scrna(0, "")

    End Sub

    Private Sub ToolStripMenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem8.Click

        ignore_rtf = True
        rtf.SelectedIndex = -1

        If rtf.Items.Count = 0 Then
            ignore_rtf = False
            Exit Sub
        End If

        ' Inverts each layer's check, and nlayers_stata follows. Example: checks [on, off, on]
        ' become [off, on, off].
        For cas1_short = 0 To rtf.Items.Count - 1
            If rtf.GetItemChecked(cas1_short) = True Then
                rtf.SetItemChecked(cas1_short, False)
                nlayers_stata(cas1_short) = False
            Else
                rtf.SetItemChecked(cas1_short, True)
                nlayers_stata(cas1_short) = True
            End If
        Next

        ignore_rtf = False
        dsp_scrna(0, "")

    End Sub

    Private Sub ToolStripMenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem9.Click

    End Sub

    Private Sub VToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub igarc_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles igarc.Click
        dsp_scrna(0, "")
    End Sub

    Private Sub igelli_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles igelli.Click
        dsp_scrna(0, "")
    End Sub

    Private Sub igellic_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles igellic.Click
        dsp_scrna(0, "")
    End Sub

    Private Sub ToolStripMenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem10.Click
        ' Each help item shows one of the fixed texts built in the info module.
        MsgBox(get_help2, MsgBoxStyle.Information, "Plan Builder Help")
    End Sub

    Private Sub ToolStripMenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem11.Click
        MsgBox(get_help3, MsgBoxStyle.Information, "Plan Builder Help")
    End Sub

End Class
