' Converts map coordinates to pixels on the main bitmap and draws points, tree symbols, block
' centres, circles, lines and a shaded region onto the shared Graphics m_gra. Each drawing routine
' applies the same transform: subtract view_xx/view_yy, divide by zoom_rrate, then add half the
' bitmap size so the view point sits at the bitmap's middle. A nonzero vxr/vx argument turns
' drawing into a hit test against rect_x, rect_y, rect_w and rect_h, where 1 only reports the hit
' and other nonzero values also mark it in magenta. Converted values stay in the shared fields
' nx1, ny1, nw1 and nh1, and gp_pen's width and colour persist between calls.
#Region " Imports "

Imports System.Drawing.Drawing2D

#End Region 'imports

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Declarations for draw() "

    ''' <summary>
    ''' With vxr zero it draws a small dot in gp_pen and returns False. Otherwise it returns True
    ''' only when the converted point lies inside the selection rectangle, edges included.
    ''' </summary>
    Friend Function draw_pointa(ByVal vxr As Byte _
        , ByVal xx1 As Double, ByVal yy1 As Double) As Boolean

        ' Example: view_xx 100, zoom_rrate 2 and m_bit_width 800 turn map x 300 into (300 - 100) /
        ' 2 + 400 = 500 pixels.
        xx1 = (xx1 - view_xx) / zoom_rrate
        yy1 = (yy1 - view_yy) / zoom_rrate

        xx1 += m_bit_width / 2
        yy1 += m_bit_height / 2

        nx1 = CSng(xx1)
        ny1 = CSng(yy1)

        If vxr Then

            If xx1 >= rect_x And xx1 <= rect_x + rect_w Then

                If yy1 >= rect_y And yy1 <= rect_y + rect_h Then

                    If vxr = 1 Then Return True

                    m_gra.DrawEllipse(Pens.Magenta _
                        , nx1 - 1, ny1 - 1, 2, 2)

                    Return True

                End If

            End If

            Return False

        End If

        ' The pen's width and colour are whatever the last routine set, since this method sets
        ' neither.
        m_gra.DrawEllipse(gp_pen _
              , nx1 - 1, ny1 - 1, 2, 2)


        Return False

    End Function

    ''' <summary>
    ''' The symbol is a 10-pixel circle with 20-pixel cross arms, a fixed size at every zoom.
    ''' Nothing is drawn while hcm is checked.
    ''' </summary>
    Friend Sub draw_tree_symbola(ByVal xx1 As Double, ByVal yy1 As Double)

        If hcm.Checked Then Exit Sub

        gp_pen.Width = 1

        xx1 = (xx1 - view_xx) / zoom_rrate
        yy1 = (yy1 - view_yy) / zoom_rrate

        xx1 += m_bit_width / 2
        yy1 += m_bit_height / 2

        ' This colour stays on gp_pen for later callers that don't set their own.
        gp_pen.Color = Color.DarkViolet

        nx1 = CSng(xx1)
        ny1 = CSng(yy1)

        m_gra.DrawEllipse(gp_pen, nx1 - 5, ny1 - 5 _
            , 10, 10)

        m_gra.DrawLine(gp_pen, nx1 - 10, ny1 _
            , nx1 + 10, ny1)

        m_gra.DrawLine(gp_pen, nx1, ny1 - 10 _
            , nx1, ny1 + 10)

    End Sub

    ''' <summary>
    ''' It uses the same hit-test protocol as draw_pointa, with a circle-and-X marker.
    ''' </summary>
    Friend Function draw_block_cen(ByVal vxr As Byte _
        , ByVal xx1 As Double, ByVal yy1 As Double) As Boolean 'block centre

        gp_pen.Width = 1

        xx1 = (xx1 - view_xx) / zoom_rrate
        yy1 = (yy1 - view_yy) / zoom_rrate

        xx1 += m_bit_width / 2
        yy1 += m_bit_height / 2

        nx1 = CSng(xx1)
        ny1 = CSng(yy1)

        If vxr Then

            If xx1 >= rect_x And xx1 <= rect_x + rect_w Then

                If yy1 >= rect_y And yy1 <= rect_y + rect_h Then

                    If vxr = 1 Then Return True

                    m_gra.DrawEllipse(Pens.Magenta, nx1 - 3, ny1 - 3 _
                        , 6, 6)

                    m_gra.DrawLine(Pens.Magenta, nx1 - 4, ny1 - 4 _
                        , nx1 + 4, ny1 + 4)

                    m_gra.DrawLine(Pens.Magenta, nx1 - 4, ny1 + 4 _
                        , nx1 + 4, ny1 - 4)

                    Return True

                End If

            End If

            Return False

        End If

        ' In normal mode the marker appears only while sbcm is checked, and the result is False
        ' either way.
        If sbcm.Checked Then

            m_gra.DrawEllipse(gp_pen, nx1 - 3, ny1 - 3 _
                , 6, 6)

            m_gra.DrawLine(gp_pen, nx1 - 4, ny1 - 4 _
                , nx1 + 4, ny1 + 4)

            m_gra.DrawLine(gp_pen, nx1 - 4, ny1 + 4 _
             , nx1 + 4, ny1 - 4)

        End If

        Return False

    End Function

    Friend Function draw_circlea(ByVal vxr As Byte _
        , ByVal xx1 As Double, ByVal yy1 As Double, ByVal xx2 As Double) As Boolean

        'circle radius is xx2

        xx1 -= xx2
        ' xx1 and yy1 now hold the top-left corner of the bounding square, so the hit test checks
        ' that corner, not the centre.
        yy1 -= xx2

        xx1 = (xx1 - view_xx) / zoom_rrate
        yy1 = (yy1 - view_yy) / zoom_rrate

        xx1 += m_bit_width / 2
        yy1 += m_bit_height / 2

        ' The radius becomes a pixel diameter. Example: radius 5 at zoom_rrate 4 gives 10 / 4 =
        ' 2.5 pixels.
        xx2 *= 2
        xx2 /= zoom_rrate

        nx1 = CSng(xx1)
        ny1 = CSng(yy1)
        nw1 = CSng(xx2)

        If vxr Then

            If xx1 >= rect_x And xx1 <= rect_x + rect_w Then

                If yy1 >= rect_y And yy1 <= rect_y + rect_h Then

                    If vxr = 1 Then Return True
                    ' A hit on a circle of 0.25 pixels or less still returns True but draws no
                    ' marker.
                    If xx2 <= 0.25 Then Return True

                    m_gra.DrawEllipse(Pens.Magenta, nx1, ny1, nw1, nw1)

                    Return True

                End If

            End If

            Return False

        End If

        ' Circles this small are skipped in normal drawing.
        If xx2 <= 0.25 Then Return False

        m_gra.DrawEllipse(gp_pen, nx1, ny1 _
            , nw1, nw1)

        Return False

    End Function

    ''' <summary>
    ''' The results go to px1 and py1. Sine feeds x and cosine feeds y, so angle 0 points along the
    ''' y axis.
    ''' </summary>
    Private Sub get_xy_pos(ByVal angle As Double, ByVal length As Double)
        ' return a modified x/y position

        px1 = Math.Sin(angle * one_degree) * length
        py1 = Math.Cos(angle * one_degree) * length

    End Sub

    ''' <summary>
    ''' The two corners may come in any order, and the rectangle is padded by 15 pixels on every
    ''' side.
    ''' </summary>
    Friend Sub draw_reg(ByVal xx1 As Double, ByVal yy1 As Double _
        , ByVal xx2 As Double, ByVal yy2 As Double)

        If xx1 > xx2 Then

            ' The shared field x1 serves as the swap temporary and is overwritten.
            x1 = xx1
            xx1 = xx2
            xx2 = x1

        End If

        If yy1 > yy2 Then

            x1 = yy1
            yy1 = yy2
            yy2 = x1

        End If

        xx1 = (xx1 - view_xx) / zoom_rrate
        xx2 = (xx2 - view_xx) / zoom_rrate
        yy1 = (yy1 - view_yy) / zoom_rrate
        yy2 = (yy2 - view_yy) / zoom_rrate

        xx1 += m_bit_width / 2
        yy1 += m_bit_height / 2
        xx2 += m_bit_width / 2
        yy2 += m_bit_height / 2

        ' Example: corners at pixel x 100 and 200 give nx1 = 85 and nw1 = 130.
        nx1 = CSng(xx1 - 15)
        ny1 = CSng(yy1 - 15)
        nw1 = CSng(xx2 - xx1 + 30)
        nh1 = CSng(yy2 - yy1 + 30)

        ' Drawing is skipped when the padded rectangle lies wholly outside the picture box.
        If nx1 + nw1 < 0 Then Exit Sub
        If ny1 + nh1 < 0 Then Exit Sub

        If nx1 > pb_main.Width Then Exit Sub
        If ny1 > pb_main.Height Then Exit Sub

        m_gra.FillRectangle(Brushes.LightSalmon, nx1, ny1, nw1, nh1)

    End Sub

    ''' <summary>
    ''' In hit-test mode both endpoints must be inside the rectangle. For drawing, koo 0 uses
    ''' gp_pen, 1 uses blue, and any other value draws nothing.
    ''' </summary>
    Friend Function draw_lina(ByVal vx As Byte, ByVal xx1 As Double _
        , ByVal yy1 As Double, ByVal xx2 As Double, ByVal yy2 As Double _
        , ByVal koo As Byte) As Boolean

        xx1 = (xx1 - view_xx) / zoom_rrate
        xx2 = (xx2 - view_xx) / zoom_rrate
        yy1 = (yy1 - view_yy) / zoom_rrate
        yy2 = (yy2 - view_yy) / zoom_rrate

        xx1 += m_bit_width / 2
        yy1 += m_bit_height / 2
        xx2 += m_bit_width / 2
        yy2 += m_bit_height / 2

        nx1 = CSng(xx1)
        ny1 = CSng(yy1)
        ' Here nw1 and nh1 hold the end point, not a width and height.
        nw1 = CSng(xx2)
        nh1 = CSng(yy2)

        If vx Then

            If xx1 >= rect_x And xx1 <= rect_x + rect_w Then

                If yy1 >= rect_y And yy1 <= rect_y + rect_h Then

                    If xx2 >= rect_x And xx2 <= rect_x + rect_w Then

                        If yy2 >= rect_y And yy2 <= rect_y + rect_h Then

                            If vx = 1 Then Return True

                            m_gra.DrawLine(Pens.Magenta, nx1, ny1 _
                                , nw1, nh1)

                            Return True

                        End If

                    End If

                End If

            End If

            Return False

        End If


        If koo = 0 Then m_gra.DrawLine(gp_pen, nx1, ny1, nw1, nh1)

        If koo = 1 Then m_gra.DrawLine(Pens.Blue _
            , nx1, ny1, nw1, nh1)

        Return False

    End Function

    ''' <summary>
    ''' Resets each of the ten flags to False.
    ''' </summary>
    Private Sub clr_flags()

        xti_flag = False
        bt_flag = False
        x1_flaga = False
        x2_flag = False
        y1_flag = False
        y2_flag = False
        z1_flag = False
        z2_flaga = False
        z3_flag = False
        z4_flag = False

    End Sub
#End Region 'draw() declarations

#Region " Load Map xywh clear "

    Friend Sub clrr_map_xywh()

        load_map_x1 = 0
        load_map_x2 = 0
        load_map_y1 = 0
        load_map_y2 = 0

    End Sub

#End Region 'load map xywh clear

#Region " Check array room "

    Private Sub chk_array_room()

        ' Growth happens once the total reaches the bound. Example: a bound of 1000 with a total
        ' of 1000 grows all three arrays to index 2000.
        If lip_bounda <= lipoo_total Then

            lip_bounda += 1000
            ' ReDim Preserve can only resize the last dimension, so the row counts stay fixed and
            ' only the entry index grows.
            ReDim Preserve lipod(3, lip_bounda)
            ReDim Preserve lipoka(3, lip_bounda)
            ReDim Preserve lipos(1, lip_bounda)

        End If

    End Sub

#End Region 'check array room

End Class
