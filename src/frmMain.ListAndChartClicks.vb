' Handles clicks on list A and list C, and double-clicks and mouse presses on the three charts
' chtW, chtA and chtC. A single list selection loads that item's CSV into its chart through
' subChartDataOpen. A multi-selection records the chosen indices and swaps the per-item buttons
' for the merge controls. Double-clicking a chart toggles it between its fixed slot and filling
' the form, and the per-chart MAX_FG flag set there gates the mouse handlers, which act only while
' that chart is enlarged. A right press on an enlarged chart resets the X axis to the full data
' range, rebuilds the long title kept in its G_TITLE_L field and restores the stored Y-axis
' limits, so the next enlarge shows that stored title again.
Option Strict Off
Imports Microsoft.Win32
Imports System
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Data.OleDb

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Switches the list A buttons between single-item mode and merge mode. It reloads the chart
    ''' only when the selected index has actually changed, and it enables the correction button once
    ''' both lstW and lstA have a selection.
    ''' </summary>
    Private Sub lstA_Click(sender As System.Object, e As System.EventArgs) Handles lstA.Click
        '===================================================================
        '   内容：リストA　クリック時の処理
        '--------------------------　履　歴　-------------------------------
        '　日付      担当    内容
        '　08/02/10  ---------初版
        '===================================================================
        Dim i As Long
        Dim PATH_A As String

        '複数選択時の処理-----------------------------------------------------------------
        If lstA.SelectedIndices.Count > 1 Then
            ' AIR_SELECT_ARY is resized to exactly the number of selected rows, and AIR_SELECT_CT
            ' keeps that count; with three rows selected the array gets slots 0 to 2.
            ReDim AIR_SELECT_ARY(lstA.SelectedIndices.Count - 1)
            AIR_SELECT_CT = lstA.SelectedIndices.Count
            '選択された順に配列に格納する
            For I = 0 To lstA.SelectedIndices.Count - 1
                ' Indices are copied in the order the SelectedIndices collection returns them, so
                ' element 0 holds that collection's first entry.
                AIR_SELECT_ARY(I) = lstA.SelectedIndices(I)
            Next

            ' Per-item actions work on one file, so they are hidden while several rows are
            ' selected, and only the merge button and its two option buttons are shown; the Else
            ' branch reverses every one of these visibility settings.
            btnAddA.Visible = False                 '追加はなし
            btnDelA.Visible = False                 '削除もなし
            btnCsvSaveA.Visible = False             'CSVも不可
            btnPngSaveA.Visible = False             'PNGも不可
            btnPrintA.Visible = False               '印刷も不可
            btnPutTogetherA.Visible = True          '合体 可能
            rdbTogetherWA.Visible = True
            rdbTogetherOA.Visible = True

        Else         'シングル選択時の処理---------------------------------------------------------------------
            '大気圧アイテム再選択時の処理
            btnAddA.Visible = True                  '追加ボタンを表示する
            btnDelA.Visible = True                  '削除も復活
            btnCsvSaveA.Visible = True              'CSVボタンを復活
            btnPngSaveA.Visible = True              'PNGボタンを復活
            btnPrintA.Visible = True                '印刷ボタンを復活
            btnPutTogetherA.Visible = False          '合体 不可
            rdbTogetherWA.Visible = False
            rdbTogetherOA.Visible = False

            ' The chart is reloaded only when the index differs from the last one stored and
            ' something is selected, so clicking the item already shown does not reread its file.
            ' After a deselection A_BEFORE_INDEX holds -1, so picking any item next forces a
            ' reload.
            If A_BEFORE_INDEX <> lstA.SelectedIndex And lstA.SelectedIndex <> -1 Then
                A_BEFORE_INDEX = lstA.SelectedIndex      '今回のIndexを保存

                ' The whole form is disabled while the file loads so that no other click can start
                ' in the meantime; it is turned back on at the end of this handler on every path.
                Me.Enabled = False                      '画面DISABLE
                ' The file name is the list text plus .csv inside the folder A_PATH, so an item
                ' shown as X maps to A_PATH\X.csv.
                PATH_A = A_PATH & "\" & lstA.SelectedItem & ".csv"
                Call subChartDataOpen(PATH_A, chtA)
                ' Delete, CSV, PNG and print are enabled here only after a file has been passed to
                ' subChartDataOpen.
                btnDelA.Enabled = True                 '削除も 可能
                btnCsvSaveA.Enabled = True              'CSVボタンも可能
                btnPngSaveA.Enabled = True              'PNGボタンも可能
                btnPrintA.Enabled = True                '印刷も可能
            End If

            ' Stored again outside the reload test so that a click that leaves nothing selected
            ' records -1, which keeps the comparison above correct on the next click.
            A_BEFORE_INDEX = lstA.SelectedIndex      '今回のIndexを保存
        End If

        '補正ボタンの可否判定
        If lstW.SelectedIndex <> -1 And lstA.SelectedIndex <> -1 Then btnC.Text = "水位計" & W_SER & "を大気圧計" & A_SER & "で補正する" : btnC.Enabled = True

        '画面ENABLE
        Me.Enabled = True

    End Sub

    ''' <summary>
    ''' Mirrors lstA_Click for list C, with the correction-offset button btnCofs handled like the
    ''' other per-item buttons; unlike list A, this handler never touches btnC.
    ''' </summary>
    Private Sub lstC_Click(sender As System.Object, e As System.EventArgs) Handles lstC.Click
        '===================================================================
        '   内容：リストC　クリック時の処理
        '--------------------------　履　歴　-------------------------------
        '　日付      担当    内容
        '　08/02/10  ---------初版
        '===================================================================
        Dim I As Long
        Dim PATH_C As String

        '複数選択時の処理-----------------------------------------------------------------
        If lstC.SelectedIndices.Count > 1 Then

            ' CAL_SELECT_ARY and CAL_SELECT_CT are filled the same way as the list A pair, one
            ' entry per selected row.
            ReDim CAL_SELECT_ARY(lstC.SelectedIndices.Count - 1)
            CAL_SELECT_CT = lstC.SelectedIndices.Count
            '選択された順に配列に格納する
            For I = 0 To lstC.SelectedIndices.Count - 1
                CAL_SELECT_ARY(I) = lstC.SelectedIndices(I)
            Next

            btnAddC.Visible = False                 '追加はなし
            btnDelC.Visible = False                 '削除もなし
            ' btnCofs joins the hidden per-item buttons during a multi-selection; in single mode
            ' it is shown again, and it is enabled after a load.
            btnCofs.Visible = False                 '補正もなし
            btnCsvSaveC.Visible = False             'CSVも不可
            btnPngSaveC.Visible = False             'PNGも不可
            btnPrintC.Visible = False               '印刷も不可
            btnPutTogetherC.Visible = True          '合体 可能

            rdbTogetherWC.Visible = True
            rdbTogetherOC.Visible = True

        Else
            '測定点アイテム再選択時の処理
            btnAddC.Visible = True                  '追加ボタンを表示する
            btnDelC.Visible = True                  '削除も復活
            btnCofs.Visible = True                  '補正ボタンを復活
            btnCsvSaveC.Visible = True              'CSVも可能
            btnPngSaveC.Visible = True              'PNGも可能
            btnPrintC.Visible = True                '印刷も可能

            btnPutTogetherC.Visible = False          '合体 不可

            rdbTogetherWC.Visible = False
            rdbTogetherOC.Visible = False

            ' Same reload guard as list A, using C_BEFORE_INDEX, with the CSV path built from the
            ' folder C_PATH.
            If C_BEFORE_INDEX <> lstC.SelectedIndex And lstC.SelectedIndex <> -1 Then
                C_BEFORE_INDEX = lstC.SelectedIndex

                Me.Enabled = False                      '画面DISABLE
                PATH_C = C_PATH & "\" & lstC.SelectedItem & ".csv"
                Call subChartDataOpen(PATH_C, chtC)
                btnDelC.Enabled = True                 '削除も 可能
                btnCsvSaveC.Enabled = True              'CSV　ボタンも可能
                btnPngSaveC.Enabled = True              'PNGボタンも可能
                btnPrintC.Enabled = True                '印刷も可能
                btnCofs.Enabled = True                  '補正可能
            End If
            C_BEFORE_INDEX = lstC.SelectedIndex
        End If

        ' Runs after both branches, so the form ends up enabled even when a multi-selection never
        ' disabled it.
        Me.Enabled = True                      '画面Enable
    End Sub

    ''' <summary>
    ''' Empty handler: a cursor change on chtW does nothing.
    ''' </summary>
    Private Sub chtW_CursorChanged(sender As System.Object, e As System.EventArgs) Handles chtW.CursorChanged

    End Sub

    ''' <summary>
    ''' Toggles chtW between its fixed slot and a form-filling view. W_MAX_FG records which view is
    ''' active, and ChtW_MouseDown checks it before reacting; nothing happens while list W has no
    ''' selection.
    ''' </summary>
    Private Sub ChtW_DoubleClick(sender As Object, e As EventArgs) Handles chtW.DoubleClick
        '===================================================================
        '   内容：チャート　ダブルクリック時の処理（最大化解除処理)
        '--------------------------　履　歴　-------------------------------
        '　日付      担当    内容
        '　08/02/10  ---------初版
        '===================================================================
        '選択されてない場合
        If lstW.SelectedIndex = -1 Then Exit Sub
        ' Restore branch: the chart goes back to a 517 by 150 slot at Top 0. With chtA at Top 156
        ' and chtC at Top 355, the three 150-pixel charts sit in separate bands.
        If W_MAX_FG = True Then '最大化されていた場合　PAIがチャート部全面に上がっているのを下げる
            W_MAX_FG = False
            chtW.Dock = System.Windows.Forms.DockStyle.None
            chtW.Top = 0
            chtW.Left = -1
            chtW.Height = 150
            chtW.Width = 517
            '表示サイズを元に戻す
            If WindowState = FormWindowState.Maximized Then
                ' Leaving the maximized window state first lets the fixed 1023 by 553 size set
                ' next take effect on the window itself.
                Me.WindowState = FormWindowState.Normal
            End If
            Me.Height = 553
            Me.Width = 1023
            ' Turning off the maximize box, together with the FixedSingle border set at the end of
            ' this branch, keeps the user from resizing the compact layout whose fixed coordinates
            ' are set here.
            Me.MaximizeBox = False
            ' The gpbW panel returns to its place right of the charts and loses the white backing
            ' it uses over the enlarged chart.
            gpbW.Top = 25                'PAIを下げた位置に戻す
            gpbW.Left = 853
            '===================================
            gpbW.BackColor = System.Drawing.SystemColors.Control        'PAI色を戻す
            btnAddW.Enabled = True                                  '追加ボタンも復活
            btnDelW.Enabled = True                                  '削除ボタンも復活
            W_MAX_FG = False
            Me.Text = "RALVONIA-GRH 02 ■ｸﾞﾗﾌ操作 ﾀﾞﾌﾞﾙｸﾘｯｸ→最大化 P→ﾎﾟｲﾝﾄ表示 L→ﾗｲﾝ表示"
            ' Titles are cleared before one is added, so the chart carries a single title: the
            ' short W_G_TITLE_S here, and the long W_G_TITLE_L when enlarged.
            chtW.Titles.Clear()
            chtW.Titles.Add(W_G_TITLE_S)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Else
            ' Enlarge branch: the chart is brought forward and docked to fill the form. gpbW is
            ' then brought forward after it so that the panel stays visible on top of the chart
            ' instead of being covered.
            chtW.BringToFront()
            chtW.Dock = System.Windows.Forms.DockStyle.Fill
            gpbW.BringToFront()
            gpbW.BackColor = Color.White
            ' The panel is pinned to the bottom-right corner from the current form size; for
            ' example, at 553 high and 1023 wide, a panel 100 high and 150 wide lands at Top 414
            ' and Left 858.
            gpbW.Top = Me.Height - gpbW.Height - 39              'PAI下に
            gpbW.Left = Me.Width - gpbW.Width - 15
            ' Add and delete are disabled while enlarged and are re-enabled only by the restore
            ' branch.
            Me.MaximizeBox = True
            btnAddW.Enabled = False                                  '追加ボタンも蓋
            btnDelW.Enabled = False                                  '削除ボタンも蓋
            W_MAX_FG = True
            ' W_SEL_FG is cleared each time the enlarged view is entered.
            W_SEL_FG = False
            chtW.Titles.Clear()
            chtW.Titles.Add(W_G_TITLE_L)
            ' A sizable border and the maximize box let the user grow the window in this view, and
            ' focus goes to the chart so that keyboard input reaches it.
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
            chtW.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Same toggle as ChtW_DoubleClick, here for chtA, using A_MAX_FG and A_G_TITLE_S/A_G_TITLE_L,
    ''' with the chart's slot at Top 156 and gpbA restored to Top 179.
    ''' </summary>
    Private Sub ChtA_DoubleClick(sender As Object, e As EventArgs) Handles chtA.DoubleClick
        '===================================================================
        '   内容：チャート　ダブルクリック時の処理（最大化解除処理)
        '--------------------------　履　歴　-------------------------------
        '　日付      担当    内容
        '　08/02/10  ---------初版
        '===================================================================
        '選択されてない場合
        If lstA.SelectedIndex = -1 Then Exit Sub
        If A_MAX_FG = True Then '最大化されていた場合　PAIがチャート部全面に上がっているのを下げる
            A_MAX_FG = False
            chtA.Dock = System.Windows.Forms.DockStyle.None
            chtA.Top = 156
            chtA.Left = -1
            chtA.Height = 150
            chtA.Width = 517
            '表示サイズを元に戻す
            If WindowState = FormWindowState.Maximized Then
                Me.WindowState = FormWindowState.Normal
            End If
            Me.Height = 553
            Me.Width = 1023
            Me.MaximizeBox = False
            gpbA.Top = 179              'PAIを下げた位置に戻す
            gpbA.Left = 853
            '===================================
            gpbA.BackColor = System.Drawing.SystemColors.Control       'PAI色を戻す
            btnAddA.Enabled = True                                  '追加ボタンも復活
            btnDelA.Enabled = True                                  '削除ボタンも復活
            A_MAX_FG = False
            Me.Text = "RALVONIA-GRH 02 ■ｸﾞﾗﾌ操作 ﾀﾞﾌﾞﾙｸﾘｯｸ→最大化 P→ﾎﾟｲﾝﾄ表示 L→ﾗｲﾝ表示"
            chtA.Titles.Clear()
            chtA.Titles.Add(A_G_TITLE_S)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Else
            chtA.BringToFront()
            chtA.Dock = System.Windows.Forms.DockStyle.Fill
            gpbA.BringToFront()
            gpbA.BackColor = Color.White
            gpbA.Top = Me.Height - gpbA.Height - 39                'PAI下に
            gpbA.Left = Me.Width - gpbA.Width - 15
            Me.MaximizeBox = True
            btnAddA.Enabled = False                                 '追加ボタン無効
            btnDelA.Enabled = False                                  '削除ボタンも無効
            A_MAX_FG = True
            A_SEL_FG = False
            chtA.Titles.Clear()
            chtA.Titles.Add(A_G_TITLE_L)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
            chtA.Focus()
        End If

    End Sub
    ''' <summary>
    ''' Same toggle for chtC, with its slot at Top 355 and gpbC restored to Top 381. The short title
    ''' C_G_TITLE_S shown on restore is the one ChtC_MouseDown rebuilds.
    ''' </summary>
    Private Sub ChtC_DoubleClick(sender As Object, e As EventArgs) Handles chtC.DoubleClick
        '===================================================================
        '   内容：チャート　ダブルクリック時の処理（最大化解除処理)
        '--------------------------　履　歴　-------------------------------
        '　日付      担当    内容
        '　08/02/10  ---------初版
        '===================================================================
        '選択されてない場合
        If lstC.SelectedIndex = -1 Then Exit Sub
        If C_MAX_FG = True Then         '最大化されていた場合　PAIがチャート部全面に上がっているのを下げる
            C_MAX_FG = False
            chtC.Dock = System.Windows.Forms.DockStyle.None
            chtC.Top = 355
            chtC.Left = -1
            chtC.Height = 150
            chtC.Width = 517
            '表示サイズを元に戻す
            If WindowState = FormWindowState.Maximized Then
                Me.WindowState = FormWindowState.Normal
            End If
            Me.Height = 553
            Me.Width = 1023
            Me.MaximizeBox = False
            gpbC.Top = 381  'PAIを下げた位置に戻す
            gpbC.Left = 853
            '===================================
            gpbC.BackColor = System.Drawing.SystemColors.Control       'PAI色を戻す
            btnAddC.Enabled = True                                  '追加ボタンも復活
            btnDelC.Enabled = True                                  '削除ボタンも復活
            C_MAX_FG = False
            Me.Text = "RALVONIA-GRH 02 ■ｸﾞﾗﾌ操作 ﾀﾞﾌﾞﾙｸﾘｯｸ→最大化 P→ﾎﾟｲﾝﾄ表示 L→ﾗｲﾝ表示"
            chtC.Titles.Clear()
            chtC.Titles.Add(C_G_TITLE_S)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Else
            chtC.BringToFront()
            chtC.Dock = System.Windows.Forms.DockStyle.Fill
            gpbC.BringToFront()
            gpbC.BackColor = Color.White
            gpbC.Top = Me.Height - gpbC.Height - 39                'PAI下に
            gpbC.Left = Me.Width - gpbC.Width - 15
            Me.MaximizeBox = True
            btnAddC.Enabled = False                                  '追加ボタンも蓋
            btnDelC.Enabled = False                                  '削除ボタンも蓋
            C_MAX_FG = True
            C_SEL_FG = False
            chtC.Titles.Clear()
            chtC.Titles.Add(C_G_TITLE_L)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
            chtC.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Acts only while chtW is enlarged. A left press stores the X-axis value under the pointer in
    ''' MDX and returns; a right press restores the full-period view and rebuilds the long title.
    ''' </summary>
    Private Sub ChtW_MouseDown(sender As Object, e As MouseEventArgs) Handles chtW.MouseDown
        '===================================================================
        '   内容：マウス押下時（座標をMDXに設定）
        '--------------------------　履　歴　-------------------------------
        '　日付      担当    内容
        '　08/02/13  ---------初版
        '===================================================================
        Dim STA As String                   'StartDate
        Dim STO As String                   'StopDate
        Dim TT As String
        If W_MAX_FG = True Then         '最大化画面（Chatフルスクリーン表示)
            Select Case e.Button

                Case Windows.Forms.MouseButtons.Left

                    ' PixelPositionToValue turns the pixel column e.X into a value on this chart's
                    ' X-axis scale, and nothing else happens on a left press.
                    MDX = chtW.ChartAreas(0).AxisX.PixelPositionToValue(e.X)
                    Exit Sub

                Case Windows.Forms.MouseButtons.Right       '全期間表示に戻す

                    If (W_MAX_FG = True) Then
                        With chtW.ChartAreas(0)
                            ' W_CT holds the point count as text. With one point the axis runs
                            ' from 0 to 2 instead of a zero-width span from 1 to 1; with "240" it
                            ' runs from 1 to 240. W_X_MIN_NOW and W_X_MAX_NOW are kept equal to
                            ' the axis limits.
                            If W_CT = "1" Then
                                .AxisX.Minimum = 0
                                .AxisX.Maximum = CLng(W_CT) + 1
                                W_X_MIN_NOW = 0
                                W_X_MAX_NOW = CLng(W_CT) + 1
                            Else
                                .AxisX.Minimum = 1
                                .AxisX.Maximum = CLng(W_CT)
                                W_X_MIN_NOW = 1
                                W_X_MAX_NOW = CLng(W_CT)
                            End If

                        End With
                        ' W_MIGI_CLICK_FG is set to mark that the full range was restored by a
                        ' right press.
                        W_MIGI_CLICK_FG = True
                        '測定期間をリストにセット
                        STA = W_NITIJI(0).ToString("yyyy/MM/dd") & " " & W_NITIJI(0).ToString("HH:mm")
                        ' The period runs from W_NITIJI(0) to W_NITIJI(W_CT - 1), and with one
                        ' point both ends use element 0; each end is formatted as yyyy/MM/dd
                        ' HH:mm.
                        If W_CT = "1" Then          'データ数 = 1 つの場合
                            STO = W_NITIJI(0).ToString("yyyy/MM/dd") & " " & W_NITIJI(0).ToString("HH:mm")
                        Else
                            STO = W_NITIJI(CLng(W_CT) - 1).ToString("yyyy/MM/dd") & " " & W_NITIJI(CLng(W_CT) - 1).ToString("HH:mm")
                        End If
                        ' For example, a time of 12:30 becomes 12：30, and every slash in the date
                        ' part is swapped for its full-width form in the same way.
                        STA = STA.Replace("/", "／")                                                'OS指定文字/および:0を置換
                        STA = STA.Replace(":", "：")                                                'IIS時には  : / で落ちる
                        STO = STO.Replace("/", "／")
                        STO = STO.Replace(":", "：")

                        ' The converted ends are kept in W_STA_V and W_STO_V as the displayed
                        ' period.
                        W_STA_V = STA
                        W_STO_V = STO
                        ' The title is a header, a blank line and three detail lines built from
                        ' the W_ fields.
                        TT = "－水圧データ－" + ControlChars.CrLf + ControlChars.CrLf
                        TT = TT + "■水位計　製番=" & W_SER & "┃水位レンジ=" & W_RANGE & "┃地点1=" & W_TITEN1
                        TT = TT & ControlChars.CrLf
                        TT = TT + "全測定期間=" & STA & "～" & STO
                        TT = TT & ControlChars.CrLf
                        TT = TT + "圧力=" & W_PRESS_LO & "～" & W_PRESS_HI
                        TT = TT + "┃表示データー数=" & W_CT & "┃測定インターバル=" & W_INTERVAL & "┃停止の種類=" & W_TEISHI
                        ' Kept in W_G_TITLE_L, so after a restore the next enlarge shows this same
                        ' text.
                        W_G_TITLE_L = TT


                        chtW.Titles.Clear()
                        chtW.Titles.Add(TT)

                        With chtW
                            ' The primary Y limits come from W_K_MAX/W_K_MIN and the secondary
                            ' ones from W_O_MAX/W_O_MIN. Format returns text rounded to three
                            ' decimals, which Option Strict Off lets convert back to Double, so
                            ' 12.34567 becomes 12.346.
                            .ChartAreas(0).AxisY.Maximum = Format(W_K_MAX, "0.000")
                            .ChartAreas(0).AxisY.Minimum = Format(W_K_MIN, "0.000")
                            .ChartAreas(0).AxisY2.Maximum = Format(W_O_MAX, "0.000")
                            .ChartAreas(0).AxisY2.Minimum = Format(W_O_MIN, "0.000")

                        End With
                    End If

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Same as ChtW_MouseDown but for chtA, using the A_ fields; the title has the same layout and
    ''' is kept in A_G_TITLE_L.
    ''' </summary>
    Private Sub ChtA_MouseDown(sender As Object, e As MouseEventArgs) Handles chtA.MouseDown
        '===================================================================
        '   内容：マウス押下時（座標をMDXに設定）
        '--------------------------　履　歴　-------------------------------
        '　日付      担当    内容
        '　08/02/13  ---------初版
        '===================================================================
        Dim STA As String                   'StartDate
        Dim STO As String                   'StopDate
        Dim TT As String
        If A_MAX_FG = True Then         '最大化画面（Chatフルスクリーン表示)

            Select Case e.Button

                Case Windows.Forms.MouseButtons.Left

                    MDX = chtA.ChartAreas(0).AxisX.PixelPositionToValue(e.X)
                    Exit Sub

                Case Windows.Forms.MouseButtons.Right       '全期間表示に戻す

                    If (A_MAX_FG = True) Then
                        With chtA.ChartAreas(0)
                            If A_CT = "1" Then
                                .AxisX.Minimum = 0
                                .AxisX.Maximum = CLng(A_CT) + 1
                                A_X_MIN_NOW = 0
                                A_X_MAX_NOW = CLng(A_CT) + 1
                            Else
                                .AxisX.Minimum = 1
                                .AxisX.Maximum = CLng(A_CT)
                                A_X_MIN_NOW = 1
                                A_X_MAX_NOW = CLng(A_CT)
                            End If
                        End With
                        A_MIGI_CLICK_FG = True
                        '測定期間をリストにセット
                        STA = A_NITIJI(0).ToString("yyyy/MM/dd") & " " & A_NITIJI(0).ToString("HH:mm")
                        If A_CT = "1" Then          'データ数 = 1 つの場合
                            STO = A_NITIJI(0).ToString("yyyy/MM/dd") & " " & A_NITIJI(0).ToString("HH:mm")
                        Else
                            STO = A_NITIJI(CLng(A_CT) - 1).ToString("yyyy/MM/dd") & " " & A_NITIJI(CLng(A_CT) - 1).ToString("HH:mm")
                        End If
                        STA = STA.Replace("/", "／")                                                'OS指定文字/および:0を置換
                        STA = STA.Replace(":", "：")                                                'IIS時には  : / で落ちる
                        STO = STO.Replace("/", "／")
                        STO = STO.Replace(":", "：")

                        A_STA_V = STA
                        A_STO_V = STO
                        TT = "－大気圧データ－" & ControlChars.CrLf & ControlChars.CrLf
                        TT = TT & "■大気圧計　製番=" & A_SER & "┃水位レンジ=" & A_RANGE & "┃地点1=" & A_TITEN1 & ControlChars.CrLf
                        TT = TT & "全測定期間=" & STA & "～" & STO & ControlChars.CrLf
                        TT = TT & "圧力=" & A_PRESS_LO & "～" & A_PRESS_HI
                        TT = TT & "┃表示データー数=" & A_CT & "┃測定インターバル=" & A_INTERVAL & "┃停止の種類=" & A_TEISHI
                        A_G_TITLE_L = TT

                        With chtA
                            .Titles.Clear()
                            .Titles.Add(TT)

                            .ChartAreas(0).AxisY.Maximum = Format(A_K_MAX, "0.000")
                            .ChartAreas(0).AxisY.Minimum = Format(A_K_MIN, "0.000")
                            .ChartAreas(0).AxisY2.Maximum = Format(A_O_MAX, "0.000")
                            .ChartAreas(0).AxisY2.Minimum = Format(A_O_MIN, "0.000")

                        End With

                    End If

            End Select
        End If

    End Sub
    ''' <summary>
    ''' Same left and right press handling for chtC, except that the period ends go straight into
    ''' C_STA_V and C_STO_V, and two titles are rebuilt: C_G_TITLE_S for the restored view, and
    ''' C_G_TITLE_L, which is shown now.
    ''' </summary>
    Private Sub ChtC_MouseDown(sender As Object, e As MouseEventArgs) Handles chtC.MouseDown
        '===================================================================
        '   内容：マウス押下時（座標をMDXに設定）
        '--------------------------　履　歴　-------------------------------
        '　日付      担当    内容
        '　08/02/13  ---------初版
        '===================================================================
        If C_MAX_FG = True Then         '最大化画面（Chatフルスクリーン表示)
            Select Case e.Button

                Case Windows.Forms.MouseButtons.Left

                    MDX = chtC.ChartAreas(0).AxisX.PixelPositionToValue(e.X)
                    Exit Sub

                Case Windows.Forms.MouseButtons.Right       '全期間表示に戻す

                    If (C_MAX_FG = True) Then
                        With chtC.ChartAreas(0)
                            ' The axis limits follow the same one-point rule as the other charts
                            ' and are mirrored in C_X_MIN_NOW and C_X_MAX_NOW.
                            If C_CT = "1" Then
                                .AxisX.Minimum = 0
                                .AxisX.Maximum = CLng(C_CT) + 1
                                C_X_MIN_NOW = 0
                                C_X_MAX_NOW = CLng(C_CT) + 1
                            Else
                                .AxisX.Minimum = 1
                                .AxisX.Maximum = CLng(C_CT)
                                C_X_MIN_NOW = 1
                                C_X_MAX_NOW = CLng(C_CT)
                            End If
                        End With
                        C_MIGI_CLICK_FG = True
                        '測定期間をリストにセット
                        ' The displayed period comes from the first and last of C_CT entries in
                        ' C_NITIJI_W. The array must hold at least C_CT of them.
                        C_STA_V = C_NITIJI_W(0).ToString("yyyy/MM/dd") & " " & C_NITIJI_W(0).ToString("HH:mm")
                        If C_CT = "1" Then          'データ数 = 1 つの場合
                            C_STO_V = C_NITIJI_W(0).ToString("yyyy/MM/dd") & " " & C_NITIJI_W(0).ToString("HH:mm")
                        Else
                            C_STO_V = C_NITIJI_W(CLng(C_CT) - 1).ToString("yyyy/MM/dd") & " " & C_NITIJI_W(CLng(C_CT) - 1).ToString("HH:mm")
                        End If
                        C_STA_V = C_STA_V.Replace("/", "／")                                                'OS指定文字/および:0を置換
                        C_STA_V = C_STA_V.Replace(":", "：")                                                'IIS時には  : / で落ちる
                        C_STO_V = C_STO_V.Replace("/", "／")
                        C_STO_V = C_STO_V.Replace(":", "：")

                        ' The short title has two lines, one per gauge, built from the C_ fields
                        ' and their _2 counterparts.
                        C_G_TITLE_S = "－補正データ－　■水位計　製番=" & C_SER & "┃水位レンジ=" & C_RANGE & "┃地点1=" & C_TITEN1 + ControlChars.CrLf
                        C_G_TITLE_S = C_G_TITLE_S + "　　　　　　　　　　　　■大気圧計　製番=" & C_SER_2 & "┃水位レンジ=" & C_RANGE_2 & "┃地点1=" & C_TITEN1_2

                        ' The long title opens with C_WATER_OFS converted to Single and shown to
                        ' three decimals, so 0.1234 gives 0.123. It then has one block per gauge,
                        ' taking the water gauge period from C_STA_G/C_STO_G and the other from
                        ' C_STA_G_2 and C_AIR_LAST_SMPL_TIME.
                        C_G_TITLE_L = "－補正データ－　ｿﾌﾄｳｪｱ水位ｵﾌｾｯﾄ=" & Format(CSng(C_WATER_OFS), "0.000") & "mH2O" + ControlChars.CrLf & ControlChars.CrLf
                        C_G_TITLE_L = C_G_TITLE_L + "■水位計　製番=" & C_SER & "┃水位レンジ=" & C_RANGE & "┃地点1=" & C_TITEN1
                        C_G_TITLE_L = C_G_TITLE_L + "┃全測定期間=" & C_STA_G & "～" & C_STO_G & ControlChars.CrLf
                        C_G_TITLE_L = C_G_TITLE_L + "　　　　圧力=" & C_PRESS_LO & "～" & C_PRESS_HI & "┃測定インターバル=" & C_INTERVAL & "┃停止の種類=" & C_TEISHI + ControlChars.CrLf + ControlChars.CrLf
                        C_G_TITLE_L = C_G_TITLE_L + "■大気圧計　製番=" & C_SER_2 & "┃水位レンジ=" & C_RANGE_2 & "┃地点1=" & C_TITEN1_2
                        C_G_TITLE_L = C_G_TITLE_L + "┃全測定期間=" & C_STA_G_2 & "～" & C_AIR_LAST_SMPL_TIME + ControlChars.CrLf
                        C_G_TITLE_L = C_G_TITLE_L + "　　　　圧力=" & C_PRESS_LO_2 & "～" & C_PRESS_HI_2 & "┃測定インターバル=" & C_INTERVAL_2 & "┃停止の種類=" & C_TEISHI_2
                        C_G_TITLE_L = C_G_TITLE_L + ControlChars.CrLf + ControlChars.CrLf
                        ' Only this last line depends on the current press: it shows the count
                        ' C_CT and the period just computed.
                        C_G_TITLE_L = C_G_TITLE_L + "■補正後水位　表示データ数=" & C_CT & "┃表示測定期間=" & C_STA_V & "～" & C_STO_V

                        With chtC
                            .Titles.Clear()
                            .Titles.Add(C_G_TITLE_L)

                            ' The Y limits are restored from the stored C_ values, rounded to
                            ' three decimals as on the other charts.
                            .ChartAreas(0).AxisY.Maximum = Format(C_K_MAX, "0.000")
                            .ChartAreas(0).AxisY.Minimum = Format(C_K_MIN, "0.000")
                            .ChartAreas(0).AxisY2.Maximum = Format(C_O_MAX, "0.000")
                            .ChartAreas(0).AxisY2.Minimum = Format(C_O_MIN, "0.000")

                        End With
                        ' C_XJIKU_FLAG is set only after the axes have been reset to the full
                        ' range.
                        C_XJIKU_FLAG = True
                    End If
            End Select
        End If
    End Sub


End Class
