' Drag-to-zoom for three charts (water, air pressure and corrected), plus form-resize handling and
' a tooltip for lstW. Each MouseUp handler pairs the X value under the pointer with the stored
' start value MDX and clamps the pair to the sample count. It narrows the X axis, rebuilds the
' chart title with the shown period and data count, and rescans the selected samples to set both Y
' axes with a margin. State is shared through per-chart flags: *_MAX_FG enables zoom, and the
' first mouse-up only sets *_SEL_FG. *_MIGI_CLICK_FG and *_SIZE_CHANGE each suppress one zoom.
' frmMain_SizeChanged sets *_SIZE_CHANGE when the form is maximized.
Option Strict Off
Option Explicit On

Imports System
Imports System.Math
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Drawing.Printing
Imports microsoft.VisualBasic


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "■------------------------■水位グラフマウスクリックイベント-----------------------------■"

    ''' <summary>
    ''' Zooms chtW to the dragged X span and refits its Y axes to the samples inside it. Nothing
    ''' happens unless W_MAX_FG is set.
    ''' </summary>
    Private Sub ChtW_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chtW.MouseUp

        Dim i_datacnt As Integer

        ' One-based sample numbers. The W_NITIJI, W_KPA and W_ONDO arrays are zero-based, so every
        ' lookup subtracts 1.
        Dim i_min_n As Long
        Dim i_max_n As Long

        If W_MAX_FG = True Then
            ' The first mouse-up after W_MAX_FG is set only sets W_SEL_FG and returns, so zooming
            ' starts from the next mouse-up.
            If W_SEL_FG = False Then
                W_SEL_FG = True
                Exit Sub
            End If

            If W_SEL_FG = True And W_MIGI_CLICK_FG = False Then
                ' While W_SIZE_CHANGE is True, the handler returns here before any flag is
                ' cleared, so no zoom takes place.
                If W_SIZE_CHANGE = True Then
                    Exit Sub
                End If

                ' Any runtime error from here on jumps to A, which clears W_SIZE_CHANGE and
                ' W_MIGI_CLICK_FG. Axis and title changes made before the error stay in place.
                On Error GoTo A

                ' W_CT holds the sample count as text. With "1" there is no span to zoom, so only
                ' the flag resets below run.
                If W_CT <> "1" Then
                    ' Converts the pointer's pixel X into an X-axis value, the end point of the
                    ' drag. The bounds below hold it as a whole sample number.
                    MUX = Me.chtW.ChartAreas(0).AxisX.PixelPositionToValue(e.X)

                    ' Orders the start and end so a drag in either direction works. Equal values
                    ' mean a click without a drag: flags are reset and the axes stay as they are.
                    If MDX > MUX Then
                        i_min_n = MUX
                        i_max_n = MDX
                    ElseIf MDX < MUX Then
                        i_min_n = MDX
                        i_max_n = MUX
                    Else
                        W_SIZE_CHANGE = False
                        W_MIGI_CLICK_FG = False
                        Exit Sub
                    End If

                    ' Clamps to 1..W_CT. A drag from -3 to 500 with W_CT = "420" gives 1..420.
                    If i_min_n < 1 Then i_min_n = 1
                    If i_max_n > CType(W_CT, Long) Then i_max_n = CType(W_CT, Long)
                    ' The new minimum is applied only if it is not below the current one, and the
                    ' new maximum only if it is not above the current one, so the axis never
                    ' widens. With the axis at 100..300, a drag over 50..200 gives 100..200.
                    If Me.chtW.ChartAreas(0).AxisX.Minimum <= i_min_n Then
                        Me.chtW.ChartAreas(0).AxisX.Minimum = i_min_n
                    End If

                    If Me.chtW.ChartAreas(0).AxisX.Maximum >= i_max_n Then
                        Me.chtW.ChartAreas(0).AxisX.Maximum = i_max_n
                    End If

                    ' Inclusive count, so the span 1..420 gives 420.
                    i_datacnt = i_max_n - i_min_n + 1

                    Dim sta_str As String = ""
                    Dim sto_str As String = ""
                    ' Start and end timestamps are formatted as date and time of the first and
                    ' last selected samples.
                    sta_str = W_NITIJI(i_min_n - 1).ToString("yyyy/MM/dd") & " " & W_NITIJI(i_min_n - 1).ToString("HH:mm")
                    sto_str = W_NITIJI(i_max_n - 1).ToString("yyyy/MM/dd") & " " & W_NITIJI(i_max_n - 1).ToString("HH:mm")

                    ' ASCII "/" and ":" are replaced by their full-width forms before the text
                    ' goes into the title and into W_STA_V and W_STO_V.
                    sta_str = sta_str.Replace("/", "／")
                    sta_str = sta_str.Replace(":", "：")
                    sto_str = sto_str.Replace("/", "／")
                    sto_str = sto_str.Replace(":", "：")

                    W_STA_V = sta_str
                    W_STO_V = sto_str

                    ' The short title is only stored in W_G_TITLE_S. Only the long title is put on
                    ' the chart.
                    W_G_TITLE_S = "－水圧データ－" & "　■水位計 " & "製番=" & W_SER & _
                                    "┃水位レンジ=" & W_RANGE & "┃地点1=" & W_TITEN1

                    W_G_TITLE_L = "－水圧データ－" & vbCrLf & vbCrLf & "■水位計　製番=" & W_SER & _
                                    "┃水位レンジ=" & W_RANGE & "┃地点1=" & W_TITEN1 & vbCrLf

                    ' The period label depends only on the end point: a span that reaches the last
                    ' sample gets the whole-period label, whatever its start.
                    If i_max_n = CType(W_CT, Long) Then
                        W_G_TITLE_L = W_G_TITLE_L & "全測定期間=" & sta_str & _
                                        "～" & sto_str & vbCrLf

                    Else
                        W_G_TITLE_L = W_G_TITLE_L & "測定期間=" & sta_str & _
                                        "～" & sto_str & vbCrLf
                    End If

                    W_G_TITLE_L = W_G_TITLE_L & "圧力=" & W_PRESS_LO & "～" & W_PRESS_HI & _
                                    "┃表示データー数=" & i_datacnt.ToString & "┃測定インターバル=" & W_INTERVAL & _
                                    "┃停止の種類=" & W_TEISHI
                    ' Clearing first keeps exactly one title on the chart after each zoom.
                    Me.chtW.Titles.Clear()
                    Me.chtW.Titles.Add(W_G_TITLE_L)

                    Dim all_MAX As Single
                    Dim all_MIN As Single
                    Dim all_MAX_o As Single
                    Dim all_MIN_o As Single
                    Dim WK_CNT As Long

                    ' Seed values for the min/max scan. If every selected W_KPA value is below
                    ' -50, all_MAX stays -50; if every W_ONDO value is below -250, all_MAX_o stays
                    ' -250.
                    all_MAX = -50.0
                    all_MIN = 10000.0
                    all_MIN_o = 1000
                    all_MAX_o = -250

                    ' Scans only the selected samples, converted to zero-based indexes.
                    For WK_CNT = i_min_n - 1 To i_max_n - 1
                        If W_KPA(WK_CNT) > all_MAX Then
                            all_MAX = W_KPA(WK_CNT)
                        End If
                        If W_KPA(WK_CNT) < all_MIN Then
                            all_MIN = W_KPA(WK_CNT)
                        End If

                        If W_ONDO(WK_CNT) > all_MAX_o Then
                            all_MAX_o = W_ONDO(WK_CNT)
                        End If
                        If W_ONDO(WK_CNT) < all_MIN_o Then
                            all_MIN_o = W_ONDO(WK_CNT)
                        End If
                    Next WK_CNT

                    ' Pads the range by a tenth of its span at each end. A min of 10 and max of 20
                    ' give an axis of 9 to 21.
                    W_K_MAX_V = ((all_MAX - all_MIN) / 10) + all_MAX
                    W_K_MIN_V = all_MIN - ((all_MAX - all_MIN) / 10)

                    ' When every sample has the same value, the padded ends match to three
                    ' decimals. They are then pushed 0.1 apart: all samples at 12.5 give
                    ' 12.4..12.6.
                    If Format(W_K_MAX_V, "0.000") = Format(W_K_MIN_V, "0.000") Then
                        W_K_MAX_V = W_K_MAX_V + 0.1
                        W_K_MIN_V = W_K_MIN_V - 0.1
                    End If

                    ' Same padding and flat-range widening for the secondary axis, taken from
                    ' W_ONDO.
                    W_O_MAX_V = ((all_MAX_o - all_MIN_o) / 10) + all_MAX_o
                    W_O_MIN_V = all_MIN_o - ((all_MAX_o - all_MIN_o) / 10)

                    If Format(W_O_MAX_V, "0.000") = Format(W_O_MIN_V, "0.000") Then
                        W_O_MAX_V = W_O_MAX_V + 0.1
                        W_O_MIN_V = W_O_MIN_V - 0.1
                    End If
                    With chtW
                        ' Each bound is rounded to three decimals through Format and then parsed
                        ' back with CDbl, both using the current culture.
                        .ChartAreas(0).AxisY.Maximum = CDbl(Format(W_K_MAX_V, "0.000"))
                        .ChartAreas(0).AxisY.Minimum = CDbl(Format(W_K_MIN_V, "0.000"))
                        .ChartAreas(0).AxisY2.Maximum = CDbl(Format(W_O_MAX_V, "0.000"))
                        .ChartAreas(0).AxisY2.Minimum = CDbl(Format(W_O_MIN_V, "0.000"))
                    End With
                End If
