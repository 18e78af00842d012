' Gives three parallel chart and list pairs (W, A and C) their hover feedback, printing and column
' sorting. Moving over a list puts the hovered item into a tooltip. In maximized chart mode,
' moving over a chart writes the hovered point's label and both series values into the form title.
' A print button builds a landscape PrintDocument whose PrintPage handler enlarges the chart,
' captures it as a bitmap, restores its size, dock and title, and draws the image on one page. A
' header label click calls subOrderChange to reorder the list and flip its direction flag, then
' subDirectColor to highlight that header; the *_MAX_FG, *_DIREC, *_BEFORE_INDEX and
' *_BEFORE_TOOL_T fields carry state between these handlers.
Imports System.Drawing.Printing
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' IndexFromPoint returns ListBox.NoMatches when the pointer is over empty space below the last
    ''' item. A_BEFORE_TOOL_T holds the text last given to the tooltip, so SetToolTip runs only when
    ''' the hovered item changes and not on every mouse move.
    ''' </summary>
    Private Sub lstA_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles lstA.MouseMove
        Dim lstA_Index As Integer
        lstA_Index = lstA.IndexFromPoint(e.Location)
        If lstA_Index = ListBox.NoMatches Then
            ' The tooltip is cleared only if something was showing, so moving over empty space
            ' makes no repeated calls; an empty string marks the cleared state.
            If A_BEFORE_TOOL_T <> "" Then
                ToolTip1.SetToolTip(lstA, "")
            End If
            A_BEFORE_TOOL_T = ""
        Else
            ' Two items with identical text count as the same item here, so moving between them
            ' does not reset the tooltip.
            If A_BEFORE_TOOL_T <> lstA.Items(lstA_Index).ToString Then
                ToolTip1.SetToolTip(lstA, lstA.Items(lstA_Index).ToString)
            End If
            A_BEFORE_TOOL_T = lstA.Items(lstA_Index).ToString
        End If
    End Sub

    ''' <summary>
    ''' Works the same way as the lstA handler, with C_BEFORE_TOOL_T as the cached text for lstC.
    ''' </summary>
    Private Sub lstC_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles lstC.MouseMove
        Dim lstC_Index As Integer
        lstC_Index = lstC.IndexFromPoint(e.Location)
        If lstC_Index = ListBox.NoMatches Then
            If C_BEFORE_TOOL_T <> "" Then
                ToolTip1.SetToolTip(lstC, "")
            End If
            C_BEFORE_TOOL_T = ""
        Else
            If C_BEFORE_TOOL_T <> lstC.Items(lstC_Index).ToString Then
                ToolTip1.SetToolTip(lstC, lstC.Items(lstC_Index).ToString)
            End If
            C_BEFORE_TOOL_T = lstC.Items(lstC_Index).ToString
        End If
    End Sub

    ''' <summary>
    ''' Acts only while the chart is maximized (W_MAX_FG). The title then shows a fixed hint prefix,
    ''' the hovered point's axis label, the first series' value in kPa and the second series' value
    ''' in ℃.
    ''' </summary>
    Private Sub ChtW_MouseMove(sender As Object, e As MouseEventArgs) Handles chtW.MouseMove
        If W_MAX_FG = True Then
            Dim W_PLACE As Long
            Dim W_MAX_NUM As Long
            Dim W_MIN_NUM As Long
            Dim W_TITLE_WORD As String = "■ｸﾞﾗﾌ操作　ﾄﾞﾗｯｸﾞ→範囲選択 右ｸﾘｯｸ→解除┃ﾀﾞﾌﾞﾙｸﾘｯｸ→戻る┃P→ﾎﾟｲﾝﾄ表示 L→ﾗｲﾝ表示　■"

            ' Any exception, such as a second series with fewer points than the first, jumps to
            ' ErrExit and leaves the title as it was.
            On Error GoTo ErrExit

            ' PixelPositionToValue returns a Double, and assigning it to a Long rounds it to a
            ' whole number. Subtracting 1 treats axis value n as Points(n - 1); for example, a
            ' pointer at 7.4 rounds to 7 and reads Points(6).
            W_PLACE = chtW.ChartAreas(0).AxisX.PixelPositionToValue(e.X)
            W_PLACE = W_PLACE - 1
            ' The axis bounds are shifted by the same 1, so they can be compared directly with the
            ' point index.
            W_MAX_NUM = chtW.ChartAreas(0).AxisX.Maximum - 1
            W_MIN_NUM = chtW.ChartAreas(0).AxisX.Minimum - 1

            If W_PLACE > W_MAX_NUM Then
                Exit Sub
            End If

            ' Also rejects a negative index, which occurs when the pointer is left of the first
            ' point.
            If W_PLACE < 0 Or W_PLACE < W_MIN_NUM Then
                Exit Sub
            End If

            ' Axis labels can hold a line break; it is replaced by a space so the title stays on
            ' one line.
            Dim pointLabel As String = chtW.Series(0).Points(W_PLACE).AxisLabel.Replace(vbCrLf, " ")

            ' Both values are shown with three decimals; for example, 101.3 becomes "101.300".
            Me.Text = W_TITLE_WORD + pointLabel + " " + Format(chtW.Series(0).Points(W_PLACE).YValues(0), "0.000") _
                + "kPa " + Format(chtW.Series(1).Points(W_PLACE).YValues(0), "0.000") + "℃"
        End If
        ' Ends the normal path before the ErrExit label.
        Exit Sub

ErrExit:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Same as the chtW handler for chtA, gated by A_MAX_FG, with the same kPa and ℃ units.
    ''' </summary>
    Private Sub ChtA_MouseMove(sender As Object, e As MouseEventArgs) Handles chtA.MouseMove
        If A_MAX_FG = True Then
            Dim A_PLACE As Long
            Dim A_MAX_NUM As Long
            Dim A_MIN_NUM As Long
            Dim A_TITLE_WORD As String = "■ｸﾞﾗﾌ操作　ﾄﾞﾗｯｸﾞ→範囲選択 右ｸﾘｯｸ→解除┃ﾀﾞﾌﾞﾙｸﾘｯｸ→戻る┃P→ﾎﾟｲﾝﾄ表示 L→ﾗｲﾝ表示　■"

            On Error GoTo ErrExit

            A_PLACE = chtA.ChartAreas(0).AxisX.PixelPositionToValue(e.X)
            A_PLACE = A_PLACE - 1
            A_MAX_NUM = chtA.ChartAreas(0).AxisX.Maximum - 1
            A_MIN_NUM = chtA.ChartAreas(0).AxisX.Minimum - 1

            If A_PLACE > A_MAX_NUM Then
                Exit Sub
            End If

            If A_PLACE < 0 Or A_PLACE < A_MIN_NUM Then
                Exit Sub
            End If

            Dim pointLabel As String = chtA.Series(0).Points(A_PLACE).AxisLabel.Replace(vbCrLf, " ")

            Me.Text = A_TITLE_WORD + pointLabel + " " + Format(chtA.Series(0).Points(A_PLACE).YValues(0), "0.000") _
                + "kPa " + Format(chtA.Series(1).Points(A_PLACE).YValues(0), "0.000") + "℃"
        End If
        Exit Sub

