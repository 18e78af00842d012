' Loads one logger CSV file into one of three charts on the main form, chosen by the chart's Name:
' chtW for water pressure, chtA for atmospheric pressure and chtC for the corrected water level
' computed from both. The whole file is read into memory first. Header values from fixed records
' are then copied into form fields with the matching W_, A_ or C_ prefix. From record 15 onward it
' builds a three-column table of time label, main value and temperature, tracking the minimum and
' maximum of both value columns. It then builds title strings, resets the chart, adds one series
' per value column with temperature on the secondary Y axis, sets padded axis ranges and binds the
' table last.
Imports System.Exception
Imports System.Drawing
Imports System.Drawing.Color
Imports System.Windows.Forms
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' fn is the CSV path, and cht should be one of the three named charts, because every later
    ''' step branches on its Name. Header values come from records 0 to 12, so the file needs at
    ''' least 13 records, each with two or more fields. Data records start at index 15, so records
    ''' 13 and 14 are never read.
    ''' </summary>
    Private Sub subChartDataOpen(ByVal fn As String, ByVal cht As System.Windows.Forms.DataVisualization.Charting.Chart)

        ' Each element is the String array of one CSV record, so ar_line(r)(c) is field c of
        ' record r, both counted from 0.
        Dim ar_line As New ArrayList            '読み込んだデータを１行１行入れる配列
        Dim arr() As String

        Dim d_wk1 As Single                        'フォーマット変換用

        Dim str_wek2 As String                     'ワーク用

        '補正用
        Dim str_title_s_STA_YMD As String          '標題用データ開始日付変数
        Dim str_title_s_STO_YMD As String          '標題用データ終了日付変数
        Dim str_STA_YMD As String                  'データ開始日付変数
        Dim str_STO_YMD As String                  'データ終了日付変数

        Dim s_word_title As String
        Dim s_word_kpa_onsui_title As String    '異なるレコード定義
        Dim s_word_ondo_title As String         '異なるレコード定義

        '==========================================================================================================
        'データの読み込み
        '==========================================================================================================
        Dim Log_Data As New Microsoft.VisualBasic.FileIO.TextFieldParser(fn, System.Text.Encoding.GetEncoding(932))               'CSVファイルの読み込み

        Log_Data.TextFieldType = FileIO.FieldType.Delimited
        Log_Data.Delimiters = New String() {","}
        ' 項目がダブルクォートで囲まれているか
        Log_Data.HasFieldsEnclosedInQuotes = True
        ' 項目の前後のスペースを削除する
        Log_Data.TrimWhiteSpace = True

        '１レコードずつ、読み込んでいく
        Try
            While Log_Data.EndOfData = False

                arr = Log_Data.ReadFields()                     '１レコード分を配列へ
                ar_line.Add(arr)                                '配列を配列へ １行を１項目へ
            End While
        Finally
            'CSVファイルをクローズする
            Log_Data.Close()
        End Try

        ' Fresh DataSet and DataTable objects are created on every load, so reloading the same
        ' chart starts from an empty table instead of appending to the old rows. The current X
        ' range fields are reset to run from 1 to the record count in the header.
        If cht.Name = "chtW" Then

            W_DS = New DataSet()
            W_DT = New DataTable
            W_KATABAN = Trim(ar_line(0)(1))     '品番
            W_SER = Trim(ar_line(1)(1))         '製番
            W_RANGE = Trim(ar_line(8)(1))       '測定レンジ
            W_TITEN1 = Trim(ar_line(2)(1))      '地点名　－･－･－･－･－･－･－･－･－･－･－･－･－･－･－･－･－
            W_TITEN2 = Trim(ar_line(3)(1))      '地点名　#2
            W_STA = Trim(ar_line(9)(1))         '測定開始日時
            W_STO = Trim(ar_line(10)(1))        '測定終了日時
            W_PRESS_LO = Trim(ar_line(6)(1))    '圧力下限
            W_PRESS_HI = Trim(ar_line(7)(1))    '圧力上限
            W_CT = Trim(ar_line(11)(1))         'データ数
            W_X_MIN_NOW = 1                     'X軸最小値
            W_X_MAX_NOW = W_CT                  'X軸最大値

            W_TEISHI = Trim(ar_line(12)(1))     '測定停止の種類
            W_INTERVAL = Trim(ar_line(5)(1))    '測定インターバル

        ElseIf cht.Name = "chtA" Then

            A_DS = New DataSet()
            A_DT = New DataTable
            A_KATABAN = Trim(ar_line(0)(1))     '品番
            A_SER = Trim(ar_line(1)(1))         '製番
            A_RANGE = Trim(ar_line(8)(1))       '測定レンジ
            A_TITEN1 = Trim(ar_line(2)(1))      '地点名　－･－･－･－･－･－･－･－･－･－･－･－･－･－･－･－･－
            A_TITEN2 = Trim(ar_line(3)(1))      '地点名　#2
            A_STA = Trim(ar_line(9)(1))         '測定開始日時
            A_STO = Trim(ar_line(10)(1))        '測定終了日時
            A_PRESS_LO = Trim(ar_line(6)(1))    '圧力下限
            A_PRESS_HI = Trim(ar_line(7)(1))    '圧力上限
            A_CT = Trim(ar_line(11)(1))         'データ数
            A_X_MIN_NOW = 1                     'X軸最小値
            A_X_MAX_NOW = A_CT                  'X軸最大値

            A_TEISHI = Trim(ar_line(12)(1))     '測定停止の種類
            A_INTERVAL = Trim(ar_line(5)(1))    '測定インターバル

        ElseIf cht.Name = "chtC" Then

            ' For the corrected chart the file carries two loggers side by side. Column 1 of the
            ' header records describes the water-level logger and column 9 the barometric logger,
            ' both read from the same record numbers.
            C_DS = New DataSet()
            C_DT = New DataTable

            '補正データ（水位計）
            C_KATABAN = Trim(ar_line(0)(1))     '品番
            C_SER = Trim(ar_line(1)(1))         '製番
            C_RANGE = Trim(ar_line(8)(1))       '測定レンジ
            C_TITEN1 = Trim(ar_line(2)(1))      '地点名　－･－･－･－･－･－･－･－･－･－･－･－･－･－･－･－･－
            C_TITEN2 = Trim(ar_line(3)(1))      '地点名　#2
            C_STA = Trim(ar_line(9)(1))         '測定開始日時
            C_STO = Trim(ar_line(10)(1))        '測定終了日時
            C_PRESS_LO = Trim(ar_line(6)(1))    '圧力下限
            C_PRESS_HI = Trim(ar_line(7)(1))    '圧力上限
            C_CT = Trim(ar_line(11)(1))         'データ数
            C_X_MIN_NOW = 1                     'X軸最小値
            C_X_MAX_NOW = C_CT                  'X軸最大値

            C_TEISHI = Trim(ar_line(12)(1))     '測定停止の種類
            C_INTERVAL = Trim(ar_line(5)(1))    '測定インターバル

            '補正用データ（大気圧計）
            C_KATABAN_2 = Trim(ar_line(0)(9))    '品番
            C_SER_2 = Trim(ar_line(1)(9))       '製番
            C_RANGE_2 = Trim(ar_line(8)(9))      '測定レンジ
            C_TITEN1_2 = Trim(ar_line(2)(9))    '地点名　－･－･－･－･－･－･－･－･－･－･－･－･－･－･－･－･－
            C_STA_2 = Trim(ar_line(9)(9))       '測定開始日時
            C_STO_2 = Trim(ar_line(10)(9))      '測定終了日時
            C_PRESS_LO_2 = Trim(ar_line(6)(9))  '圧力下限
            C_PRESS_HI_2 = Trim(ar_line(7)(9))  '圧力上限
            C_CT_2 = Trim(ar_line(11)(9))       'データ数
            C_TEISHI_2 = Trim(ar_line(12)(9))   '測定停止の種類

            C_INTERVAL_2 = Trim(ar_line(5)(9))  '測定インターバル
            ' Record 1 may or may not have a twelfth field holding a level offset. A short record
            ' raises IndexOutOfRangeException, and non-numeric text fails TryParse. Both cases
            ' clear the flag and set the offset to "0", so the later CSng(C_WATER_OFS) calls get a
            ' number. d_wk1 only receives the parse result.
            Try
                C_WATER_OFS = Trim(ar_line(1)(11))   '水位補正値
                If Single.TryParse(C_WATER_OFS, d_wk1) Then
                    C_WATER_OFS_FG = True
                Else
                    C_WATER_OFS_FG = False
                    C_WATER_OFS = "0"
                End If
            Catch ex As System.IndexOutOfRangeException
                C_WATER_OFS_FG = False
                C_WATER_OFS = "0"
            End Try
       
        End If

        ' These start values are replaced by the first reading only when it lies inside them. The
        ' pressure maximum stays at -10000 if every reading is lower, and the minimum stays at 10000
        ' if every reading is higher.
        Dim d_kpa_max As Single = -10000           '水圧最大値用
        Dim d_kpa_min As Single = 10000            '水圧最小値用

        ' Temperature uses the same scheme: the maximum stays -250 if every reading is lower, and
        ' the minimum stays 1000 if every reading is higher.
        Dim d_ondo_min As Single = 1000            '水温（台車）最小値用
        Dim d_ondo_max As Single = -250            '水温（台車）最大値用

        ' The first column's name becomes the X value member, and the other two names become the
        ' series names, so they also appear as the legend text.
        s_word_title = "日時"

        ' The progress bar's Maximum is the record count, but the loop sets Value only up to count
        ' minus one, so the bar ends one step short of full before it is hidden. CLng throws if
        ' the count field is not numeric.
        If cht.Name = "chtW" Then
            s_word_kpa_onsui_title = "水圧(kPa　abs)"
            s_word_ondo_title = "水温(℃)"

            pgbW.BringToFront()
            pgbW.Visible = True
            pgbW.Minimum = 0
            pgbW.Maximum = CLng(W_CT)

            ' All three columns are typed String, so the Single readings are stored in the rows as
            ' text.
            W_DT.Columns.Add(s_word_title, Type.GetType("System.String"))
            W_DT.Columns.Add(s_word_kpa_onsui_title, Type.GetType("System.String"))
            W_DT.Columns.Add(s_word_ondo_title, Type.GetType("System.String"))
            W_DS.Tables.Add(W_DT)
        ElseIf cht.Name = "chtA" Then
            s_word_kpa_onsui_title = "大気圧(kPa　abs)"
            s_word_ondo_title = "気温(℃)"

            pgbA.BringToFront()
            pgbA.Visible = True
            pgbA.Minimum = 0
            pgbA.Maximum = CLng(A_CT)

            A_DT.Columns.Add(s_word_title, Type.GetType("System.String"))
            A_DT.Columns.Add(s_word_kpa_onsui_title, Type.GetType("System.String"))
            A_DT.Columns.Add(s_word_ondo_title, Type.GetType("System.String"))
            A_DS.Tables.Add(A_DT)
        ElseIf cht.Name = "chtC" Then
            s_word_kpa_onsui_title = "補正後水位(mH2O)"
            s_word_ondo_title = "水温(℃)"

            pgbC.BringToFront()
            pgbC.Visible = True
            pgbC.Minimum = 0
            pgbC.Maximum = CLng(C_CT)

            C_DT.Columns.Add(s_word_title, Type.GetType("System.String"))
            C_DT.Columns.Add(s_word_kpa_onsui_title, Type.GetType("System.String"))
            C_DT.Columns.Add(s_word_ondo_title, Type.GetType("System.String"))
            C_DS.Tables.Add(C_DT)
        End If

 
        ' Record 15 + i is data point i: field 1 is the date, field 2 the time, field 3 the
        ' temperature and field 4 the pressure. Date and time are joined with a space. The row
        ' label puts month/day and hour:minute on two lines by joining them with vbCrLf. The file
        ' must hold at least 15 + count records, and the arrays indexed here must accept indexes
        ' up to count minus one.
        If cht.Name = "chtW" Then
            For i As Long = 0 To CLng(W_CT) - 1
                W_NITIJI(i) = ar_line(15 + i)(1) & " " & ar_line(15 + i)(2)
                W_KPA(i) = CSng(ar_line(15 + i)(4))
                W_ONDO(i) = CSng(ar_line(15 + i)(3))

                W_DTROW = W_DS.Tables(0).NewRow
                W_DTROW(0) = W_NITIJI(i).ToString("MM/dd") + vbCrLf + W_NITIJI(i).ToString("HH:mm")
                W_DTROW(1) = W_KPA(i)
                W_DTROW(2) = W_ONDO(i)
                W_DS.Tables(0).Rows.Add(W_DTROW)

                ' These running extremes feed the padded Y axis ranges computed after the series
                ' are set up.
                If W_KPA(i) > d_kpa_max Then
                    d_kpa_max = W_KPA(i)
                End If
                If W_KPA(i) < d_kpa_min Then
                    d_kpa_min = W_KPA(i)
                End If

                If W_ONDO(i) > d_ondo_max Then
                    d_ondo_max = W_ONDO(i)
                End If
                If W_ONDO(i) < d_ondo_min Then
                    d_ondo_min = W_ONDO(i)
                End If

                pgbW.Value = i
            Next
            ' The explicit DataBind at the end of the method fills the series once their members
            ' have been assigned.
            cht.DataSource = W_DS
        ElseIf cht.Name = "chtA" Then
            For i As Long = 0 To CLng(A_CT) - 1
                A_NITIJI(i) = ar_line(15 + i)(1) & " " & ar_line(15 + i)(2)
                A_KPA(i) = CSng(ar_line(15 + i)(4))
                A_ONDO(i) = CSng(ar_line(15 + i)(3))

                A_DTROW = A_DS.Tables(0).NewRow
                A_DTROW(0) = A_NITIJI(i).ToString("MM/dd") + vbCrLf + A_NITIJI(i).ToString("HH:mm")
                A_DTROW(1) = A_KPA(i)
                A_DTROW(2) = A_ONDO(i)
                A_DS.Tables(0).Rows.Add(A_DTROW)

                If A_KPA(i) > d_kpa_max Then
                    d_kpa_max = A_KPA(i)
                End If
                If A_KPA(i) < d_kpa_min Then
                    d_kpa_min = A_KPA(i)
                End If

                If A_ONDO(i) > d_ondo_max Then
                    d_ondo_max = A_ONDO(i)
                End If
                If A_ONDO(i) < d_ondo_min Then
                    d_ondo_min = A_ONDO(i)
                End If

                pgbA.Value = i
            Next
            cht.DataSource = A_DS
        ElseIf cht.Name = "chtC" Then
            ' Here field 4 is the water logger's pressure and field 5 the barometric pressure.
            ' Their difference in kPa is scaled by 0.10197 into the mH2O unit named in the column
            ' title, and then the header offset is added. For example, 110.0 and 100.0 give 10.0 ×
            ' 0.10197 = 1.0197, and an offset of 0.5 makes 1.5197. The table and the extremes use
            ' the offset value, while C_SUII keeps the value without the offset.
            For i As Long = 0 To CLng(C_CT) - 1
                C_NITIJI_W(i) = ar_line(15 + i)(1) & " " & ar_line(15 + i)(2)
                C_KPA_W(i) = CSng(ar_line(15 + i)(4))
                C_KPA_A(i) = CSng(ar_line(15 + i)(5))
                C_SUII(i) = (CSng(ar_line(15 + i)(4)) - CSng(ar_line(15 + i)(5))) * 0.10197
                C_SUII_OFS(i) = C_SUII(i) + CSng(C_WATER_OFS)
                C_ONDO(i) = CSng(ar_line(15 + i)(3))

                C_DTROW = C_DS.Tables(0).NewRow
                C_DTROW(0) = C_NITIJI_W(i).ToString("MM/dd") + vbCrLf + C_NITIJI_W(i).ToString("HH:mm")
                C_DTROW(1) = C_SUII_OFS(i)
                C_DTROW(2) = C_ONDO(i)
                C_DS.Tables(0).Rows.Add(C_DTROW)

                If C_SUII_OFS(i) > d_kpa_max Then
                    d_kpa_max = C_SUII_OFS(i)
                End If
                If C_SUII_OFS(i) < d_kpa_min Then
                    d_kpa_min = C_SUII_OFS(i)
                End If

                If C_ONDO(i) > d_ondo_max Then
                    d_ondo_max = C_ONDO(i)
                End If
                If C_ONDO(i) < d_ondo_min Then
                    d_ondo_min = C_ONDO(i)
                End If

                pgbC.Value = i
            Next
            cht.DataSource = C_DS
        End If


        ' The displayed period comes from the first and last loaded timestamps, not from the
        ' header's start and end fields, so it matches the rows actually plotted. Slashes and
        ' colons are replaced by their full-width forms for the title text.
        If cht.Name = "chtW" Then
            str_STA_YMD = W_NITIJI(0).ToString("yyyy/MM/dd") + " " + W_NITIJI(0).ToString("HH:mm")
            ' Index CLng(W_CT) - 1 is the last loaded point, so this step needs a count of at
            ' least 1.
            str_STO_YMD = W_NITIJI(CLng(W_CT) - 1).ToString("yyyy/MM/dd") + " " + W_NITIJI(CLng(W_CT) - 1).ToString("HH:mm")

            str_STA_YMD = str_STA_YMD.Replace("/", "／")
            str_STA_YMD = str_STA_YMD.Replace(":", "：")
            str_STO_YMD = str_STO_YMD.Replace("/", "／")
            str_STO_YMD = str_STO_YMD.Replace(":", "：")
            W_STA_V = str_STA_YMD   '測定開始年月
            W_STO_V = str_STO_YMD   '測定終了年月

            ' Only the short title is put on the chart in this method; the long title, with the
            ' period and header limits, is only stored in the field.
            W_G_TITLE_S = "－水圧データ－　■水位計　製番=" + W_SER + "┃水位レンジ=" + W_RANGE + "┃地点1=" + W_TITEN1
            W_G_TITLE_L = "－水圧データ－" + vbCrLf + vbCrLf + "■水位計　製番=" + W_SER + "┃水位レンジ=" + W_RANGE + "┃地点1=" + W_TITEN1 + vbCrLf
            W_G_TITLE_L = W_G_TITLE_L + "全測定期間=" + str_STA_YMD + "～" + str_STO_YMD + vbCrLf
            W_G_TITLE_L = W_G_TITLE_L + "圧力=" + W_PRESS_LO + "～" + W_PRESS_HI + "┃表示データー数=" + W_CT + "┃測定インターバル=" + W_INTERVAL + "┃停止の種類=" + W_TEISHI

        ElseIf cht.Name = "chtA" Then
            str_STA_YMD = A_NITIJI(0).ToString("yyyy/MM/dd") + " " + A_NITIJI(0).ToString("HH:mm")
            str_STO_YMD = A_NITIJI(CLng(A_CT) - 1).ToString("yyyy/MM/dd") + " " + A_NITIJI(CLng(A_CT) - 1).ToString("HH:mm")

            str_STA_YMD = str_STA_YMD.Replace("/", "／")
            str_STA_YMD = str_STA_YMD.Replace(":", "：")
            str_STO_YMD = str_STO_YMD.Replace("/", "／")
            str_STO_YMD = str_STO_YMD.Replace(":", "：")
            A_STA_V = str_STA_YMD   '測定開始年月
            A_STO_V = str_STO_YMD   '測定終了年月

            A_G_TITLE_S = "－大気圧データ－　■大気圧計　製番=" + A_SER + "┃水位レンジ=" + A_RANGE + "┃地点1=" + A_TITEN1
            A_G_TITLE_L = "－大気圧データ－" + vbCrLf + vbCrLf + "■大気圧計　製番=" + A_SER + "┃水位レンジ=" + A_RANGE + "┃地点1=" + A_TITEN1 + vbCrLf
            A_G_TITLE_L = A_G_TITLE_L + "全測定期間=" + str_STA_YMD + "～" + str_STO_YMD + vbCrLf
            A_G_TITLE_L = A_G_TITLE_L + "圧力=" + A_PRESS_LO + "～" + A_PRESS_HI + "┃表示データー数=" + A_CT + "┃測定インターバル=" + A_INTERVAL + "┃停止の種類=" + A_TEISHI

        ElseIf cht.Name = "chtC" Then
            ' C_STA_G and C_STA_V receive the same text, and so do C_STO_G and C_STO_V.
            str_STA_YMD = C_NITIJI_W(0).ToString("yyyy/MM/dd") + " " + C_NITIJI_W(0).ToString("HH:mm")
            str_STO_YMD = C_NITIJI_W(CLng(C_CT) - 1).ToString("yyyy/MM/dd") + " " + C_NITIJI_W(CLng(C_CT) - 1).ToString("HH:mm")

            str_STA_YMD = str_STA_YMD.Replace("/", "／")
            str_STA_YMD = str_STA_YMD.Replace(":", "：")
            str_STO_YMD = str_STO_YMD.Replace("/", "／")
            str_STO_YMD = str_STO_YMD.Replace(":", "：")
            C_STA_G = str_STA_YMD   '補正後水位の測定開始年月
            C_STO_G = str_STO_YMD   '補正後水位の測定終了年月
            C_STA_V = str_STA_YMD   '補正後水位の測定開始年月
            C_STO_V = str_STO_YMD   '補正後水位の測定終了年月

            ' The barometric logger's period comes from its own header start and stop fields.
            ' Date.Parse throws if either text is not a date the current culture recognises.
            str_title_s_STA_YMD = Date.Parse(C_STA_2).ToString("yyyy/MM/dd") + " " + Date.Parse(C_STA_2).ToString("HH:mm")
            str_title_s_STO_YMD = Date.Parse(C_STO_2).ToString("yyyy/MM/dd") + " " + Date.Parse(C_STO_2).ToString("HH:mm")
            str_title_s_STA_YMD = str_title_s_STA_YMD.Replace("/", "／")
            str_title_s_STA_YMD = str_title_s_STA_YMD.Replace(":", "：")
            str_title_s_STO_YMD = str_title_s_STO_YMD.Replace("/", "／")
            str_title_s_STO_YMD = str_title_s_STO_YMD.Replace(":", "：")
            C_STA_G_2 = str_title_s_STA_YMD   '大気圧の測定開始年月
            C_STO_G_2 = str_title_s_STO_YMD   '大気圧の測定終了年月

            '補正後の空気圧最終サンプリング時刻
            Dim int_time_span As Long '1レコード時間測定インターバル

            Dim dt1 As DateTime 'データをループさせながら代入するカウンタ開始時刻
            Dim saishu_jikan As DateTime '較正後の空気圧最終サンプリング時刻  dt1の直前のサンプリング時刻が入る  
            Dim rec_interval As TimeSpan 'レコード間隔 
            Dim hoseigo_end_jkn As DateTime  '補正後の水位データ終了時刻

            ' The interval text must contain "sec", "min" or "hour": "30sec" gives 30 seconds,
            ' "10min" 600 seconds and "2hour" 7200 seconds.
            If C_INTERVAL_2.IndexOf("sec") <> -1 Then
                int_time_span = Replace(C_INTERVAL_2, "sec", "")
            ElseIf C_INTERVAL_2.IndexOf("min") <> -1 Then
                int_time_span = CLng(Replace(C_INTERVAL_2, "min", "")) * 60
            ElseIf C_INTERVAL_2.IndexOf("hour") <> -1 Then
                int_time_span = CLng(Replace(C_INTERVAL_2, "hour", "")) * 3600
            End If
            ' The TimeSpan arguments are days, hours, minutes and seconds, so int_time_span is
            ' read as seconds.
            rec_interval = New TimeSpan(0, 0, 0, int_time_span)
            dt1 = Date.Parse(C_STA_2)
            hoseigo_end_jkn = Date.Parse(C_STO_2)
            ' Steps from the barometric start in whole intervals and keeps the last time that does
            ' not pass the stop time. With a start of 10:00, a stop of 10:25 and a 10min interval
            ' it visits 10:00, 10:10 and 10:20. Then 10:30 exceeds the stop, and the loop exits
            ' with saishu_jikan at 10:20. If the start is already after the stop, saishu_jikan
            ' keeps the default DateTime value.
            Do
                If dt1 > hoseigo_end_jkn Then
                    Exit Do
                End If
                saishu_jikan = dt1
                dt1 += rec_interval
            Loop
            ' This last sampling time, not the header stop time, closes the barometric period
            ' shown in the long title.
            C_AIR_LAST_SMPL_TIME = saishu_jikan.ToString("yyyy/MM/dd") + " " + saishu_jikan.ToString("HH:mm")
            C_AIR_LAST_SMPL_TIME = C_AIR_LAST_SMPL_TIME.Replace("/", "／")
            C_AIR_LAST_SMPL_TIME = C_AIR_LAST_SMPL_TIME.Replace(":", "：")
            '＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝

            C_G_TITLE_S = "－補正データ－　■水位計　製番=" + C_SER + "┃水位レンジ=" + C_RANGE + "┃地点1=" + C_TITEN1 + vbCrLf
            ' The short title spans two lines: the vbCrLf above ends the water logger's part, and
            ' this line adds the barometric logger's part.
            C_G_TITLE_S = C_G_TITLE_S + "　　　　　　　　　　　　■大気圧計　製番=" + C_SER_2 + "┃水位レンジ=" + C_RANGE_2 + "┃地点1=" + C_TITEN1_2

            ' The long title opens with the level offset formatted to three decimals. It goes on
            ' to both loggers' periods, limits, intervals and stop types, and ends with the
            ' corrected series' count and period.
            C_G_TITLE_L = "－補正データ－　ｿﾌﾄｳｪｱ水位ｵﾌｾｯﾄ=" + Format(CSng(C_WATER_OFS), "0.000") + "mH2O" + vbCrLf + vbCrLf

            C_G_TITLE_L = C_G_TITLE_L + "■水位計　製番=" + C_SER + "┃水位レンジ=" + C_RANGE + "┃地点1=" + C_TITEN1
            C_G_TITLE_L = C_G_TITLE_L + "┃全測定期間=" + C_STA_G + "～" + C_STO_G + vbCrLf
            C_G_TITLE_L = C_G_TITLE_L + "　　　　圧力=" + C_PRESS_LO + "～" + C_PRESS_HI + "┃測定インターバル=" + C_INTERVAL + "┃停止の種類=" + C_TEISHI + vbCrLf + vbCrLf

            C_G_TITLE_L = C_G_TITLE_L + "■大気圧計　製番=" + C_SER_2 + "┃水位レンジ=" + C_RANGE_2 + "┃地点1=" + C_TITEN1_2

            C_G_TITLE_L = C_G_TITLE_L + "┃全測定期間=" + C_STA_G_2 + "～" + C_AIR_LAST_SMPL_TIME + vbCrLf
            C_G_TITLE_L = C_G_TITLE_L + "　　　　圧力=" + C_PRESS_LO_2 + "～" + C_PRESS_HI_2 + "┃測定インターバル=" + C_INTERVAL_2 + "┃停止の種類=" + C_TEISHI_2 + vbCrLf
            C_G_TITLE_L = C_G_TITLE_L + vbCrLf
            C_G_TITLE_L = C_G_TITLE_L + "■補正後水位　表示データ数=" + C_CT + "┃表示測定期間=" + C_STA_G + "～" + C_STO_G
        End If

        ' Titles, legends and series are cleared on every load, so reloading the same chart does
        ' not stack duplicates. A single legend named Legend1 is added back, and the border takes
        ' the background colour.
        With cht
            .Titles.Clear()
            .BackGradientStyle = DataVisualization.Charting.GradientStyle.None    ' グラデーションなし
            .BackColor = Color.White    ' 色

            .BorderColor = .BackColor   ' ボーダーの色。Chart.BackColorと同じにする
            .BorderSkin.SkinStyle = DataVisualization.Charting.BorderSkinStyle.None  ' ボーダーなし

            .Legends.Clear()
            .Legends.Add("Legend1")    ' 凡例追加

            .Series.Clear()
        End With

        ' One series is added per value column, skipping column 0. Series(0) is therefore the
        ' pressure or level column and Series(1) the temperature, and the colouring and
        ' secondary-axis steps below rely on that order. GRAPH_LP selects FastLine when True and
        ' FastPoint otherwise. The X grid settings are repeated on each pass with the same values.
        If cht.Name = "chtW" Then
            For i As Integer = 1 To W_DS.Tables(0).Columns.Count - 1
                str_wek2 = W_DS.Tables(0).Columns(i).ColumnName
                cht.Series.Add(str_wek2)
                If GRAPH_LP = True Then
                    cht.Series(str_wek2).ChartType = DataVisualization.Charting.SeriesChartType.FastLine
                Else
                    cht.Series(str_wek2).ChartType = DataVisualization.Charting.SeriesChartType.FastPoint
                End If
                cht.Series(str_wek2).XValueMember = W_DS.Tables(0).Columns(0).ColumnName
                cht.ChartAreas(0).AxisX.MajorGrid.Enabled = False
                cht.ChartAreas(0).AxisX.MinorGrid.Enabled = False
                cht.Series(str_wek2).YValueMembers = str_wek2
            Next

        ElseIf cht.Name = "chtA" Then
            For i As Integer = 1 To A_DS.Tables(0).Columns.Count - 1
                str_wek2 = A_DS.Tables(0).Columns(i).ColumnName
                cht.Series.Add(str_wek2)
                If GRAPH_LP = True Then
                    cht.Series(str_wek2).ChartType = DataVisualization.Charting.SeriesChartType.FastLine
                Else
                    cht.Series(str_wek2).ChartType = DataVisualization.Charting.SeriesChartType.FastPoint
                End If
                cht.Series(str_wek2).XValueMember = A_DS.Tables(0).Columns(0).ColumnName
                cht.ChartAreas(0).AxisX.MajorGrid.Enabled = False
                cht.ChartAreas(0).AxisX.MinorGrid.Enabled = False
                cht.Series(str_wek2).YValueMembers = str_wek2
            Next
        ElseIf cht.Name = "chtC" Then
            For i As Integer = 1 To C_DS.Tables(0).Columns.Count - 1
                str_wek2 = C_DS.Tables(0).Columns(i).ColumnName
                cht.Series.Add(str_wek2)
                If GRAPH_LP = True Then
                    cht.Series(str_wek2).ChartType = DataVisualization.Charting.SeriesChartType.FastLine
                Else
                    cht.Series(str_wek2).ChartType = DataVisualization.Charting.SeriesChartType.FastPoint
                End If
                cht.Series(str_wek2).XValueMember = C_DS.Tables(0).Columns(0).ColumnName
                cht.ChartAreas(0).AxisX.MajorGrid.Enabled = False
                cht.ChartAreas(0).AxisX.MinorGrid.Enabled = False
                cht.Series(str_wek2).YValueMembers = str_wek2
            Next
        End If

        ' Series(0) and the primary Y axis share a colour that differs per chart, while the
        ' temperature series and the secondary axis are red on all three charts.
        If cht.Name = "chtW" Then

            pgbW.Visible = False
            With cht
                .Series(0).Color = Blue                                                                 '線の色指定
                .ChartAreas(0).AxisY.LineColor = Blue                                                   '軸の色指定

                .Series(1).Color = Red                                                                 '線の色指定
                .ChartAreas(0).AxisY2.LineColor = Red                                                   '軸の色指定

                .Titles.Add(W_G_TITLE_S)
                ' The count is compared as trimmed text, so only exactly "1" takes this branch. A
                ' single point gets the range 0 to 2 so it does not sit on the axis edge;
                ' otherwise the axis runs from 1 to the count, one unit per point.
                If W_CT = "1" Then
                    .ChartAreas(0).AxisX.Minimum = 0
                    .ChartAreas(0).AxisX.Maximum = CLng(W_CT) + 1
                Else
                    .ChartAreas(0).AxisX.Minimum = 1
                    .ChartAreas(0).AxisX.Maximum = CLng(W_CT)
                End If

            End With

        ElseIf cht.Name = "chtA" Then

            pgbA.Visible = False
            With cht
                .Series(0).Color = Aqua                                                                 '線の色指定
                .ChartAreas(0).AxisY.LineColor = Aqua                                                   '軸の色指定

                .Series(1).Color = Red                                                                 '線の色指定
                .ChartAreas(0).AxisY2.LineColor = Red                                                   '軸の色指定

                .Titles.Add(A_G_TITLE_S)
                If A_CT = "1" Then
                    .ChartAreas(0).AxisX.Minimum = 0
                    .ChartAreas(0).AxisX.Maximum = CLng(A_CT) + 1
                Else
                    .ChartAreas(0).AxisX.Minimum = 1
                    .ChartAreas(0).AxisX.Maximum = CLng(A_CT)
                End If
            End With

        ElseIf cht.Name = "chtC" Then

            pgbC.Visible = False
            With cht
                .Series(0).Color = Green                                                                 '線の色指定
                .ChartAreas(0).AxisY.LineColor = Green                                                   '軸の色指定

                .Series(1).Color = Red                                                                 '線の色指定
                .ChartAreas(0).AxisY2.LineColor = Red                                                   '軸の色指定

                .Titles.Add(C_G_TITLE_S)
                If C_CT = "1" Then
                    .ChartAreas(0).AxisX.Minimum = 0
                    .ChartAreas(0).AxisX.Maximum = CLng(C_CT) + 1
                Else
                    .ChartAreas(0).AxisX.Minimum = 1
                    .ChartAreas(0).AxisX.Maximum = CLng(C_CT)
                End If
            End With

        End If

        ' Each table has two value columns, so Series(1) exists on all three charts. Moving it to
        ' the secondary axis places temperature on AxisY2, and both Y axes show three decimals.
        cht.Series(1).YAxisType = DataVisualization.Charting.AxisType.Secondary
        cht.ChartAreas(0).AxisY.LabelStyle.Format = "0.000"
        cht.ChartAreas(0).AxisY2.LabelStyle.Format = "0.000"

        ' Each Y range is padded by a tenth of the data span on both sides. With a maximum of 105
        ' and a minimum of 100 the span is 5, giving 105.5 and 99.5. When the padded bounds print
        ' the same to three decimals, as with a flat series, they are pushed 0.1 apart in each
        ' direction so the axis keeps a usable range.
        If cht.Name = "chtW" Then
            W_K_MAX = (d_kpa_max - d_kpa_min) / 10 + d_kpa_max
            W_K_MIN = d_kpa_min - (d_kpa_max - d_kpa_min) / 10

            W_O_MAX = (d_ondo_max - d_ondo_min) / 10 + d_ondo_max
            W_O_MIN = d_ondo_min - (d_ondo_max - d_ondo_min) / 10

            If Format(W_K_MAX, "0.000") = Format(W_K_MIN, "0.000") Then
                W_K_MAX = W_K_MAX + 0.1
                W_K_MIN = W_K_MIN - 0.1
            End If
            If Format(W_O_MAX, "0.000") = Format(W_O_MIN, "0.000") Then
                W_O_MAX = W_O_MAX + 0.1
                W_O_MIN = W_O_MIN - 0.1
            End If

            With cht
                ' The limits are assigned from the three-decimal text, so the axis bounds are the
                ' rounded values rather than the raw Single results.
                .ChartAreas(0).AxisY.Maximum = Format(W_K_MAX, "0.000")       'Y軸の最大値を設定
                .ChartAreas(0).AxisY.Minimum = Format(W_K_MIN, "0.000")       'Y軸の最小値を設定
                .ChartAreas(0).AxisY2.Maximum = Format(W_O_MAX, "0.000")       '第2Y軸の最大値を設定
                .ChartAreas(0).AxisY2.Minimum = Format(W_O_MIN, "0.000")       '第2Y軸の最小値を設定
            End With

        ElseIf cht.Name = "chtA" Then

            A_K_MAX = (d_kpa_max - d_kpa_min) / 10 + d_kpa_max
            A_K_MIN = d_kpa_min - (d_kpa_max - d_kpa_min) / 10

            A_O_MAX = (d_ondo_max - d_ondo_min) / 10 + d_ondo_max
            A_O_MIN = d_ondo_min - (d_ondo_max - d_ondo_min) / 10

            If Format(A_K_MAX, "0.000") = Format(A_K_MIN, "0.000") Then
                A_K_MAX = A_K_MAX + 0.1
                A_K_MIN = A_K_MIN - 0.1
            End If
            If Format(A_O_MAX, "0.000") = Format(A_O_MIN, "0.000") Then
                A_O_MAX = A_O_MAX + 0.1
                A_O_MIN = A_O_MIN - 0.1
            End If

            With cht
                .ChartAreas(0).AxisY.Maximum = Format(A_K_MAX, "0.000")       'Y軸の最大値を設定
                .ChartAreas(0).AxisY.Minimum = Format(A_K_MIN, "0.000")       'Y軸の最小値を設定
                .ChartAreas(0).AxisY2.Maximum = Format(A_O_MAX, "0.000")       '第2Y軸の最大値を設定
                .ChartAreas(0).AxisY2.Minimum = Format(A_O_MIN, "0.000")       '第2Y軸の最小値を設定
            End With
        ElseIf cht.Name = "chtC" Then

            C_K_MAX = (d_kpa_max - d_kpa_min) / 10 + d_kpa_max
            C_K_MIN = d_kpa_min - (d_kpa_max - d_kpa_min) / 10

            C_O_MAX = (d_ondo_max - d_ondo_min) / 10 + d_ondo_max
            C_O_MIN = d_ondo_min - (d_ondo_max - d_ondo_min) / 10

            If Format(C_K_MAX, "0.000") = Format(C_K_MIN, "0.000") Then
                C_K_MAX = C_K_MAX + 0.1
                C_K_MIN = C_K_MIN - 0.1
            End If
            If Format(C_O_MAX, "0.000") = Format(C_O_MIN, "0.000") Then
                C_O_MAX = C_O_MAX + 0.1
                C_O_MIN = C_O_MIN - 0.1
            End If

            With cht
                .ChartAreas(0).AxisY.Maximum = Format(C_K_MAX, "0.000")       'Y軸の最大値を設定
                .ChartAreas(0).AxisY.Minimum = Format(C_K_MIN, "0.000")       'Y軸の最小値を設定
                .ChartAreas(0).AxisY2.Maximum = Format(C_O_MAX, "0.000")       '第2Y軸の最大値を設定
                .ChartAreas(0).AxisY2.Minimum = Format(C_O_MIN, "0.000")       '第2Y軸の最小値を設定
            End With
            ' Only the corrected chart sets this flag.
            C_XJIKU_FLAG = True
        End If

        ' Binding comes last so the table, the series' X and Y members and the axis limits are all
        ' in place when the points are created.
        cht.DataBind()

    End Sub

End Class