' Reached both when the code above finishes and on an error jump.
A:
                W_SIZE_CHANGE = False
            End If
            ' A mouse-up that arrives with W_MIGI_CLICK_FG set does no zoom and only clears the
            ' flag, so the following mouse-up can zoom.
            W_MIGI_CLICK_FG = False
        End If
    End Sub
#End Region

#Region "■--------------------------■大気圧グラフマウスクリックイベント-------------------------------■"

    ''' <summary>
    ''' Same zoom flow as ChtW_MouseUp, driven by the A_ flags and the A_NITIJI, A_KPA and A_ONDO
    ''' arrays. The ElseIf gives the same branching as the nested If there.
    ''' </summary>
    Private Sub ChtA_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chtA.MouseUp

        Dim i_datacnt As Integer

        Dim i_min_n As Long
        Dim i_max_n As Long


        If A_MAX_FG = True Then
            If A_SEL_FG = False Then
                A_SEL_FG = True
                Exit Sub
            ElseIf A_SEL_FG = True And A_MIGI_CLICK_FG = False Then
                If A_SIZE_CHANGE = True Then
                    Exit Sub
                End If

                ' Errors jump to B, which clears A_SIZE_CHANGE. A_MIGI_CLICK_FG is then cleared
                ' after the If.
                On Error GoTo B

                If A_CT <> "1" Then
                    MUX = Me.chtA.ChartAreas(0).AxisX.PixelPositionToValue(e.X)

                    If MDX > MUX Then
                        i_min_n = MUX
                        i_max_n = MDX
                    ElseIf MDX < MUX Then
                        i_min_n = MDX
                        i_max_n = MUX
                    Else
                        A_SIZE_CHANGE = False
                        A_MIGI_CLICK_FG = False
                        Exit Sub
                    End If

                    ' Clamps to 1..A_CT, the sample count held as text.
                    If i_min_n < 1 Then i_min_n = 1
                    If i_max_n > CType(A_CT, Long) Then i_max_n = CType(A_CT, Long)
                    ' Narrow-only rule as for chtW: a bound is applied only if it lies inside the
                    ' current axis range.
                    If Me.chtA.ChartAreas(0).AxisX.Minimum <= i_min_n Then
                        Me.chtA.ChartAreas(0).AxisX.Minimum = i_min_n
                    End If

                    If Me.chtA.ChartAreas(0).AxisX.Maximum >= i_max_n Then
                        Me.chtA.ChartAreas(0).AxisX.Maximum = i_max_n
                    End If

                    i_datacnt = i_max_n - i_min_n + 1

                    Dim sta_str As String = ""
                    Dim sto_str As String = ""
                    sta_str = A_NITIJI(i_min_n - 1).ToString("yyyy/MM/dd") & " " & A_NITIJI(i_min_n - 1).ToString("HH:mm")
                    sto_str = A_NITIJI(i_max_n - 1).ToString("yyyy/MM/dd") & " " & A_NITIJI(i_max_n - 1).ToString("HH:mm")

                    sta_str = sta_str.Replace("/", "／")
                    sta_str = sta_str.Replace(":", "：")
                    sto_str = sto_str.Replace("/", "／")
                    sto_str = sto_str.Replace(":", "：")

                    A_STA_V = sta_str
                    A_STO_V = sto_str

                    ' The short title is stored but not shown. The long title below goes on the
                    ' chart.
                    A_G_TITLE_S = "－大気圧データ－" & "　■大気圧計　" & "製番=" & A_SER & _
                                    "┃水位レンジ=" & A_RANGE & "┃地点1=" & A_TITEN1

                    A_G_TITLE_L = "－大気圧データ－" & vbCrLf & vbCrLf & "■大気圧計 " & "製番=" & A_SER & _
                                    "┃水位レンジ=" & A_RANGE & "┃地点1=" & A_TITEN1 & vbCrLf

                    ' The whole-period label is chosen when the span ends at the last sample.
                    If i_max_n = CType(A_CT, Long) Then
                        A_G_TITLE_L = A_G_TITLE_L & "全測定期間=" & sta_str & _
                                        "～" & sto_str & vbCrLf
                    Else
                        A_G_TITLE_L = A_G_TITLE_L & "測定期間=" & sta_str & _
                                        "～" & sto_str & vbCrLf
                    End If

                    A_G_TITLE_L = A_G_TITLE_L & "圧力=" & A_PRESS_LO & "～" & A_PRESS_HI & _
                                    "┃表示データー数=" & i_datacnt.ToString & "┃測定インターバル=" & A_INTERVAL & _
                                    "┃停止の種類=" & A_TEISHI
                    Me.chtA.Titles.Clear()
                    Me.chtA.Titles.Add(A_G_TITLE_L)

                    Dim all_MAX As Single
                    Dim all_MIN As Single
                    Dim all_MAX_o As Single
                    Dim all_MIN_o As Single
                    Dim WK_CNT As Long

                    ' Same seed values as the water chart. A_KPA values that are all below -50
                    ' leave all_MAX at -50.
                    all_MAX = -50.0
                    all_MIN = 10000.0
                    all_MIN_o = 1000
                    all_MAX_o = -250

                    For WK_CNT = i_min_n - 1 To i_max_n - 1
                        If A_KPA(WK_CNT) > all_MAX Then
                            all_MAX = A_KPA(WK_CNT)
                        End If
                        If A_KPA(WK_CNT) < all_MIN Then
                            all_MIN = A_KPA(WK_CNT)
                        End If

                        If A_ONDO(WK_CNT) > all_MAX_o Then
                            all_MAX_o = A_ONDO(WK_CNT)
                        End If
                        If A_ONDO(WK_CNT) < all_MIN_o Then
                            all_MIN_o = A_ONDO(WK_CNT)
                        End If
                    Next WK_CNT

                    ' Tenth-of-span margin, with a 0.1 widening when the padded bounds match to
                    ' three decimals.
                    A_K_MAX_V = ((all_MAX - all_MIN) / 10) + all_MAX
                    A_K_MIN_V = all_MIN - ((all_MAX - all_MIN) / 10)

                    If Format(A_K_MAX_V, "0.000") = Format(A_K_MIN_V, "0.000") Then
                        A_K_MAX_V = A_K_MAX_V + 0.1
                        A_K_MIN_V = A_K_MIN_V - 0.1
                    End If

                    A_O_MAX_V = ((all_MAX_o - all_MIN_o) / 10) + all_MAX_o
                    A_O_MIN_V = all_MIN_o - ((all_MAX_o - all_MIN_o) / 10)

                    If Format(A_O_MAX_V, "0.000") = Format(A_O_MIN_V, "0.000") Then
                        A_O_MAX_V = A_O_MAX_V + 0.1
                        A_O_MIN_V = A_O_MIN_V - 0.1
                    End If
                    With chtA
                        .ChartAreas(0).AxisY.Maximum = CDbl(Format(A_K_MAX_V, "0.000"))
                        .ChartAreas(0).AxisY.Minimum = CDbl(Format(A_K_MIN_V, "0.000"))
                        .ChartAreas(0).AxisY2.Maximum = CDbl(Format(A_O_MAX_V, "0.000"))
                        .ChartAreas(0).AxisY2.Minimum = CDbl(Format(A_O_MIN_V, "0.000"))
                    End With
                End If