ErrExit:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Same as the chtW handler for chtC, gated by C_MAX_FG, except that the first series is shown
    ''' in mH2O.
    ''' </summary>
    Private Sub ChtC_MouseMove(sender As Object, e As MouseEventArgs) Handles chtC.MouseMove
        If C_MAX_FG = True Then
            Dim C_PLACE As Long
            Dim C_MAX_NUM As Long
            Dim C_MIN_NUM As Long
            Dim C_TITLE_WORD As String = "■ｸﾞﾗﾌ操作　ﾄﾞﾗｯｸﾞ→範囲選択 右ｸﾘｯｸ→解除┃ﾀﾞﾌﾞﾙｸﾘｯｸ→戻る┃P→ﾎﾟｲﾝﾄ表示 L→ﾗｲﾝ表示　■"

            On Error GoTo ErrExit

            C_PLACE = chtC.ChartAreas(0).AxisX.PixelPositionToValue(e.X)
            C_PLACE = C_PLACE - 1
            C_MAX_NUM = chtC.ChartAreas(0).AxisX.Maximum - 1
            C_MIN_NUM = chtC.ChartAreas(0).AxisX.Minimum - 1

            If C_PLACE > C_MAX_NUM Then
                Exit Sub
            End If

            If C_PLACE < 0 Or C_PLACE < C_MIN_NUM Then
                Exit Sub
            End If

            Dim pointLabel As String = chtC.Series(0).Points(C_PLACE).AxisLabel.Replace(vbCrLf, " ")

            Me.Text = C_TITLE_WORD + pointLabel + " " + Format(chtC.Series(0).Points(C_PLACE).YValues(0), "0.000") _
                + "mH2O " + Format(chtC.Series(1).Points(C_PLACE).YValues(0), "0.000") + "℃"
        End If
        Exit Sub

