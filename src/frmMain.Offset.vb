' Applies a water-level offset to the selected CSV dataset: it reads the file header, asks for an
' offset in mH2O, and on confirmation adds it to every sample. It then refreshes the chart's
' title, data and Y-axis range, and writes the offset back into the CSV's second line. Offset
' samples go into both the C_SUII_OFS array and the bound DataTable column, so the chart shows
' them after DataBind. The header check done before the prompt decides whether the rewrite appends
' the offset field or replaces it.
Imports System.Data.OleDb
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Data.SqlClient
Imports System.Text.Encoding

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Sub btnCofs_Click(sender As Object, e As EventArgs) Handles btnCofs.Click
        ' The file path is built from the data folder and the list item's text, so the selected
        ' entry must match a CSV file name without its extension.
        Dim fnaC As String = Me.C_PATH + "\" & Me.lstC.SelectedItem & ".csv"
        Dim tmp As String

        '読込データはすべて保持
        Dim datas As New ArrayList

        ' Code page 932 is Shift_JIS, the same encoding the rewrite below uses, so Japanese header
        ' text keeps its bytes.
        Dim fp As FileIO.TextFieldParser = _
        New Microsoft.VisualBasic.FileIO.TextFieldParser _
        (fnaC, System.Text.Encoding.GetEncoding(932))
        fp.TextFieldType = _
        Microsoft.VisualBasic.FileIO.FieldType.Delimited
        fp.Delimiters = New String() {","}
        fp.HasFieldsEnclosedInQuotes = True
        fp.TrimWhiteSpace = True

        'ひととおり読込んでみる
        Dim i As Long
        Try
            ' Only the first twelve records are kept; just the first two are inspected below.
            For i = 1 To 12
                Dim fields As String()
                fields = fp.ReadFields()
                datas.Add(fields)
            Next
        Finally
            'ファイルを閉じる
            fp.Close()
        End Try


        Dim hasOffsetLabel As Boolean
        hasOffsetLabel = False
        ' Index 11 is the twelfth column; an IndexOutOfRangeException on a shorter first row means
        ' the offset label is not there yet.
        Try
            tmp = Trim(datas(0)(11))
            hasOffsetLabel = True
        Catch ex As System.IndexOutOfRangeException
            hasOffsetLabel = False
        End Try

        Dim hasOffsetValue As Boolean
        hasOffsetValue = False
        ' The same test runs on the second row; when the field exists its text becomes the prompt
        ' default, otherwise tmp becomes "0".
        Try
            tmp = Trim(datas(1)(11))
            hasOffsetValue = True
        Catch ex As System.IndexOutOfRangeException
            tmp = 0
            hasOffsetValue = False
        End Try

        Dim dtstr As String
        Dim dlsng As Single
        ' InputBox returns an empty string on Cancel, which fails TryParse and reaches the silent
        ' branch at the end.
        dtstr = InputBox("オフセットしたい水位(mH2O)を入力してください。" + vbCrLf + "入力範囲-100.000～100.000 mH2O", "現在のオフセット値= " + C_WATER_OFS + " mH2O", tmp)
        If Single.TryParse(dtstr, dlsng) Then
            If dlsng < -100.0 Or dlsng > 100.0 Then
                MessageBox.Show("入力範囲 -100.000～100.000 mH2Oで再度設定してください")
            Else
                ' Button2 is the default, so pressing Enter answers No and changes nothing.
                Dim ret As DialogResult = MessageBox.Show("水位を" + dtstr + "mH2Oオフセットしますか？", _
                                 "確認", _
                                 MessageBoxButtons.YesNo, _
                                 MessageBoxIcon.Exclamation, _
                                 MessageBoxDefaultButton.Button2)
                If ret = System.Windows.Forms.DialogResult.Yes Then
                    ' The raw typed text is stored, so the CSV gets exactly what was entered while
                    ' the title reformats it to three decimals.
                    C_WATER_OFS = dtstr
                    Dim c_su_max, c_su_min, c_su_max2, c_su_min2 As Single
                    Dim c_o_max, c_o_min, c_o_max2, c_o_min2 As Single
                    c_su_max = -10000.0
                    c_su_min = 10000.0
                    c_o_max = 1000.0
                    c_o_min = -250.0

                    c_su_max2 = -10000.0
                    c_su_min2 = 10000.0
                    c_o_max2 = 1000.0
                    c_o_min2 = -250.0
                    ' The offset is added to the original C_SUII values rather than the previous
                    ' offset result, so applying 0.5 twice still gives +0.5, not +1.0.
                    For i = 0 To CLng(C_CT) - 1
                        C_SUII_OFS(i) = C_SUII(i) + dlsng
                        'DTには既に読込んでいるので
                        C_DT.Rows(i)("補正後水位(mH2O)") = C_SUII(i) + dlsng
                        If C_DT.Rows(i)("補正後水位(mH2O)") > c_su_max Then
                            c_su_max = C_DT.Rows(i)("補正後水位(mH2O)")
                        End If
                        If C_DT.Rows(i)("補正後水位(mH2O)") < c_su_min Then
                            c_su_min = C_DT.Rows(i)("補正後水位(mH2O)")
                        End If

                        ' C_X_MIN_NOW and C_X_MAX_NOW are 1-based positions of the visible window,
                        ' hence the -1 against the 0-based row; this pair tracks extremes inside
                        ' that window only.
                        If i >= C_X_MIN_NOW - 1 And i <= C_X_MAX_NOW - 1 Then
                            If C_DT.Rows(i)("補正後水位(mH2O)") > c_su_max2 Then
                                c_su_max2 = C_DT.Rows(i)("補正後水位(mH2O)")
                            End If
                            If C_DT.Rows(i)("補正後水位(mH2O)") < c_su_min2 Then
                                c_su_min2 = C_DT.Rows(i)("補正後水位(mH2O)")
                            End If
                        End If

                    Next i
                    ' i is reused for the visible sample count; for example, a window of 11 to 20
                    ' gives 10.
                    i = C_X_MAX_NOW - C_X_MIN_NOW + 1
                    Me.C_G_TITLE_L = _
                         "－補正データ－　" + "ｿﾌﾄｳｪｱ水位ｵﾌｾｯﾄ=" + _
                         Format(CSng(C_WATER_OFS), "0.000") + "mH2O" + vbCrLf + vbCrLf + _
                         "■水位計　製番=" + C_SER + "┃水位レンジ=" + C_RANGE + "┃地点1=" + C_TITEN1 + _
                         "┃全測定期間=" + C_STA_G + "～" + C_STO_G + vbCrLf + _
                         "　　　　圧力=" + C_PRESS_LO + "～" + C_PRESS_HI + "┃測定インターバル=" + C_INTERVAL + _
                         "┃停止の種類=" + C_TEISHI + vbCrLf + vbCrLf + _
                         "■大気圧計　製番=" + C_SER_2 + "┃水位レンジ=" + C_RANGE_2 + "┃地点1=" + C_TITEN1_2 + _
                         "┃全測定期間=" + C_STA_G_2 + "～" + C_AIR_LAST_SMPL_TIME + vbCrLf + _
                         "　　　　圧力=" + C_PRESS_LO_2 + "～" + C_PRESS_HI_2 + "┃測定インターバル=" + C_INTERVAL_2 + _
                        "┃停止の種類=" + C_TEISHI_2
                    Me.C_G_TITLE_L = Me.C_G_TITLE_L + vbCrLf + vbCrLf + _
                        "■補正後水位　表示データ数=" + i.ToString + "┃表示測定期間=" + C_STA_V + "～" + C_STO_V

                    ' The chart title is replaced only when C_MAX_FG is set, though C_G_TITLE_L is
                    ' updated either way.
                    If Me.C_MAX_FG = True Then
                        Me.chtC.Titles.Clear()
                        Me.chtC.Titles.Add(Me.C_G_TITLE_L)
                    End If
                    'グラフデータのバインド
                    Me.chtC.DataBind()

                    ' Each limit gets a margin of a tenth of the span; for example, max 5.0 and
                    ' min 3.0 give limits of 5.2 and 2.8.
                    Me.C_K_MAX = (c_su_max - c_su_min) / 10 + c_su_max
                    Me.C_K_MIN = c_su_min - (c_su_max - c_su_min) / 10
                    ' With flat data the span is zero and both limits match at three decimals, so
                    ' they are widened by 0.1; all samples at 2.5 give 2.6 and 2.4.
                    If Format(Me.C_K_MAX, "0.000") = Format(Me.C_K_MIN, "0.000") Then
                        Me.C_K_MAX = Me.C_K_MAX + 0.1
                        Me.C_K_MIN = Me.C_K_MIN - 0.1
                    End If

                    ' The C_O limits are not recomputed here; they are only widened if they
                    ' already coincide.
                    If Format(Me.C_O_MAX, "0.000") = Format(Me.C_O_MIN, "0.000") Then
                        Me.C_O_MAX = Me.C_O_MAX + 0.1
                        Me.C_O_MIN = Me.C_O_MIN - 0.1
                    End If

                    Me.C_K_MAX_V = (c_su_max2 - c_su_min2) / 10 + c_su_max2
                    Me.C_K_MIN_V = c_su_min2 - (c_su_max2 - c_su_min2) / 10
                    If Format(Me.C_K_MAX_V, "0.000") = Format(Me.C_K_MIN_V, "0.000") Then
                        Me.C_K_MAX_V = Me.C_K_MAX_V + 0.1
                        Me.C_K_MIN_V = Me.C_K_MIN_V - 0.1
                    End If

                    If Format(Me.C_O_MAX_V, "0.000") = Format(Me.C_O_MIN_V, "0.000") Then
                        Me.C_O_MAX_V = Me.C_O_MAX_V + 0.1
                        Me.C_O_MIN_V = Me.C_O_MIN_V - 0.1
                    End If
                    ' C_XJIKU_FLAG chooses the whole-record range or the visible-window range,
                    ' rounded to three decimals through Format.
                    If C_XJIKU_FLAG = True Then
                        chtC.ChartAreas(0).AxisY.Maximum = Format(Me.C_K_MAX, "0.000")
                        chtC.ChartAreas(0).AxisY.Minimum = Format(Me.C_K_MIN, "0.000")
                    Else
                        chtC.ChartAreas(0).AxisY.Maximum = Format(Me.C_K_MAX_V, "0.000")
                        chtC.ChartAreas(0).AxisY.Minimum = Format(Me.C_K_MIN_V, "0.000")
                    End If


                    'Reader
                    Dim sr As New System.IO.StreamReader(fnaC, System.Text.Encoding.GetEncoding("shift_jis"))
                    'Writer
                    Dim fnaOut As String = Path.GetTempFileName()
                    ' Output goes to a temporary file that is copied over the source later,
                    ' because the source is still open for reading.
                    Dim sw As New System.IO.StreamWriter(fnaOut, False, System.Text.Encoding.GetEncoding("shift_jis"))

                    Dim fg As Boolean = True
                    i = 1
                    Do While sr.Peek() > -1
                        '1行読み込む
                        Dim line As String = sr.ReadLine()
                        ' The ",," adds an empty column before the label, so a ten-field first row
                        ' ends up with the label at index 11, where the check above looks.
                        If i = 1 And hasOffsetLabel = False Then
                            line = line + ",,RALVONIA-GRH-01 水位オフセット(mH2O)"
                        End If
                        If (i = 2) Then
                            If (hasOffsetValue = False) Then
                                line = line + ",," + C_WATER_OFS
                            Else
                                ' When the value already exists, only the text after the last
                                ' comma is replaced, which keeps every earlier field.
                                line = line.Substring(0, line.LastIndexOf(","c)) + "," + C_WATER_OFS
                            End If
                        End If
                        '書き込む
                        sw.WriteLine(line)
                        i = i + 1
                    Loop

                    sr.Close()
                    sw.Close()

                    ' The copy only happens after both streams are closed, and it overwrites the
                    ' original before the temporary file is removed.
                    File.Copy(fnaOut, fnaC, True)
                    File.Delete(fnaOut)

                End If
            End If
        Else
            ' Empty input (including Cancel) is ignored; the inner TryParse repeats the failed
            ' test, so any non-empty non-numeric text shows the message.
            If dtstr = "" Then
            Else
                If Not Single.TryParse(dtstr, dlsng) Then
                    MessageBox.Show("数値を入力してください")
                End If
            End If
        End If

    End Sub

End Class