' Shared landing point for normal completion and for errors.
B:
                A_SIZE_CHANGE = False
            End If
            A_MIGI_CLICK_FG = False
        End If
    End Sub
#End Region

#Region "■------------------------------■補正グラフマウスクリックイベント--------------------------------■"

    ''' <summary>
    ''' Zooms chtC. Unlike the other two charts, the chosen bounds are kept in the fields
    ''' C_X_MIN_NOW and C_X_MAX_NOW, so they outlive this call.
    ''' </summary>
    Private Sub ChtC_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chtC.MouseUp

        Dim i_datacnt As Integer

        If C_MAX_FG = True Then
            If C_SEL_FG = False Then
                C_SEL_FG = True
                Exit Sub
            ElseIf C_SEL_FG = True And C_MIGI_CLICK_FG = False Then
                If C_SIZE_CHANGE = True Then
                    Exit Sub
                End If

                ' Errors jump to C, skipping the C_XJIKU_FLAG reset but still clearing
                ' C_SIZE_CHANGE and C_MIGI_CLICK_FG.
                On Error GoTo C

                If C_CT <> "1" Then


                    MUX = Me.chtC.ChartAreas(0).AxisX.PixelPositionToValue(e.X)

                    If MDX > MUX Then
                        ' C_X_MIN_NOW always ends up less than or equal to C_X_MAX_NOW. When they
                        ' are equal, the handler exits before touching the axes.
                        C_X_MIN_NOW = MUX
                        C_X_MAX_NOW = MDX
                    ElseIf MDX < MUX Then
                        C_X_MIN_NOW = MDX
                        C_X_MAX_NOW = MUX
                    Else
                        C_SIZE_CHANGE = False
                        C_MIGI_CLICK_FG = False
                        Exit Sub
                    End If

                    ' Clamps to 1..C_CT before the bounds are used as indexes into C_NITIJI_W,
                    ' C_SUII_OFS and C_ONDO.
                    If C_X_MIN_NOW < 1 Then C_X_MIN_NOW = 1
                    If C_X_MAX_NOW > CType(C_CT, Long) Then C_X_MAX_NOW = CType(C_CT, Long)
                    ' The axis only narrows, as on the other charts.
                    If Me.chtC.ChartAreas(0).AxisX.Minimum <= C_X_MIN_NOW Then
                        Me.chtC.ChartAreas(0).AxisX.Minimum = C_X_MIN_NOW
                    End If

                    If Me.chtC.ChartAreas(0).AxisX.Maximum >= C_X_MAX_NOW Then
                        Me.chtC.ChartAreas(0).AxisX.Maximum = C_X_MAX_NOW
                    End If

                    i_datacnt = C_X_MAX_NOW - C_X_MIN_NOW + 1

                    ' Displayed start and end come from C_NITIJI_W at the zero-based positions of
                    ' the clamped bounds.
                    C_STA_V = C_NITIJI_W(C_X_MIN_NOW - 1).ToString("yyyy/MM/dd") & " " & C_NITIJI_W(C_X_MIN_NOW - 1).ToString("HH:mm")
                    C_STO_V = C_NITIJI_W(C_X_MAX_NOW - 1).ToString("yyyy/MM/dd") & " " & C_NITIJI_W(C_X_MAX_NOW - 1).ToString("HH:mm")

                    C_STA_V = C_STA_V.Replace("/", "／")
                    C_STA_V = C_STA_V.Replace(":", "：")
                    C_STO_V = C_STO_V.Replace("/", "／")
                    C_STO_V = C_STO_V.Replace(":", "：")

                    ' The short title lists both instruments on two lines and is stored in
                    ' C_G_TITLE_S only.
                    C_G_TITLE_S = "-補正データ-" & "　■水位計　" & "製番=" & C_SER & _
                                    "┃水位レンジ=" & C_RANGE & "┃地点1=" & C_TITEN1 & vbCrLf

                    C_G_TITLE_S = C_G_TITLE_S & "　　　　　　　　　　　　■大気圧計　" & "製番=" & C_SER_2 & _
                                    "┃水位レンジ=" & C_RANGE_2 & "┃地点1=" & C_TITEN1_2

                    ' The C_WATER_OFS offset is shown to three decimals in the first line of the
                    ' long title.
                    C_G_TITLE_L = "－補正データ－　ｿﾌﾄｳｪｱ水位ｵﾌｾｯﾄ=" & Format(CSng(C_WATER_OFS), "0.000") & "mH2O" & vbCrLf & vbCrLf

                    C_G_TITLE_L = C_G_TITLE_L & "■水位計　製番=" & C_SER & _
                                    "┃水位レンジ=" & C_RANGE & "┃地点1=" & C_TITEN1
                    ' Whole-period text comes from C_STA_G and C_STO_G for the first instrument.
                    ' For the second it runs from C_STA_G_2 to C_AIR_LAST_SMPL_TIME. These are
                    ' field values, not the zoomed span.
                    C_G_TITLE_L = C_G_TITLE_L & "┃全測定期間=" & C_STA_G & _
                                    "～" & C_STO_G & vbCrLf
                    C_G_TITLE_L = C_G_TITLE_L & "　　　　圧力=" & C_PRESS_LO & _
                                    "～" & C_PRESS_HI & "┃測定インターバル=" & C_INTERVAL & _
                                    "┃停止の種類=" & C_TEISHI & vbCrLf & vbCrLf

                    C_G_TITLE_L = C_G_TITLE_L & "■大気圧計　製番=" & C_SER_2 & _
                                    "┃水位レンジ=" & C_RANGE_2 & "┃地点1=" & C_TITEN1_2
                    C_G_TITLE_L = C_G_TITLE_L & "┃全測定期間=" & C_STA_G_2 & _
                                    "～" & C_AIR_LAST_SMPL_TIME & vbCrLf
                    C_G_TITLE_L = C_G_TITLE_L & "　　　　圧力=" & C_PRESS_LO_2 & _
                                    "～" & C_PRESS_HI_2 & "┃測定インターバル=" & C_INTERVAL_2 & _
                                    "┃停止の種類=" & C_TEISHI_2
                    C_G_TITLE_L = C_G_TITLE_L & vbCrLf & vbCrLf

                    ' Only this last line reflects the zoom, giving the count and the displayed
                    ' period.
                    C_G_TITLE_L = C_G_TITLE_L & "■補正後水位　表示データ数=" & i_datacnt & _
                                    "┃表示測定期間=" & C_STA_V & "～" & C_STO_V

                    Me.chtC.Titles.Clear()
                    Me.chtC.Titles.Add(C_G_TITLE_L)

                    Dim all_MAX As Single
                    Dim all_MIN As Single
                    Dim all_MAX_o As Single
                    Dim all_MIN_o As Single
                    Dim WK_CNT As Long

                    all_MAX = -10000.0
                    all_MIN = 10000.0
                    all_MIN_o = 1000
                    all_MAX_o = -250

                    ' Primary axis range from C_SUII_OFS, secondary from C_ONDO, with the same
                    ' margin and flat-range widening as the water chart. The level's maximum
                    ' starts at -10000, as an offset can put every level below -50.
                    For WK_CNT = C_X_MIN_NOW - 1 To C_X_MAX_NOW - 1
                        If C_SUII_OFS(WK_CNT) > all_MAX Then
                            all_MAX = C_SUII_OFS(WK_CNT)
                        End If
                        If C_SUII_OFS(WK_CNT) < all_MIN Then
                            all_MIN = C_SUII_OFS(WK_CNT)
                        End If

                        If C_ONDO(WK_CNT) > all_MAX_o Then
                            all_MAX_o = C_ONDO(WK_CNT)
                        End If
                        If C_ONDO(WK_CNT) < all_MIN_o Then
                            all_MIN_o = C_ONDO(WK_CNT)
                        End If
                    Next WK_CNT

                    ' A flat range gives equal padded bounds, which are widened by 0.1 each way. A
                    ' span of -60 to -40 pads to -62 and -38.
                    C_K_MAX_V = ((all_MAX - all_MIN) / 10) + all_MAX
                    C_K_MIN_V = all_MIN - ((all_MAX - all_MIN) / 10)

                    If Format(C_K_MAX_V, "0.000") = Format(C_K_MIN_V, "0.000") Then
                        C_K_MAX_V = C_K_MAX_V + 0.1
                        C_K_MIN_V = C_K_MIN_V - 0.1
                    End If

                    C_O_MAX_V = ((all_MAX_o - all_MIN_o) / 10) + all_MAX_o
                    C_O_MIN_V = all_MIN_o - ((all_MAX_o - all_MIN_o) / 10)

                    If Format(C_O_MAX_V, "0.000") = Format(C_O_MIN_V, "0.000") Then
                        C_O_MAX_V = C_O_MAX_V + 0.1
                        C_O_MIN_V = C_O_MIN_V - 0.1
                    End If

                    With chtC
                        .ChartAreas(0).AxisY.Maximum = CDbl(Format(C_K_MAX_V, "0.000"))
                        .ChartAreas(0).AxisY.Minimum = CDbl(Format(C_K_MIN_V, "0.000"))
                        .ChartAreas(0).AxisY2.Maximum = CDbl(Format(C_O_MAX_V, "0.000"))
                        .ChartAreas(0).AxisY2.Minimum = CDbl(Format(C_O_MIN_V, "0.000"))
                    End With

                    ' Writes the four rounded axis bounds to the console, separated by full-width
                    ' bars.
                    Console.WriteLine(Format(C_K_MAX_V, "0.000") & "｜" & Format(C_K_MIN_V, "0.000") & "｜" _
                    & Format(C_O_MAX_V, "0.000") & "｜" & Format(C_O_MIN_V, "0.000"))


                End If
                ' Cleared after a completed zoom and when C_CT is "1", but not after an error
                ' jump.
                C_XJIKU_FLAG = False