ErrExit:
        Exit Sub
    End Sub

    ''' <summary>
    ''' pd.Print raises PrintPage, which is handled by W_pd_PrintPage. That handler sets
    ''' HasMorePages to False, so exactly one page is printed. Landscape is set as the default
    ''' before the dialog is shown, and the user can still change it there.
    ''' </summary>
    Private Sub btnPrintW_Click(sender As Object, e As EventArgs) Handles btnPrintW.Click
        Dim pd As New PrintDocument
        AddHandler pd.PrintPage, AddressOf W_pd_PrintPage
        Dim dialog As New PrintDialog

        pd.DefaultPageSettings.Landscape = True 'A4横向き設定

        dialog.Document = pd

        ' If the dialog is cancelled, nothing is printed.
        If dialog.ShowDialog = DialogResult.OK Then
            pd.Print()
        End If
    End Sub

    ''' <summary>
    ''' Same flow as the W button, with A_pd_PrintPage drawing chtA.
    ''' </summary>
    Private Sub btnPrintA_Click(sender As Object, e As EventArgs) Handles btnPrintA.Click
        Dim pd As New PrintDocument
        AddHandler pd.PrintPage, AddressOf A_pd_PrintPage
        Dim dialog As New PrintDialog

        pd.DefaultPageSettings.Landscape = True 'A4横向き設定

        dialog.Document = pd

        If dialog.ShowDialog = DialogResult.OK Then
            pd.Print()
        End If
    End Sub

    ''' <summary>
    ''' Same flow as the W button, with C_pd_PrintPage drawing chtC.
    ''' </summary>
    Private Sub btnPrintC_Click(sender As Object, e As EventArgs) Handles btnPrintC.Click
        Dim pd As New PrintDocument
        AddHandler pd.PrintPage, AddressOf C_pd_PrintPage
        Dim dialog As New PrintDialog

        pd.DefaultPageSettings.Landscape = True 'A4横向き設定

        dialog.Document = pd

        If dialog.ShowDialog = DialogResult.OK Then
            pd.Print()
        End If
    End Sub

    ''' <summary>
    ''' Renders chtW for printing. The handler saves its size, undocks it, enlarges it to 1000×600,
    ''' swaps in the long title, captures a bitmap, and then puts the dock, title, size and
    ''' visibility back in reverse order. Only after that does it draw the bitmap on the page.
    ''' </summary>
    Private Sub W_pd_PrintPage(sender As Object, e As PrintPageEventArgs)
        ' The size is saved before any change so the on-screen layout can be restored afterwards.
        Dim W_CUR_WID As Int64 = chtW.Width '印刷完了後、元に戻す
        Dim W_CUR_HEI As Int64 = chtW.Height '印刷完了後、元に戻す

        ' While docked with Fill, the chart is held to its parent's size, so it is undocked first
        ' for the 1000×600 size to take effect.
        If W_MAX_FG = True Then
            chtW.Dock = DockStyle.None
        End If

        chtW.Width = 1000 '大きくしないと文字が小さい
        chtW.Height = 600 '大きくしないと文字が小さい

        '2015.10.7 START 画面モードのときはタイトルは小さく。ダブルクリックすると大きくなる。
        If Not W_MAX_FG Then
            ' In screen mode the chart carries the short title W_G_TITLE_S; the long title
            ' W_G_TITLE_L is used only for the printed image. In maximized mode the title is not
            ' touched.
            chtW.Titles.Clear()
            chtW.Titles.Add(W_G_TITLE_L)
        End If
        '2015.10.7 END

        'グラフの描画
        Dim graphImage As New Bitmap(chtW.Width, chtW.Height) '描画対象のBitmap
        ' The chart stays hidden while it is at print size and is shown again only after its saved
        ' size is back.
        chtW.Visible = False

        ' The bitmap was created after the resize, so it matches the 1000×600 control, and the
        ' whole control is captured.
        chtW.DrawToBitmap(graphImage, New Rectangle(0, 0, chtW.Width, chtW.Height))

        ' Re-docking returns the maximized chart to filling its parent.
        If W_MAX_FG = True Then
            chtW.Dock = DockStyle.Fill
        End If

        '2015.10.7 START 画面モード時はダブルクリックで大きくなる
        If Not W_MAX_FG Then
            ' Puts the short screen title back after the capture.
            chtW.Titles.Clear()
            chtW.Titles.Add(W_G_TITLE_S)
        End If
        '2015.10.7 END

        '大きくしていたグラフを元に戻す
        chtW.Width = W_CUR_WID
        ' The saved Int64 values are converted back to the Integer Width and Height.
        chtW.Height = W_CUR_HEI
        chtW.Visible = True

        '印刷を実行
        ' In the default print unit of 1/100 inch this places the 1000×600 image 1 inch from the
        ' top-left corner at 10×6 inches, which fits landscape A4 (about 11.7×8.3 inches).
        e.Graphics.DrawImage(graphImage, 100, 100, graphImage.Width, graphImage.Height)
        ' The printout is always a single page.
        e.HasMorePages = False
        ' The bitmap is needed only for this DrawImage call and is disposed straight after it.
        graphImage.Dispose()
    End Sub

    ''' <summary>
    ''' Same steps as W_pd_PrintPage for chtA, using A_MAX_FG and the A_G_TITLE_L and A_G_TITLE_S
    ''' titles.
    ''' </summary>
    Private Sub A_pd_PrintPage(sender As Object, e As PrintPageEventArgs)
        Dim A_CUR_WID As Int64 = chtA.Width '印刷完了後、元に戻す
        Dim A_CUR_HEI As Int64 = chtA.Height '印刷完了後、元に戻す

        If A_MAX_FG = True Then
            chtA.Dock = DockStyle.None
        End If

        chtA.Width = 1000 '大きくしないと文字が小さい
        chtA.Height = 600 '大きくしないと文字が小さい

        '2015.10.7 START 画面モードのときはタイトルは小さく。ダブルクリックすると大きくなる。
        If Not A_MAX_FG Then
            chtA.Titles.Clear()
            chtA.Titles.Add(A_G_TITLE_L)
        End If
        '2015.10.7 END

        'グラフの描画
        Dim graphImage As New Bitmap(chtA.Width, chtA.Height) '描画対象のBitmap
        chtA.Visible = False

        chtA.DrawToBitmap(graphImage, New Rectangle(0, 0, chtA.Width, chtA.Height))

        If A_MAX_FG = True Then
            chtA.Dock = DockStyle.Fill
        End If

        '2015.10.7 START 画面モード時はダブルクリックで大きくなる
        If Not A_MAX_FG Then
            chtA.Titles.Clear()
            chtA.Titles.Add(A_G_TITLE_S)
        End If
        '2015.10.7 END

        '大きくしていたグラフを元に戻す
        chtA.Width = A_CUR_WID
        chtA.Height = A_CUR_HEI
        chtA.Visible = True

        '印刷を実行
        e.Graphics.DrawImage(graphImage, 100, 100, graphImage.Width, graphImage.Height)
        ' Same 1/100-inch placement as the W page.
        e.HasMorePages = False
        graphImage.Dispose()
    End Sub

    ''' <summary>
    ''' Same steps as W_pd_PrintPage for chtC, using C_MAX_FG and the C_G_TITLE_L and C_G_TITLE_S
    ''' titles.
    ''' </summary>
    Private Sub C_pd_PrintPage(sender As Object, e As PrintPageEventArgs)
        Dim C_CUR_WID As Int64 = chtC.Width '印刷完了後、元に戻す
        Dim C_CUR_HEI As Int64 = chtC.Height '印刷完了後、元に戻す

        If C_MAX_FG = True Then
            chtC.Dock = DockStyle.None
        End If

        chtC.Width = 1000 '大きくしないと文字が小さい
        chtC.Height = 600 '大きくしないと文字が小さい

        '2015.10.7 START 画面モードのときはタイトルは小さく。ダブルクリックすると大きくなる。
        If Not C_MAX_FG Then
            chtC.Titles.Clear()
            chtC.Titles.Add(C_G_TITLE_L)
        End If
        '2015.10.7 END

        'グラフの描画
        Dim graphImage As New Bitmap(chtC.Width, chtC.Height) '描画対象のBitmap
        chtC.Visible = False

        chtC.DrawToBitmap(graphImage, New Rectangle(0, 0, chtC.Width, chtC.Height))

        If C_MAX_FG = True Then
            chtC.Dock = DockStyle.Fill
        End If

        '2015.10.7 START 画面モード時はダブルクリックで大きくなる
        If Not C_MAX_FG Then
            chtC.Titles.Clear()
            chtC.Titles.Add(C_G_TITLE_S)
        End If
        '2015.10.7 END

        '大きくしていたグラフを元に戻す
        chtC.Width = C_CUR_WID
        chtC.Height = C_CUR_HEI
        chtC.Visible = True

        '印刷を実行
        e.Graphics.DrawImage(graphImage, 100, 100, graphImage.Width, graphImage.Height)
        ' Same 1/100-inch placement as the W page.
        e.HasMorePages = False
        graphImage.Dispose()
    End Sub

    ''' <summary>
    ''' Re-sorts a period list by column p and flips the direction for that list on every call. Each
    ''' item must read serial┃range┃site┃startDate～stopDate, with at least three ┃ and one ～ in the
    ''' last part. p 0 to 4 picks those five fields as the key; any other p keeps the current order
    ''' but still applies and flips the direction.
    ''' </summary>
    Private Sub subOrderChange(cht As Chart, lst As ListBox, p As Integer)
        Dim i2 As Long
        Dim w As String() 'ソートのため
        Dim B_DIREC As Boolean

        ' Slots 1 to 3 receive the positions of the first three ┃ characters and slot 0 stays
        ' unused. Slot 4 can take a fourth ┃, but a fifth one in a single item has no slot.
        Dim w3(4) As Integer
        Dim spoint As Integer
        Dim wpoint As Integer
        Dim sep As String = "┃"

        ' ListCount is the last index. An empty list gives -1, which makes every array empty and
        ' skips every loop, so the list is only cleared and refilled with nothing.
        Dim ListCount As Long = lst.Items.Count - 1
        ' This is the selection before sorting, or -1 if nothing is selected; it is remapped to
        ' the new position further down.
        Dim beforeIndex As Integer = lst.SelectedIndex

        Dim cokW(ListCount) As String 'list格納データ（退避用に使用）
        Dim serW(ListCount) As String ''list格納データ（製番項目）
        Dim rangeW(ListCount) As String ''list格納データ（レンジ項目）
        Dim titen1W(ListCount) As String ''list格納データ（地点1項目）
        Dim startW2(ListCount) As String '開始の日付格納
        Dim stopW2(ListCount) As String '終了の日付格納
        ' bscr starts as 0, 1, 2, …. It is sorted along with the key, so afterwards bscr(k) is the
        ' original index of the row that now sits at position k.
        Dim bscr(ListCount) As Integer ''sort保存
        Dim asrc(ListCount) As Integer '戻し用
        'シーケンスから項目を作成
        '開始日、終了日を日付に分割
        For i2 = 0 To ListCount
            cokW(i2) = lst.Items(i2).ToString
            bscr(i2) = i2
            '区切り文字の位置を作成
            spoint = 1
            ' Scans for every ┃, advancing past each one found, and records the positions from
            ' slot 1 upward.
            wpoint = cokW(i2).IndexOf(sep)
            While 0 <= wpoint
                w3(spoint) = wpoint
                spoint = spoint + 1
                '2周目への設定
                wpoint = wpoint + sep.Length
                ' Stops if a ┃ is the last character, because searching from past the end would
                ' throw.
                If wpoint >= cokW(i2).Length Then
                    Exit While
                End If
                wpoint = cokW(i2).IndexOf(sep, wpoint)
            End While

            ' Example: in "S1┃R2┃P3┃a～b" the separators are at 2, 5 and 8. That gives serial "S1",
            ' range Substring(3, 2) = "R2", site Substring(6, 2) = "P3" and remainder "a～b". The
            ' +1 offsets rely on ┃ being one character long.
            serW(i2) = cokW(i2).Substring(0, w3(1))
            rangeW(i2) = cokW(i2).Substring(w3(1) + 1, w3(2) - w3(1) - 1)
            titen1W(i2) = cokW(i2).Substring(w3(2) + 1, w3(3) - w3(2) - 1)
            Dim cokWRM As String = cokW(i2).Substring(w3(3) + 1)

            '開始データと終了データを分割
            startW2(i2) = cokWRM.Substring(0, cokWRM.IndexOf("～"))
            ' The remainder is split at its first ～, giving start "a" and stop "b" in the example.
            ' An item without ～ makes IndexOf return -1, and the Substring call then throws.
            stopW2(i2) = cokWRM.Substring(cokWRM.IndexOf("～") + 1)

        Next i2

        ' Array.Sort(keys, items) reorders the key array as well as the items. The key column is
        ' therefore reset from the clone w before each companion column is sorted, so every column
        ' is ordered by the same key sequence and rows stay aligned. Array.Sort is not stable, so
        ' rows with equal keys may change their relative order.
        Select Case p
            Case 0
                w = CType(serW.Clone, String()) 'ソートのため
                '日付でソート
                Array.Sort(serW, rangeW)
                serW = CType(w.Clone, String())
                Array.Sort(serW, titen1W)
                serW = CType(w.Clone, String())
                Array.Sort(serW, startW2)
                serW = CType(w.Clone, String())
                Array.Sort(serW, stopW2)
                '元に戻し用
                serW = CType(w.Clone, String())
                ' Sorting bscr last leaves the key array sorted and records where each original
                ' row went.
                Array.Sort(serW, bscr)
            Case 1
                w = CType(rangeW.Clone, String())
                Array.Sort(rangeW, serW)
                rangeW = CType(w.Clone, String())
                Array.Sort(rangeW, titen1W)
                rangeW = CType(w.Clone, String())
                Array.Sort(rangeW, startW2)
                rangeW = CType(w.Clone, String())
                Array.Sort(rangeW, stopW2)
                '元に戻し用
                rangeW = CType(w.Clone, String())
                Array.Sort(rangeW, bscr)
            Case 2
                w = CType(titen1W.Clone, String())
                Array.Sort(titen1W, serW)
                titen1W = CType(w.Clone, String())
                Array.Sort(titen1W, rangeW)
                titen1W = CType(w.Clone, String())
                Array.Sort(titen1W, startW2)
                titen1W = CType(w.Clone, String())
                Array.Sort(titen1W, stopW2)
                '元に戻し用
                titen1W = CType(w.Clone, String())
                Array.Sort(titen1W, bscr)
            Case 3
                w = CType(startW2.Clone, String())
                Array.Sort(startW2, serW)
                startW2 = CType(w.Clone, String())
                Array.Sort(startW2, rangeW)
                startW2 = CType(w.Clone, String())
                Array.Sort(startW2, titen1W)
                startW2 = CType(w.Clone, String())
                Array.Sort(startW2, stopW2)
                '元に戻し用
                startW2 = CType(w.Clone, String())
                Array.Sort(startW2, bscr)
            Case 4
                w = CType(stopW2.Clone, String())
                Array.Sort(stopW2, serW)
                stopW2 = CType(w.Clone, String())
                Array.Sort(stopW2, rangeW)
                stopW2 = CType(w.Clone, String())
                Array.Sort(stopW2, titen1W)
                stopW2 = CType(w.Clone, String())
                Array.Sort(stopW2, startW2)
                '元に戻し用
                stopW2 = CType(w.Clone, String())
                Array.Sort(stopW2, bscr)
        End Select

        ' A snapshot of the ascending mapping is kept because the descending branch overwrites
        ' bscr.
        asrc = CType(bscr.Clone, Integer())

        'ソート結果を表示（区分も同時に保存）
        lst.Items.Clear()
        ' The direction flag is chosen by the control's name. A list with any other name leaves
        ' B_DIREC False, sorts descending, and stores no flag.
        If lst.Name = "lstW" Then
            B_DIREC = W_DIREC
        ElseIf lst.Name = "lstA" Then
            B_DIREC = A_DIREC
        ElseIf lst.Name = "lstC" Then
            B_DIREC = C_DIREC
        End If

        ' When the flag is False, the rows are added from last to first (descending) and the flag
        ' is set True, so the next call on the same list adds them ascending.
        If Not B_DIREC Then
            For i2 = 0 To ListCount
                ' This reverses the mapping to match the displayed order. Example: an ascending
                ' bscr of {2,0,1} becomes {1,0,2}.
                bscr(i2) = asrc(ListCount - i2)
            Next i2
            '戻した結果のリストボックスのインデックスを求める
            For i2 = 0 To ListCount
                ' This finds where the previously selected original row now appears. With bscr
                ' {1,0,2}, an old selection of 0 becomes index 1. A previous -1 never matches,
                ' because bscr holds only indices of 0 or more.
                If bscr(i2) = beforeIndex Then
                    beforeIndex = i2
                    Exit For
                End If
            Next i2
            ' Each row is rebuilt in the same serial┃range┃site┃start～stop form it was parsed
            ' from.
            For i2 = ListCount To 0 Step -1
                lst.Items.Add(serW(i2) + "┃" + rangeW(i2) + "┃" + titen1W(i2) + "┃" _
                              + startW2(i2) + "～" + stopW2(i2))
            Next i2

            If lst.Name = "lstW" Then
                ' Flipping the flag here is what makes each click on a header alternate the
                ' direction.
                W_DIREC = True
            ElseIf lst.Name = "lstA" Then
                A_DIREC = True
            ElseIf lst.Name = "lstC" Then
                C_DIREC = True
            End If
        Else
            '戻した結果のリストボックスのインデックスを求める
            For i2 = 0 To ListCount
                ' In ascending order, bscr already maps displayed positions to original rows, so
                ' it is searched without reversing.
                If bscr(i2) = beforeIndex Then
                    beforeIndex = i2
                    Exit For
                End If
            Next i2

            For i2 = 0 To ListCount
                lst.Items.Add(serW(i2) + "┃" + rangeW(i2) + "┃" + titen1W(i2) + "┃" _
                              + startW2(i2) + "～" + stopW2(i2))
            Next i2
            ' Clearing the flag makes the next call sort descending.
            If lst.Name = "lstW" Then
                W_DIREC = False
            ElseIf lst.Name = "lstA" Then
                A_DIREC = False
            ElseIf lst.Name = "lstC" Then
                C_DIREC = False
            End If
        End If

        ' Items.Clear removed the selection, so it is set again only when a row was selected
        ' before the sort.
        If beforeIndex <> -1 Then
            ' The restored index is also stored in the list's *_BEFORE_INDEX field.
            lst.SelectedIndex = beforeIndex
            If lst.Name = "lstW" Then
                W_BEFORE_INDEX = lst.SelectedIndex
            ElseIf lst.Name = "lstA" Then
                A_BEFORE_INDEX = lst.SelectedIndex
            ElseIf lst.Name = "lstC" Then
                C_BEFORE_INDEX = lst.SelectedIndex
            End If
        End If
    End Sub

    ''' <summary>
    ''' P and L switch the charts (frmMain_KeyPress); they must not also move lstW's selection as a
    ''' type-ahead.
    ''' </summary>
    Private Sub lstW_KeyPress(sender As Object, e As KeyPressEventArgs) Handles lstW.KeyPress
        ' IndexOf(Char) matches either case of P and L, because both cases are in the string.
        If "PpLl".IndexOf(e.KeyChar) <> -1 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Each header label sorts its list by that column and then highlights itself. The first
    ''' argument of subDirectColor is 0 for W, 1 for A and 2 for C, and the second argument is the
    ''' same column number passed to subOrderChange.
    ''' </summary>
    Private Sub lblWSer_Click(sender As Object, e As EventArgs) Handles lblWSer.Click
        Call subOrderChange(chtW, lstW, 0)
        Call subDirectColor(0, 0)
    End Sub

    Private Sub lblWRange_Click(sender As Object, e As EventArgs) Handles lblWRange.Click
        Call subOrderChange(chtW, lstW, 1)
        Call subDirectColor(0, 1)
    End Sub

    Private Sub lblWTiten1_Click(sender As Object, e As EventArgs) Handles lblWTiten1.Click
        Call subOrderChange(chtW, lstW, 2)
        Call subDirectColor(0, 2)
    End Sub

    Private Sub lblWStart_Click(sender As Object, e As EventArgs) Handles lblWStart.Click
        Call subOrderChange(chtW, lstW, 3)
        Call subDirectColor(0, 3)
    End Sub

    Private Sub lblWStop_Click(sender As Object, e As EventArgs) Handles lblWStop.Click
        Call subOrderChange(chtW, lstW, 4)
        Call subDirectColor(0, 4)
    End Sub

    ''' <summary>
    ''' Same pattern for chtA and lstA, using graph number 1.
    ''' </summary>
    Private Sub lblASer_Click(sender As Object, e As EventArgs) Handles lblASer.Click
        Call subOrderChange(chtA, lstA, 0)
        Call subDirectColor(1, 0)
    End Sub

    Private Sub lblARange_Click(sender As Object, e As EventArgs) Handles lblARange.Click
        Call subOrderChange(chtA, lstA, 1)
        Call subDirectColor(1, 1)
    End Sub

    Private Sub lblATiten1_Click(sender As Object, e As EventArgs) Handles lblATiten1.Click
        Call subOrderChange(chtA, lstA, 2)
        Call subDirectColor(1, 2)
    End Sub

    Private Sub lblAStart_Click(sender As Object, e As EventArgs) Handles lblAStart.Click
        Call subOrderChange(chtA, lstA, 3)
        Call subDirectColor(1, 3)
    End Sub

    Private Sub lblAStop_Click(sender As Object, e As EventArgs) Handles lblAStop.Click
        Call subOrderChange(chtA, lstA, 4)
        Call subDirectColor(1, 4)
    End Sub

    ''' <summary>
    ''' Same pattern for chtC and lstC, using graph number 2.
    ''' </summary>
    Private Sub lblCSer_Click(sender As Object, e As EventArgs) Handles lblCSer.Click
        Call subOrderChange(chtC, lstC, 0)
        Call subDirectColor(2, 0)
    End Sub

    Private Sub lblCRange_Click(sender As Object, e As EventArgs) Handles lblCRange.Click
        Call subOrderChange(chtC, lstC, 1)
        Call subDirectColor(2, 1)
    End Sub

    Private Sub lblCTiten1_Click(sender As Object, e As EventArgs) Handles lblCTiten1.Click
        Call subOrderChange(chtC, lstC, 2)
        Call subDirectColor(2, 2)
    End Sub

    Private Sub lblCStart_Click(sender As Object, e As EventArgs) Handles lblCStart.Click
        Call subOrderChange(chtC, lstC, 3)
        Call subDirectColor(2, 3)
    End Sub

    Private Sub lblCStop_Click(sender As Object, e As EventArgs) Handles lblCStop.Click
        Call subOrderChange(chtC, lstC, 4)
        Call subDirectColor(2, 4)
    End Sub

    ''' <summary>
    ''' Colours the clicked header yellow and resets the other four headers of that graph to
    ''' SystemColors.Control, so exactly one header per graph is highlighted. A graphNo outside 0 to
    ''' 2 or an itemNo outside 0 to 4 changes nothing.
    ''' </summary>
    Private Sub subDirectColor(graphNo As Integer, itemNo As Integer)
        ' graphNo 0 addresses the W headers.
        If graphNo = 0 Then
            '「シーケンス」から「日時」の順序
            If itemNo = 0 Then
                lblWSer.BackColor = Color.Yellow
                lblWRange.BackColor = SystemColors.Control
                lblWTiten1.BackColor = SystemColors.Control
                lblWStart.BackColor = SystemColors.Control
                lblWStop.BackColor = SystemColors.Control
            ElseIf itemNo = 1 Then
                lblWSer.BackColor = SystemColors.Control
                lblWRange.BackColor = Color.Yellow
                lblWTiten1.BackColor = SystemColors.Control
                lblWStart.BackColor = SystemColors.Control
                lblWStop.BackColor = SystemColors.Control
            ElseIf itemNo = 2 Then
                lblWSer.BackColor = SystemColors.Control
                lblWRange.BackColor = SystemColors.Control
                lblWTiten1.BackColor = Color.Yellow
                lblWStart.BackColor = SystemColors.Control
                lblWStop.BackColor = SystemColors.Control
            ElseIf itemNo = 3 Then
                lblWSer.BackColor = SystemColors.Control
                lblWRange.BackColor = SystemColors.Control
                lblWTiten1.BackColor = SystemColors.Control
                lblWStart.BackColor = Color.Yellow
                lblWStop.BackColor = SystemColors.Control
            ElseIf itemNo = 4 Then
                lblWSer.BackColor = SystemColors.Control
                lblWRange.BackColor = SystemColors.Control
                lblWTiten1.BackColor = SystemColors.Control
                lblWStart.BackColor = SystemColors.Control
                lblWStop.BackColor = Color.Yellow
            End If
        ElseIf graphNo = 1 Then
            '「シーケンス」から「日時」の順序
            If itemNo = 0 Then
                lblASer.BackColor = Color.Yellow
                lblARange.BackColor = SystemColors.Control
                lblATiten1.BackColor = SystemColors.Control
                lblAStart.BackColor = SystemColors.Control
                lblAStop.BackColor = SystemColors.Control
            ElseIf itemNo = 1 Then
                lblASer.BackColor = SystemColors.Control
                lblARange.BackColor = Color.Yellow
                lblATiten1.BackColor = SystemColors.Control
                lblAStart.BackColor = SystemColors.Control
                lblAStop.BackColor = SystemColors.Control
            ElseIf itemNo = 2 Then
                lblASer.BackColor = SystemColors.Control
                lblARange.BackColor = SystemColors.Control
                lblATiten1.BackColor = Color.Yellow
                lblAStart.BackColor = SystemColors.Control
                lblAStop.BackColor = SystemColors.Control
            ElseIf itemNo = 3 Then
                lblASer.BackColor = SystemColors.Control
                lblARange.BackColor = SystemColors.Control
                lblATiten1.BackColor = SystemColors.Control
                lblAStart.BackColor = Color.Yellow
                lblAStop.BackColor = SystemColors.Control
            ElseIf itemNo = 4 Then
                lblASer.BackColor = SystemColors.Control
                lblARange.BackColor = SystemColors.Control
                lblATiten1.BackColor = SystemColors.Control
                lblAStart.BackColor = SystemColors.Control
                lblAStop.BackColor = Color.Yellow
            End If
        ElseIf graphNo = 2 Then
            '「シーケンス」から「日時」の順序
            If itemNo = 0 Then
                lblCSer.BackColor = Color.Yellow
                lblCRange.BackColor = SystemColors.Control
                lblCTiten1.BackColor = SystemColors.Control
                lblCStart.BackColor = SystemColors.Control
                lblCStop.BackColor = SystemColors.Control
            ElseIf itemNo = 1 Then
                lblCSer.BackColor = SystemColors.Control
                lblCRange.BackColor = Color.Yellow
                lblCTiten1.BackColor = SystemColors.Control
                lblCStart.BackColor = SystemColors.Control
                lblCStop.BackColor = SystemColors.Control
            ElseIf itemNo = 2 Then
                lblCSer.BackColor = SystemColors.Control
                lblCRange.BackColor = SystemColors.Control
                lblCTiten1.BackColor = Color.Yellow
                lblCStart.BackColor = SystemColors.Control
                lblCStop.BackColor = SystemColors.Control
            ElseIf itemNo = 3 Then
                lblCSer.BackColor = SystemColors.Control
                lblCRange.BackColor = SystemColors.Control
                lblCTiten1.BackColor = SystemColors.Control
                lblCStart.BackColor = Color.Yellow
                lblCStop.BackColor = SystemColors.Control
            ElseIf itemNo = 4 Then
                lblCSer.BackColor = SystemColors.Control
                lblCRange.BackColor = SystemColors.Control
                lblCTiten1.BackColor = SystemColors.Control
                lblCStart.BackColor = SystemColors.Control
                lblCStop.BackColor = Color.Yellow
            End If
        End If
    End Sub
End Class
