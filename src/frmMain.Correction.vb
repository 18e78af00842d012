' Builds an atmospheric-pressure-corrected water-level CSV from a water-pressure logger's data
' held in form-level fields and a reference atmospheric-pressure CSV chosen in lstA. It parses the
' reference file, timestamps each water sample from its start time and interval, and picks one
' atmospheric reading per sample: the latest, the oldest or the nearest in time. It then writes a
' header block and one row per sample, whose last column is a spreadsheet formula. W_*, A_*,
' W_KPA, W_ONDO, C_PATH and A_PATH must be filled before btnC_Click calls it; pgbC shows progress
' and lstC receives new file names.
Imports System.IO
Imports System.Windows.Forms.VisualStyles
Imports System.Text
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic.FileIO.FileSystem


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns "CANCEL" if overwrite is declined, CStr(False) when the sample count is zero (after
    ''' writing only the header) and "OK" otherwise.
    ''' </summary>
    Function fncArrayToCsv() As String
        'ＣＳＶ出力
        Dim W_CT_SUB As Integer
        W_CT_SUB = CInt(W_CT)
        pgbC.Value = 0
        ' The maximum equals the sample count, and each sample loop below adds exactly one, so the
        ' bar ends full.
        pgbC.Maximum = CLng(W_CT)
        pgbC.Minimum = 0
        Dim C_SER As String = W_SER + "(水圧)" + "-" + A_SER + "(大気圧)"
        Dim C_RANGE As String = W_RANGE
        Dim C_TITEN1 As String = W_TITEN1
        Dim C_STA As DateTime = W_STA
        Dim C_STO As DateTime = W_STO
        Dim C_STA_STR = C_STA.ToString("yyyy/MM/dd") & " " & C_STA.ToString("HH:mm")
        Dim C_STO_STR = C_STO.ToString("yyyy/MM/dd") & " " & C_STO.ToString("HH:mm")

        ' These characters are invalid in Windows file names, so the site name is passed through
        ' fncKinsoku2Byte with a full-width counterpart for each before it becomes part of the
        ' file name; W_TITEN1 itself is written to the file unchanged.
        Dim spChars As Char() = "\/:*?""<>|".ToCharArray()
        If C_TITEN1.Trim().IndexOfAny(spChars) >= 0 Then
            C_TITEN1 = fncKinsoku2Byte(C_TITEN1, "\", "￥")
            C_TITEN1 = fncKinsoku2Byte(C_TITEN1, "/", "／")
            C_TITEN1 = fncKinsoku2Byte(C_TITEN1, ":", "：")
            C_TITEN1 = fncKinsoku2Byte(C_TITEN1, "*", "＊")
            C_TITEN1 = fncKinsoku2Byte(C_TITEN1, "?", "？")
            C_TITEN1 = fncKinsoku2Byte(C_TITEN1, ControlChars.Quote, Chr(&H8167))
            C_TITEN1 = fncKinsoku2Byte(C_TITEN1, "<", "＜")
            C_TITEN1 = fncKinsoku2Byte(C_TITEN1, ">", "＞")
            C_TITEN1 = fncKinsoku2Byte(C_TITEN1, "|", "｜")
        End If

        ' The date separators are swapped for full-width forms for the same file-name reason.
        C_STA_STR = C_STA_STR.Replace("/", "／")
        C_STA_STR = C_STA_STR.Replace(":", "：")
        C_STO_STR = C_STO_STR.Replace("/", "／")
        C_STO_STR = C_STO_STR.Replace(":", "：")

        ' The name is serials┃range┃site┃start～stop, and lstC later lists it without the
        ' extension.
        Dim W_FILE As String = C_SER + "┃"
        W_FILE = W_FILE + C_RANGE + "┃"
        W_FILE = W_FILE + C_TITEN1 + "┃"
        W_FILE = W_FILE + C_STA_STR + "～"
        W_FILE = W_FILE + C_STO_STR
        Dim C_PATH_SUB As String = C_PATH + "\" & W_FILE & ".csv"

        '既に存在する場合は上書き確認
        Dim C_SAVE As Boolean = False
        ' The dialog defaults to No; answering Yes sets C_SAVE so the existing name is not added
        ' to lstC a second time.
        If File.Exists(C_PATH_SUB) Then
            Dim CRES As DialogResult = MessageBox.Show("同じデータが存在します。上書きしますか？", "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)
            If CRES = DialogResult.No Then
                Return "CANCEL"
            ElseIf CRES = DialogResult.Yes Then
                C_SAVE = True
            End If
        End If
        '表示用データ配列
        'empdata(行,列)
        Dim empdata As New ArrayList()

        ' The reference file is read as code page 932, one string array per row; rows 5, 9 and 11
        ' hold the interval, start time and record count, and readings begin at row 15.
        Dim A_PATH_SUB As String = A_PATH + "\" & lstA.SelectedItem & ".csv"
        Dim MyReader As Microsoft.VisualBasic.FileIO.TextFieldParser
        Dim A_LINEDATA() As String
        MyReader = New Microsoft.VisualBasic.FileIO.TextFieldParser(A_PATH_SUB, System.Text.Encoding.GetEncoding(932))
        MyReader.TextFieldType = FileIO.FieldType.Delimited             'デリミタ形式としてフィールド読み込み
        MyReader.Delimiters = New String() {","}                        'デリミタ（カンマ）の指定
        MyReader.HasFieldsEnclosedInQuotes = True                       'フィールドの区切りにダブルクォーテーションを使用するよう設定
        MyReader.TrimWhiteSpace = True                                  'フィールドのスペースを削除するよう設定
        Try
            While MyReader.EndOfData = False                                'すべて読み込むまでループ
                A_LINEDATA = MyReader.ReadFields()                          '読み込み
                empdata.Add(A_LINEDATA)                                     'データをArrayListクラスに追加
            End While
        Finally
            ' Closing in Finally releases the reference file even when a field fails to parse.
            MyReader.Close()
        End Try

        Dim W_DATE_SUB As Date = W_STA
        Dim W_CT_SUB2 As String = W_CT
        Dim A_CT_SUB As Integer

        '測定インターバル変換
        Dim W_INTERVAL_SUB As Double
        Dim W_INTERVAL_SUB2 As String
        ' Converts the interval to seconds, so "30sec" gives 30, "10min" 600 and "1hour" 3600.
        If W_INTERVAL.IndexOf("sec") <> -1 Then
            W_INTERVAL_SUB = Replace(W_INTERVAL, "sec", "")
            W_INTERVAL_SUB2 = W_INTERVAL_SUB.ToString
        ElseIf W_INTERVAL.IndexOf("min") <> -1 Then
            W_INTERVAL_SUB = Replace(W_INTERVAL, "min", "") * 60
            W_INTERVAL_SUB2 = W_INTERVAL_SUB.ToString
        ElseIf W_INTERVAL.IndexOf("hour") <> -1 Then
            W_INTERVAL_SUB = Replace(W_INTERVAL, "hour", "") * 3600
            W_INTERVAL_SUB2 = W_INTERVAL_SUB.ToString
        End If

        '開始日時＋測定インターバル×測定データ数
        Dim W_DATESTO As DateTime = W_DATE_SUB.AddSeconds(W_INTERVAL_SUB2 * (W_CT_SUB2 - 1))

        Dim A_DATESTA As Date = empdata(9)(1)
        Dim A_DATESTO As Date
        ' The reference's last time steps its own record count from its start.
        A_CT_SUB = Trim(empdata(11)(1))
        ' The unit suffix chooses the Add method; for example "10min" with 6 records ends 50
        ' minutes after the start.
        If empdata(5)(1).indexof("sec") <> -1 Then
            A_DATESTO = A_DATESTA.AddSeconds(Replace(empdata(5)(1), "sec", "") * (A_CT_SUB - 1))
        ElseIf empdata(5)(1).indexof("min") <> -1 Then
            A_DATESTO = A_DATESTA.AddMinutes(Replace(empdata(5)(1), "min", "") * (A_CT_SUB - 1))
        ElseIf empdata(5)(1).indexof("hour") <> -1 Then
            A_DATESTO = A_DATESTA.AddHours(Replace(empdata(5)(1), "hour", "") * (A_CT_SUB - 1))
        End If

        '測定レコード数分の配列を定義
        Dim A_TEIAI_SUB(A_CT_SUB - 1) As String
        Dim A_SOKUTEI_SUB(A_CT_SUB - 1) As Date
        ' W_DATE holds one timestamp per water sample, and wSA holds its pressure as a string.
        Dim W_DATE(CInt(W_CT_SUB2) - 1) As DateTime
        Dim wSA(0 To CInt(W_CT_SUB2) - 1) As String

        'wDATE配列定義
        '測定開始日時を配列に格納（0）
        If W_CT_SUB > 0 Then W_DATE(0) = W_DATE_SUB
        ' Each time is the previous one plus the interval in seconds, so a "10min" logger starting
        ' at 12:00 gives 12:00, 12:10 and 12:20.
        For wi = 0 To CInt(W_CT_SUB2) - 1
            If wi > 0 Then
                '2番目以降、前回時間+測定ＩＮＴ
                W_DATE(wi) = W_DATE(wi - 1).AddSeconds(CInt(W_INTERVAL_SUB2))
            End If
            '全データを配列に格納
            wSA(wi) = W_KPA(wi)
        Next

        'CSV配列読み込み用変数定義
        '測定開始日時を読込み
        A_SOKUTEI_SUB(0) = A_DATESTA


        For i = 0 To A_CT_SUB - 1
            ' Column 1 (date) and column 2 (time) are joined and converted to a Date, and column 4
            ' is the pressure; index 0 overwrites the header start time set above.
            A_SOKUTEI_SUB(i) = empdata(15 + i)(1) & " " & empdata(15 + i)(2)
            A_TEIAI_SUB(i) = empdata(15 + i)(4)
        Next

        '水位計算用
        Dim wST(0 To CInt(W_CT_SUB2) - 1) As String
        Dim wSATO(0 To CInt(W_CT_SUB2) - 1) As String

        '測定データ開始日時がCSV読込み大気圧データの最終日時より後
        If W_DATE_SUB > A_DATESTA And W_DATE_SUB > A_DATESTO Then
            '全データがCSV最新大気圧データを適用
            For i2 As Integer = 0 To CInt(W_CT_SUB2) - 1
                '水位計算,温度×セキ高の係数0.10197
                wST(i2) = wSA(i2) - A_TEIAI_SUB(A_CT_SUB - 1)
                ' When the water data starts after the whole reference span, every sample takes
                ' the last reference reading.
                wSATO(i2) = A_TEIAI_SUB(A_CT_SUB - 1)
                pgbC.Value = pgbC.Value + 1
            Next
            '測定データ停止日時がCSV読込み大気圧データの開始日時より前
        ElseIf W_DATESTO < A_DATESTA And W_DATESTO < A_DATESTO Then
            '全データがCSV最古大気圧データを適用
            For i2 As Integer = 0 To CInt(W_CT_SUB2) - 1
                '水位計算,温度×セキ高の係数0.10197
                wST(i2) = wSA(i2) - A_TEIAI_SUB(0)
                ' When the water data ends before the reference span, every sample takes the first
                ' reference reading.
                wSATO(i2) = A_TEIAI_SUB(0)
                pgbC.Value = pgbC.Value + 1
            Next
        Else
            Dim SAme As TimeSpan
            Dim wsamae As Double
            Dim ITa As Integer
            For i2 As Integer = 0 To CInt(W_CT_SUB2) - 1
                '開始日時～停止日時の間にCSV読込み時の大気圧日時が含まれている
                If A_CT_SUB = 1 Then
                    ' With a single reference reading there is nothing to compare, so it is used
                    ' directly.
                    wSATO(i2) = A_TEIAI_SUB(0)
                Else
                    ' The scan assumes ascending reference times and keeps the previous absolute
                    ' gap in minutes in wsamae; once the gap grows, the previous reading is the
                    ' nearest one. For example, readings at 12:00, 12:30 and 13:00 with a sample
                    ' at 12:40 give gaps of 40, 10 and 20, so the 12:30 reading is chosen.
                    SAme = W_DATE(i2) - A_SOKUTEI_SUB(0)
                    For ITa = 0 To A_CT_SUB - 1
                        SAme = W_DATE(i2) - A_SOKUTEI_SUB(ITa)
                        '大気圧日時と完全一致した場合
                        If W_DATE(i2) = A_SOKUTEI_SUB(ITa) Then
                            '完全一致した場合
                            '対応インターバル大気圧を設定
                            wSATO(i2) = A_TEIAI_SUB(ITa)
                            Exit For
                        ElseIf ITa > 0 Then
                            If System.Math.Abs(SAme.TotalMinutes) > wsamae Then
                                '直前の時間より時差が大きくなった場合
                                '直前のインターバル大気圧を適用
                                wSATO(i2) = A_TEIAI_SUB(ITa - 1)
                                Exit For
                            End If
                        End If
                        ' At ITa = 0 no comparison is made, so wsamae is reset for each sample
                        ' before it is used.
                        wsamae = System.Math.Abs(SAme.TotalMinutes)
                        '最新大気圧を適用
                        If ITa = A_CT_SUB - 1 Then
                            ' If the gap never grows, the last reading is used.
                            wSATO(i2) = A_TEIAI_SUB(A_CT_SUB - 1)
                        End If
                    Next
                End If
                ' Progress advances once per sample, whichever branch chose the value.
                pgbC.Value = pgbC.Value + 1
            Next
        End If

        'ファイル作成
        FileOpen(1, C_PATH_SUB, OpenMode.Output)
        ' Logger fields go in columns A–B; reference labels and values go in columns I–J.
        PrintLine(1, "型番," + W_KATABAN + ",,,,,,基準大気圧センサ情報,型番," + A_KATABAN) '１行目
        PrintLine(1, "製番," + W_SER + ",,,,,,,製番," + A_SER)                 '２行目
        PrintLine(1, "地点1," + W_TITEN1 + ",,,,,,,地点1," + A_TITEN1)               '３行目
        PrintLine(1, "地点2," + W_TITEN2 + ",,,,,,,地点2," + A_TITEN2)          '４行目
        PrintLine(1, "大気圧補正,基準大気圧,,,,,,,大気圧補正,標準大気圧 101.325kPa")  '５行目
        PrintLine(1, "測定インターバル," + W_INTERVAL + ",,,,,,,測定インターバル," + A_INTERVAL) '６行目
        PrintLine(1, "圧力下限," + W_PRESS_LO + ",,,,,,,圧力下限," + A_PRESS_LO) '７行目
        PrintLine(1, "圧力上限," + W_PRESS_HI + ",,,,,,,圧力上限," + A_PRESS_HI) '８行目
        PrintLine(1, "水圧スケール," + W_RANGE + ",,,,,,,水圧スケール," + A_RANGE) '９行目
        PrintLine(1, "測定開始日時," + W_STA + ",,,,,,,測定開始日時," + A_STA) '１０行目
        PrintLine(1, "測定停止日時," + W_STO + ",,,,,,,測定停止日時," + A_STO) '１１行目
        PrintLine(1, "測定データ数," + W_CT + ",,,,,,,測定データ数," + A_CT) '１２行目
        PrintLine(1, "停止の種類," + W_TEISHI + ",,,,,,,停止の種類," + A_TEISHI) '１３行目
        PrintLine(1, ",")  '１４行目
        ' This header is the 15th line, so sample i lands on spreadsheet row i + 16, which the
        ' formula below relies on.
        PrintLine(1, "番号. ,日付,時間,温度[℃],測定圧力[kPa(abs)],基準大気圧[kPa(abs)],補正後水位[mH2O]")  '１５行目


        ' With no samples, the file keeps only the header and its name is not added to lstC.
        If W_CT_SUB = 0 Then
            FileClose()
            Return CStr(False)
        End If
        ' Row times are recomputed from W_STA with the same interval step used for W_DATE.
        Dim WDATE As DateTime = Date.Parse(W_STA)
        Dim WDATE_RUN As String
        Dim WTIME_RUN As String

        Dim CSV_STR As String

        For i As Integer = 0 To W_CT_SUB - 1
            ' The date and time parts are not zero-padded, so 9:05:00 is written as 9:5:0.
            WDATE_RUN = WDATE.Year & "/" & WDATE.Month & "/" & WDATE.Day
            WTIME_RUN = WDATE.Hour & ":" & WDATE.Minute & ":" & WDATE.Second
            ' Str gives positive numbers a leading space, which Trim removes. The formula
            ' multiplies measured minus reference kPa by 0.10197 to get mH2O; for example, E16 =
            ' 110 and F16 = 100 give 1.0197.
            CSV_STR = Trim(Str(i + 1)) & "," & WDATE_RUN & "," & WTIME_RUN & "," & W_ONDO(i) & "," & W_KPA(i) & "," & wSATO(i) & ",=(E" & i + 16 & "-F" & i + 16 & ")*0.10197"
            PrintLine(1, CSV_STR)
            WDATE = WDATE.AddSeconds(CInt(W_INTERVAL_SUB2))
        Next
        If C_SAVE = False Then
            lstC.Items.Add(W_FILE)
        End If
        ' FileClose with no argument closes all files opened by FileOpen, including file number 1.
        FileClose()
        Return "OK"

    End Function

    Private Sub btnC_Click(sender As Object, e As EventArgs) Handles btnC.Click
        ' The result string is discarded, so cancel and zero-count outcomes produce no further
        ' message here.
        fncArrayToCsv()
    End Sub

End Class