C:
                C_SIZE_CHANGE = False
            End If
            ' Runs on every mouse-up that reaches the zoom branch, so a pending C_MIGI_CLICK_FG
            ' suppresses exactly one zoom.
            C_MIGI_CLICK_FG = False
        End If
    End Sub
#End Region

#Region "■------------------------------------------"
    ''' <summary>
    ''' Keeps the maximized chart's group box pinned to the bottom-right corner, 39 pixels up from
    ''' the form height and 15 in from the form width. Because of the ElseIf chain, only the first
    ''' maximized chart in W, A, C order is moved.
    ''' </summary>
    Private Sub frmMain_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.SizeChanged

        If W_MAX_FG Then
            Me.gpbW.Top = Me.Height - Me.gpbW.Height - 39
            Me.gpbW.Left = Me.Width - Me.gpbW.Width - 15
        ElseIf A_MAX_FG Then
            Me.gpbA.Top = Me.Height - Me.gpbA.Height - 39
            Me.gpbA.Left = Me.Width - Me.gpbA.Width - 15
        ElseIf C_MAX_FG Then
            Me.gpbC.Top = Me.Height - Me.gpbC.Height - 39
            Me.gpbC.Left = Me.Width - Me.gpbC.Width - 15
        End If

        ' Only the Maximized state marks charts. A form returning to Normal or being minimized
        ' sets no flag here.
        If Me.WindowState <> FormWindowState.Normal Then

            If Me.WindowState = FormWindowState.Maximized Then

                ' For each chart with a selection armed and no pending right-click flag, sets its
                ' SIZE_CHANGE flag and focuses it. The chart's MouseUp then returns early while
                ' the flag stays set.
                If W_SEL_FG = True And W_MIGI_CLICK_FG = False Then
                    W_SIZE_CHANGE = True
                    Me.chtW.Focus()
                End If

                If A_SEL_FG = True And A_MIGI_CLICK_FG = False Then
                    A_SIZE_CHANGE = True
                    Me.chtA.Focus()
                End If

                If C_SEL_FG = True And C_MIGI_CLICK_FG = False Then
                    C_SIZE_CHANGE = True
                    Me.chtC.Focus()
                End If

            End If

        End If

    End Sub

#End Region

#Region "lstW_MouseMove(ツールチップ）"

    ''' <summary>
    ''' Shows the text of the lstW item under the pointer as its tooltip. W_BEFORE_TOOL_T holds the
    ''' last text shown, so SetToolTip is called only when the hovered item changes.
    ''' </summary>
    Private Sub lstW_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstW.MouseMove

        Dim i As Integer
        '1度に表示させる
        i = lstW.IndexFromPoint(e.Location)
        ' NoMatches means the pointer is over no item. The tooltip is blanked once, and further
        ' moves over empty space make no calls.
        If i = ListBox.NoMatches Then

            If W_BEFORE_TOOL_T <> "" Then
                ToolTip1.SetToolTip(lstW, "")
            End If
            W_BEFORE_TOOL_T = ""
        Else
            ' Moving within the same item makes no SetToolTip call, so an open tooltip is left
            ' alone.
            If W_BEFORE_TOOL_T <> lstW.Items(i).ToString Then
                ToolTip1.SetToolTip(lstW, lstW.Items(i).ToString)
            End If
            W_BEFORE_TOOL_T = lstW.Items(i).ToString
        End If

    End Sub

#End Region

End Class
