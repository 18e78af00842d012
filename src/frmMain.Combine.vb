' Merges several selected logger CSV files into one table with a row for every minute, and saves
' it as one CSV; the three click handlers differ only in which list, folder, selection array,
' radio buttons, file-name prefix and value column they use. Each handler first reads every
' selected file's header rows to get its start time, end time, data-row count and site name, and
' from these finds the earliest start and the latest end. After an optional size confirmation and
' a save dialog, it probes the target for write access and stores the chosen folder through
' IniWrite. A second pass re-reads each file and fills one column per file on the minute grid. The
' grid and columns are then written out. The button and its two radio buttons are disabled while a
' handler runs and are restored when the user cancels, when the write probe fails and when the
' handler finishes normally.
Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    '==================================================================================
    '1つの表にまとめて CSV保存　btnPutTogetherC_Click
    '==================================================================================
    Private Sub btnPutTogetherC_Click(sender As Object, e As EventArgs) Handles btnPutTogetherC.Click
        ' Parallel arrays with one slot per selected file, sized from CAL_SELECT_CT; slot i always
        ' belongs to the lstC entry at index CAL_SELECT_ARY(i), in both passes.
        Dim COLLECT_START(CAL_SELECT_CT - 1) As Date
        Dim COLLECT_END(CAL_SELECT_CT - 1) As Date
        Dim DT_END_MAX As Date
        Dim DT_START_MIN As Date
        Dim DT_WORK As Date
        ' VALUE_CT(i) is the data-row count read from the file's header, and it caps how many rows
        ' from row 15 onward the merge reads for that file.
        Dim VALUE_CT(CAL_SELECT_CT - 1) As Long
        Dim SITE_NAME(CAL_SELECT_CT - 1) As String 'サイト名
        Dim HEADER_NAME As String                  'ヘッダー部の文字列
        Dim sp As TimeSpan
        sp = Nothing
        ' Holds every parsed row of the current file as a String array; it is cleared before each
        ' file, so temporary.Item(n)(m) is field m of row n, both zero-based.
        Dim temporary As ArrayList
        temporary = New ArrayList
        Dim sfd As New SaveFileDialog
        Dim fs As FileStream
        Dim FILE_NAME As String
        Dim FolderName As String
        Dim DATA_STR As String
        Dim i As Long
        Dim j As Long
        Dim k As Long

        ' Locks the button and both radio buttons so the column choice cannot change mid-run; the
        ' same four settings are restored when the user cancels, when the write probe fails and at
        ' the end.
        btnPutTogetherC.Enabled = False
        btnPutTogetherC.Text = "保存中"
        rdbTogetherWC.Enabled = False
        rdbTogetherOC.Enabled = False

        '各CSVファイルの冒頭の日付と終端の日付を取得して格納
        For i = 0 To CAL_SELECT_CT - 1
            temporary.Clear()
            ' Each lstC entry is a file name without its extension, looked up under C_PATH.
            FILE_NAME = C_PATH & "\" & lstC.Items(CAL_SELECT_ARY(i)) & ".csv"
            ' Files are decoded as Shift-JIS (code page 932).
            Dim LFParser As New Microsoft.VisualBasic.FileIO.TextFieldParser(FILE_NAME, System.Text.Encoding.GetEncoding(932))
            'デリミタは「,」とする 
            LFParser.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited
            LFParser.Delimiters = New String() {","}
            '"で囲まれている箇所は，１つのフィールドとして扱う
            LFParser.HasFieldsEnclosedInQuotes = True
            '各フィールドの前後にあるスペースは削除する
            LFParser.TrimWhiteSpace = True
            '１行ずつフィールドを読み込む 
            Try
                ' Reads the whole file into temporary; the Finally closes the parser even when
                ' ReadFields throws on a malformed line.
                While LFParser.EndOfData = False
                    Dim LFields As String() = LFParser.ReadFields
                    temporary.Add(LFields)
                End While
            Finally
                LFParser.Close()
            End Try
            ' Header layout relied on: field 1 of row 1 is the site name, of row 9 the start time,
            ' of row 10 the end time, of row 11 the data-row count. A file with fewer rows, or
            ' text that CDate or CLng cannot convert, throws here and nothing in this method
            ' catches it.
            COLLECT_START(i) = CDate(Trim(temporary.Item(9)(1)))  '収集開始
            COLLECT_END(i) = CDate(Trim(temporary.Item(10)(1))) 'End Time of Collection is added on 20130407
            VALUE_CT(i) = CLng(Trim(temporary.Item(11)(1)))    'Frequency of Value is added on 20130407
            'サイト名のデータを含んでいるリストから取り出してi番目の要素に格納
            SITE_NAME(i) = Trim(temporary.Item(1)(1))          'サイト名項目の値
            ' Running minimum of starts and maximum of ends; file 0 seeds both so the default Date
            ' value never takes part. Example: 10:00–12:00 and 09:30–11:00 give 09:30–12:00.
            If (i > 0) Then
                If COLLECT_START(i) < DT_START_MIN Then
                    DT_START_MIN = COLLECT_START(i)
                End If
                If COLLECT_END(i) > DT_END_MAX Then
                    DT_END_MAX = COLLECT_END(i)
                End If
            Else
                DT_START_MIN = COLLECT_START(i)
                DT_END_MAX = COLLECT_END(i)
            End If
        Next

        '経過時間　＝　終了時刻　－　開始時刻
        sp = DT_END_MAX - DT_START_MIN

        ' sp.TotalMinutes is the output row count minus one; above 100000 the user must confirm,
        ' with No as the default button. Example: a 70-day span is 100800 minutes and prompts.
        If sp.TotalMinutes > 100000 Then 'データ数が100000を超える場合にメッセージを表示
            Dim dlr = MessageBox.Show("まとめた後のデータ行数が多くなる為（" & CLng(sp.TotalMinutes).ToString & " データ）、" & vbCrLf & _
                                            "保存に時間が掛かります。" & vbCrLf & _
                                            "保存を実行しますか？", "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)
            ' Declining restores the controls exactly as the normal end does and returns before
            ' any file is written.
            If dlr = Windows.Forms.DialogResult.No Then 'いいえが選択されたとき
                btnPutTogetherC.Enabled = True '1つの表にまとめてのボタンが押せる様になる
                btnPutTogetherC.Text = "複数のデータを" & vbCrLf & "1つの表にまとめて" & vbCrLf & "csv保存"
                rdbTogetherWC.Enabled = True  'ラジオボタンが選択出来る様にする
                rdbTogetherOC.Enabled = True  'ラジオボタンが選択出来る様にする
                Exit Sub
            End If
        End If

        '水位のラジオボタンがチェックされている時、水位データのファイル名にする
        If rdbTogetherWC.Checked = True Then
            FolderName = "補正後データ(水位)_ser_"
        Else
            FolderName = "補正後データ(温度)_ser_"
        End If

        'ファイル名にサイト名をつなげる
        For i = 0 To CAL_SELECT_CT - 1
            ' Site names from header row 1 are joined by commas, e.g. two sites A and B give
            ' prefix & "A,B" & ".csv".
            FolderName = FolderName & SITE_NAME(i)      'サイト名をフォルダ構成名に追加する
            If i < CAL_SELECT_CT - 1 Then
                FolderName = FolderName & ","
            End If
        Next
        sfd.Title = "CSVファイルを保存"
        ' Opens in the folder remembered from the last successful save.
        sfd.InitialDirectory = INI_DIRECTORY_SAVE
        sfd.Filter = "csv files (*.csv)|*.csv|All files (*.*)|*.*"
        sfd.FilterIndex = 1               'Csvの選択状態
        sfd.RestoreDirectory = True
        sfd.ShowHelp = False
        sfd.FileName = FolderName & ".csv"

        ' Cancelling the dialog falls through to the final restore lines without writing anything.
        If sfd.ShowDialog() = DialogResult.OK Then
            'Fileの存在チェックと書き込み権限のチェック
            Try
                ' Opened and closed at once only to test that the target can be written. OpenWrite
                ' creates the file if it does not exist. An open or read-only file is refused here.
                fs = File.OpenWrite(sfd.FileName)
            Catch ex As Exception When TypeOf ex Is System.IO.IOException OrElse TypeOf ex Is UnauthorizedAccessException
                ' The filter catches only IOException and UnauthorizedAccessException; any other
                ' exception from OpenWrite propagates.
                MessageBox.Show("ファイルが開かれているか、読取専用になっている為、保存できません。")
                btnPutTogetherC.Enabled = True '1つの表にまとめてのボタンが押せる様になる
                btnPutTogetherC.Text = "複数のデータを" & vbCrLf & "1つの表にまとめて" & vbCrLf & "csv保存"
                rdbTogetherWC.Enabled = True  'ラジオボタンが選択出来る様にする
                rdbTogetherOC.Enabled = True  'ラジオボタンが選択出来る様にする
                Exit Sub
            End Try
            ' The probe handle must be closed so FileOpen below can open the same path.
            fs.Close()

            ' Stores the chosen folder with a trailing backslash, in INI_DIRECTORY_SAVE and
            ' through IniWrite under section Setting, key IniDirectorySave.
            INI_DIRECTORY_SAVE = System.IO.Path.GetDirectoryName(sfd.FileName) & "\"
            IniWrite("Setting", "IniDirectorySave", INI_DIRECTORY_SAVE)

            ' The Double bound is converted to an integer; indices 0 to TotalMinutes cover start
            ' and end inclusive, so 10:00 to 10:03 gives bound 3 and four rows.
            Dim MEASURE_DATE_TIME(sp.TotalMinutes) As Date                        '最終的な日時データ
            Dim Temp_DataLines(sp.TotalMinutes) As String                         'CSVファイルに出力する為の仮想データライン
            DT_WORK = DT_START_MIN
            ' Consecutive minutes from the earliest start; this grid is the key every file's rows
            ' are matched against.
            For i = 0 To sp.TotalMinutes
                MEASURE_DATE_TIME(i) = DT_WORK : DT_WORK = DT_WORK.AddMinutes(1)
            Next

            HEADER_NAME = ""                                                      'ヘッダー初期化

            'ファイル分ループ
            For i = 0 To CAL_SELECT_CT - 1
                temporary.Clear()
                FILE_NAME = C_PATH & "\" & lstC.Items(CAL_SELECT_ARY(i)) & ".csv"
                ' Column labels come from the list entry text, not from the header site name, one
                ' label plus comma per file in the same order as the data columns.
                HEADER_NAME = HEADER_NAME & lstC.Items(CAL_SELECT_ARY(i)) & ","   'サイト名取得
                Dim LFParser As New Microsoft.VisualBasic.FileIO.TextFieldParser(FILE_NAME, System.Text.Encoding.GetEncoding(932))
                'デリミタは「,」とする 
                LFParser.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited
                LFParser.Delimiters = New String() {","}
                '"で囲まれている箇所は，１つのフィールドとして扱う
                LFParser.HasFieldsEnclosedInQuotes = True
                '各フィールドの前後にあるスペースは削除する
                LFParser.TrimWhiteSpace = True
                '１行ずつフィールドを読み込む 
                While LFParser.EndOfData = False
                    Dim LFields As String() = LFParser.ReadFields
                    temporary.Add(LFields)
                End While
                LFParser.Close()
                ' k is this file's next unused data row, reset per file; data row k sits at
                ' temporary row 15 + k.
                k = 0

                '全時刻分ループ
                For j = 0 To sp.TotalMinutes
                    ' Once VALUE_CT(i) rows are used, the remaining minutes get empty cells
                    ' without touching temporary, so rows past the stated count are never read.
                    If k < VALUE_CT(i) Then
                        DT_WORK = CDate(Trim(temporary.Item(15 + k)(1)) & " " & Trim(temporary.Item(15 + k)(2)))
                        If MEASURE_DATE_TIME(j) = DT_WORK Then '同時刻なら
                            If rdbTogetherWC.Checked = True Then
                                ' The two trimmed text fields are converted to numbers for the
                                ' subtraction, and the difference is scaled by 0.10197. Example:
                                ' fields 4 and 5 of 1100 and 1000 give 10.197.
                                DATA_STR = CStr((Trim(temporary.Item(15 + k)(4)) - Trim(temporary.Item(15 + k)(5))) * 0.10197)
                            Else
                                ' The temperature column is field 3, copied as text with no
                                ' conversion.
                                DATA_STR = Trim(temporary.Item(15 + k)(3))
                            End If
                            Temp_DataLines(j) = Temp_DataLines(j) & DATA_STR & ","
                            k = k + 1
                        Else
                            Temp_DataLines(j) = Temp_DataLines(j) & ","
                        End If
                    Else
                        Temp_DataLines(j) = Temp_DataLines(j) & ","
                    End If
                Next
            Next

            ' Output mode replaces whatever is at the path, including the empty file the probe may
            ' have created; FileClose with no argument closes every file opened through FileOpen.
            FileOpen(1, sfd.FileName, OpenMode.Output)
            ' The header has the same trailing comma as each data line, so the columns line up.
            PrintLine(1, "測定日時," & HEADER_NAME)
            For j = 0 To sp.TotalMinutes
                ' Each line is the grid minute in yyyy/MM/dd HH:mm:ss form followed by one cell
                ' per file.
                PrintLine(1, MEASURE_DATE_TIME(j).ToString("yyyy/MM/dd HH:mm:ss") & "," & Temp_DataLines(j))
            Next
            FileClose()
        End If
        ' Reached after a completed save or a cancelled save dialog.
        btnPutTogetherC.Enabled = True '1つの表にまとめてのボタンが押せる様になる
        btnPutTogetherC.Text = "複数のデータを" & vbCrLf & "1つの表にまとめて" & vbCrLf & "csv保存"
        rdbTogetherWC.Enabled = True  'ラジオボタンが選択出来る様にする
        rdbTogetherOC.Enabled = True  'ラジオボタンが選択出来る様にする
    End Sub


    '==================================================================================
    '1つの表にまとめて CSV保存　btnPutTogetherA_Click
    '==================================================================================
    Private Sub btnPutTogetherA_Click(sender As Object, e As EventArgs) Handles btnPutTogetherA.Click
        ' Same two-pass algorithm as btnPutTogetherC_Click, driven by AIR_SELECT_CT,
        ' AIR_SELECT_ARY, lstA and A_PATH, with rdbTogetherWA and rdbTogetherOA choosing the
        ' column.
        Dim COLLECT_START(AIR_SELECT_CT - 1) As Date
        Dim COLLECT_END(AIR_SELECT_CT - 1) As Date
        Dim DT_END_MAX As Date
        Dim DT_START_MIN As Date
        Dim DT_WORK As Date
        Dim VALUE_CT(AIR_SELECT_CT - 1) As Long
        Dim SITE_NAME(AIR_SELECT_CT - 1) As String 'サイト名
        Dim HEADER_NAME As String                  'ヘッダー部の文字列
        Dim sp As TimeSpan
        sp = Nothing
        Dim temporary As ArrayList
        temporary = New ArrayList
        Dim sfd As New SaveFileDialog
        Dim fs As FileStream
        Dim FILE_NAME As String
        Dim FolderName As String
        Dim DATA_STR As String
        Dim i As Long
        Dim j As Long
        Dim k As Long

        btnPutTogetherA.Enabled = False
        btnPutTogetherA.Text = "保存中"
        rdbTogetherWA.Enabled = False
        rdbTogetherOA.Enabled = False

        '各CSVファイルの冒頭の日付と終端の日付を取得して格納
        For i = 0 To AIR_SELECT_CT - 1
            temporary.Clear()
            FILE_NAME = A_PATH & "\" & lstA.Items(AIR_SELECT_ARY(i)) & ".csv"
            ' Same Shift-JIS reading of each selected file under A_PATH.
            Dim LFParser As New Microsoft.VisualBasic.FileIO.TextFieldParser(FILE_NAME, System.Text.Encoding.GetEncoding(932))
            'デリミタは「,」とする 
            LFParser.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited
            LFParser.Delimiters = New String() {","}
            '"で囲まれている箇所は，１つのフィールドとして扱う
            LFParser.HasFieldsEnclosedInQuotes = True
            '各フィールドの前後にあるスペースは削除する
            LFParser.TrimWhiteSpace = True
            '１行ずつフィールドを読み込む 
            Try
                While LFParser.EndOfData = False
                    Dim LFields As String() = LFParser.ReadFields
                    temporary.Add(LFields)
                End While
            Finally
                LFParser.Close()
            End Try
            ' Same header layout: rows 9, 10 and 11 give start, end and data-row count, row 1 the
            ' site name, all in field 1; a short or unparsable header throws uncaught.
            COLLECT_START(i) = CDate(Trim(temporary.Item(9)(1)))  '収集開始
            COLLECT_END(i) = CDate(Trim(temporary.Item(10)(1))) 'End Time of Collection is added on 20130407
            VALUE_CT(i) = CLng(Trim(temporary.Item(11)(1)))    'Frequency of Value is added on 20130407
            'サイト名のデータを含んでいるリストから取り出してi番目の要素に格納
            SITE_NAME(i) = Trim(temporary.Item(1)(1))          'サイト名項目の値
            ' Same earliest-start and latest-end tracking, seeded from file 0.
            If (i > 0) Then
                If COLLECT_START(i) < DT_START_MIN Then
                    DT_START_MIN = COLLECT_START(i)
                End If
                If COLLECT_END(i) > DT_END_MAX Then
                    DT_END_MAX = COLLECT_END(i)
                End If
            Else
                DT_START_MIN = COLLECT_START(i)
                DT_END_MAX = COLLECT_END(i)
            End If
        Next

        '経過時間　＝　終了時刻　－　開始時刻
        sp = DT_END_MAX - DT_START_MIN

        ' Same confirmation once the grid would exceed 100000 minutes.
        If sp.TotalMinutes > 100000 Then 'データ数が100000を超える場合にメッセージを表示
            Dim dlr = MessageBox.Show("まとめた後のデータ行数が多くなる為（" & CLng(sp.TotalMinutes).ToString & " データ）、" & vbCrLf & _
                                            "保存に時間が掛かります。" & vbCrLf & _
                                            "保存を実行しますか？", "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)
            If dlr = Windows.Forms.DialogResult.No Then 'いいえが選択されたとき
                btnPutTogetherA.Enabled = True '1つの表にまとめてのボタンが押せる様になる
                btnPutTogetherA.Text = "複数のデータを" & vbCrLf & "1つの表にまとめて" & vbCrLf & "csv保存"
                rdbTogetherWA.Enabled = True  'ラジオボタンが選択出来る様にする
                rdbTogetherOA.Enabled = True  'ラジオボタンが選択出来る様にする
                Exit Sub
            End If
        End If

        '大気圧のラジオボタンがチェックされている時、大気圧データのファイル名にする
        If rdbTogetherWA.Checked = True Then
            FolderName = "大気圧データ(大気圧)_ser_"
        Else
            FolderName = "大気圧データ(温度)_ser_"
        End If

        'ファイル名にサイト名をつなげる
        For i = 0 To AIR_SELECT_CT - 1
            FolderName = FolderName & SITE_NAME(i)           'サイト名をフォルダ構成名に追加する
            If i < AIR_SELECT_CT - 1 Then
                FolderName = FolderName & ","
            End If
        Next

        sfd.Title = "CSVファイルを保存"
        sfd.InitialDirectory = INI_DIRECTORY_SAVE
        sfd.Filter = "csv files (*.csv)|*.csv|All files (*.*)|*.*"
        sfd.FilterIndex = 1  'Csvの選択状態
        sfd.RestoreDirectory = True
        sfd.ShowHelp = False
        sfd.FileName = FolderName & ".csv"

        If sfd.ShowDialog() = DialogResult.OK Then
            'Fileの存在チェックと書き込み権限のチェック
            Try
                ' Same write probe; on failure the label text is restored before Enabled, which
                ' gives the same end state as the other paths.
                fs = File.OpenWrite(sfd.FileName)
            Catch ex As Exception When TypeOf ex Is System.IO.IOException OrElse TypeOf ex Is UnauthorizedAccessException
                MessageBox.Show("ファイルが開かれているか、読取専用になっている為、保存できません。")
                btnPutTogetherA.Text = "複数のデータを" & vbCrLf & "1つの表にまとめて" & vbCrLf & "csv保存"
                btnPutTogetherA.Enabled = True
                rdbTogetherWA.Enabled = True
                rdbTogetherOA.Enabled = True
                Exit Sub
            End Try
            fs.Close()

            ' The remembered save folder is the one variable shared by all three handlers, so a
            ' save from any list moves the start folder for the others.
            INI_DIRECTORY_SAVE = System.IO.Path.GetDirectoryName(sfd.FileName) & "\"
            IniWrite("Setting", "IniDirectorySave", INI_DIRECTORY_SAVE)

            ' Same inclusive minute grid from earliest start to latest end.
            Dim MEASURE_DATE_TIME(sp.TotalMinutes) As Date                        '最終的な日時データ
            Dim Temp_DataLines(sp.TotalMinutes) As String                         'CSVファイルに出力する為の仮想データライン
            DT_WORK = DT_START_MIN
            For i = 0 To sp.TotalMinutes
                MEASURE_DATE_TIME(i) = DT_WORK : DT_WORK = DT_WORK.AddMinutes(1)
            Next

            HEADER_NAME = ""                                                      'ヘッダー初期化
            'ファイル分ループ
            For i = 0 To AIR_SELECT_CT - 1
                temporary.Clear()
                FILE_NAME = A_PATH & "\" & lstA.Items(AIR_SELECT_ARY(i)) & ".csv"
                HEADER_NAME = HEADER_NAME & lstA.Items(AIR_SELECT_ARY(i)) & ","   'サイト名取得
                Dim LFParser As New Microsoft.VisualBasic.FileIO.TextFieldParser(FILE_NAME, System.Text.Encoding.GetEncoding(932))
                'デリミタは「,」とする 
                LFParser.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited
                LFParser.Delimiters = New String() {","}
                '"で囲まれている箇所は，１つのフィールドとして扱う
                LFParser.HasFieldsEnclosedInQuotes = True
                '各フィールドの前後にあるスペースは削除する
                LFParser.TrimWhiteSpace = True
                '１行ずつフィールドを読み込む 
                While LFParser.EndOfData = False
                    Dim LFields As String() = LFParser.ReadFields
                    temporary.Add(LFields)
                End While
                LFParser.Close()
                ' k restarts at 0 for each file, so every file's data rows are matched from the
                ' top of the grid.
                k = 0

                '全時刻分ループ
                For j = 0 To sp.TotalMinutes
                    ' Same ordered walk: a data row is placed only on an exact date-and-time
                    ' match, and every minute still gets one cell.
                    If k < VALUE_CT(i) Then
                        DT_WORK = CDate(Trim(temporary.Item(15 + k)(1)) & " " & Trim(temporary.Item(15 + k)(2)))
                        If MEASURE_DATE_TIME(j) = DT_WORK Then '同時刻なら
                            If rdbTogetherWA.Checked = True Then
                                ' Field 4 is copied as text, unlike the computed value in
                                ' btnPutTogetherC_Click.
                                DATA_STR = Trim(temporary.Item(15 + k)(4))
                            Else
                                ' The temperature choice takes field 3, the same as in the other
                                ' two handlers.
                                DATA_STR = Trim(temporary.Item(15 + k)(3))
                            End If
                            Temp_DataLines(j) = Temp_DataLines(j) & DATA_STR & ","
                            k = k + 1
                        Else
                            Temp_DataLines(j) = Temp_DataLines(j) & ","
                        End If
                    Else
                        Temp_DataLines(j) = Temp_DataLines(j) & ","
                    End If
                Next
            Next

            ' Same output step: header, then one line per grid minute, replacing the probed file.
            FileOpen(1, sfd.FileName, OpenMode.Output)
            PrintLine(1, "測定日時," & HEADER_NAME)
            For j = 0 To sp.TotalMinutes
                PrintLine(1, MEASURE_DATE_TIME(j).ToString("yyyy/MM/dd HH:mm:ss") & "," & Temp_DataLines(j))
            Next
            FileClose()
        End If
        ' Restores the controls after a completed save or a cancelled dialog.
        btnPutTogetherA.Enabled = True '1つの表にまとめてのボタンが押せる様になる
        btnPutTogetherA.Text = "複数のデータを" & vbCrLf & "1つの表にまとめて" & vbCrLf & "csv保存"
        rdbTogetherWA.Enabled = True 'ラジオボタンが選択出来る様にする
        rdbTogetherOA.Enabled = True 'ラジオボタンが選択出来る様にする
    End Sub

    '==================================================================================
    '1つの表にまとめて CSV保存　btnPutTogetherW_Click
    '==================================================================================
    Private Sub btnPutTogetherW_Click(sender As Object, e As EventArgs) Handles btnPutTogetherW.Click
        ' Same two-pass algorithm as btnPutTogetherC_Click, driven by WATER_SELECT_CT,
        ' WATER_SELECT_ARY, lstW and W_PATH, with rdbTogetherWW and rdbTogetherOW choosing the
        ' column.
        Dim COLLECT_START(WATER_SELECT_CT - 1) As Date
        Dim COLLECT_END(WATER_SELECT_CT - 1) As Date
        Dim DT_END_MAX As Date
        Dim DT_START_MIN As Date
        Dim DT_WORK As Date
        Dim VALUE_CT(WATER_SELECT_CT - 1) As Long
        Dim SITE_NAME(WATER_SELECT_CT - 1) As String 'サイト名
        Dim HEADER_NAME As String                  'ヘッダー部の文字列
        Dim sp As TimeSpan
        sp = Nothing
        Dim temporary As ArrayList
        temporary = New ArrayList
        Dim sfd As New SaveFileDialog
        Dim fs As FileStream
        Dim FILE_NAME As String
        Dim FolderName As String
        Dim DATA_STR As String
        Dim i As Long
        Dim j As Long
        Dim k As Long

        btnPutTogetherW.Enabled = False
        btnPutTogetherW.Text = "保存中"
        rdbTogetherWW.Enabled = False
        rdbTogetherOW.Enabled = False

        '各CSVファイルの冒頭の日付と終端の日付を取得して格納
        For i = 0 To WATER_SELECT_CT - 1
            temporary.Clear()
            FILE_NAME = W_PATH & "\" & lstW.Items(WATER_SELECT_ARY(i)) & ".csv"
            ' Same Shift-JIS reading of each selected file under W_PATH.
            Dim LFParser As New Microsoft.VisualBasic.FileIO.TextFieldParser(FILE_NAME, System.Text.Encoding.GetEncoding(932))
            'デリミタは「,」とする 
            LFParser.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited
            LFParser.Delimiters = New String() {","}
            '"で囲まれている箇所は，１つのフィールドとして扱う
            LFParser.HasFieldsEnclosedInQuotes = True
            '各フィールドの前後にあるスペースは削除する
            LFParser.TrimWhiteSpace = True
            '１行ずつフィールドを読み込む 
            Try
                While LFParser.EndOfData = False
                    Dim LFields As String() = LFParser.ReadFields
                    temporary.Add(LFields)
                End While
            Finally
                LFParser.Close()
            End Try
            ' Same header layout and the same uncaught failure on a short or unparsable header.
            COLLECT_START(i) = CDate(Trim(temporary.Item(9)(1)))  '収集開始
            COLLECT_END(i) = CDate(Trim(temporary.Item(10)(1))) 'End Time of Collection is added on 20130407
            VALUE_CT(i) = CLng(Trim(temporary.Item(11)(1)))    'Frequency of Value is added on 20130407
            'サイト名のデータを含んでいるリストから取り出してi番目の要素に格納
            SITE_NAME(i) = Trim(temporary.Item(1)(1))          'サイト名項目の値
            ' Same earliest-start and latest-end tracking, seeded from file 0.
            If (i > 0) Then
                If COLLECT_START(i) < DT_START_MIN Then
                    DT_START_MIN = COLLECT_START(i)
                End If
                If COLLECT_END(i) > DT_END_MAX Then
                    DT_END_MAX = COLLECT_END(i)
                End If
            Else
                DT_START_MIN = COLLECT_START(i)
                DT_END_MAX = COLLECT_END(i)
            End If
        Next

        '経過時間　＝　終了時刻　－　開始時刻
        sp = DT_END_MAX - DT_START_MIN

        ' Same confirmation once the grid would exceed 100000 minutes.
        If sp.TotalMinutes > 100000 Then 'データ数が100000を超える場合にメッセージを表示
            Dim dlr = MessageBox.Show("まとめた後のデータ行数が多くなる為（" & CLng(sp.TotalMinutes).ToString & " データ）、" & vbCrLf & _
                                            "保存に時間が掛かります。" & vbCrLf & _
                                            "保存を実行しますか？", "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)
            If dlr = Windows.Forms.DialogResult.No Then 'いいえが選択されたとき
                btnPutTogetherW.Enabled = True '1つの表にまとめてのボタンが押せる様になる
                btnPutTogetherW.Text = "複数のデータを" & vbCrLf & "1つの表にまとめて" & vbCrLf & "csv保存"
                rdbTogetherWW.Enabled = True  'ラジオボタンが選択出来る様にする
                rdbTogetherOW.Enabled = True  'ラジオボタンが選択出来る様にする
                Exit Sub
            End If
        End If

        '水圧のラジオボタンがチェックされている時、水圧データのファイル名にする
        If rdbTogetherWW.Checked = True Then
            FolderName = "水圧データ(水圧)_ser_"
        Else
            FolderName = "水圧データ(温度)_ser_"
        End If

        'ファイル名にサイト名をつなげる
        For i = 0 To WATER_SELECT_CT - 1
            ' Site names are joined with commas into the suggested file name.
            FolderName = FolderName & SITE_NAME(i)           'サイト名をフォルダ構成名に追加する
            If i < WATER_SELECT_CT - 1 Then
                FolderName = FolderName & ","
            End If
        Next

        sfd.Title = "CSVファイルを保存"
        sfd.InitialDirectory = INI_DIRECTORY_SAVE
        sfd.Filter = "csv files (*.csv)|*.csv|All files (*.*)|*.*"
        sfd.FilterIndex = 1  'Csvの選択状態
        sfd.RestoreDirectory = True
        sfd.ShowHelp = False
        sfd.FileName = FolderName & ".csv"

        If sfd.ShowDialog() = DialogResult.OK Then
            'Fileの存在チェックと書き込み権限のチェック
            Try
                ' Same write probe; only IOException and UnauthorizedAccessException are handled.
                fs = File.OpenWrite(sfd.FileName)
            Catch ex As Exception When TypeOf ex Is System.IO.IOException OrElse TypeOf ex Is UnauthorizedAccessException
                MessageBox.Show("ファイルが開かれているか、読取専用になっている為、保存できません。")
                btnPutTogetherW.Text = "複数のデータを" & vbCrLf & "1つの表にまとめて" & vbCrLf & "csv保存"
                btnPutTogetherW.Enabled = True
                rdbTogetherWW.Enabled = True
                rdbTogetherOW.Enabled = True
                Exit Sub
            End Try
            fs.Close()

            ' Stores the chosen folder for the next save dialog of any list.
            INI_DIRECTORY_SAVE = System.IO.Path.GetDirectoryName(sfd.FileName) & "\"
            IniWrite("Setting", "IniDirectorySave", INI_DIRECTORY_SAVE)

            ' Same inclusive minute grid, one row per minute from earliest start to latest end.
            Dim MEASURE_DATE_TIME(sp.TotalMinutes) As Date                        '最終的な日時データ
            Dim Temp_DataLines(sp.TotalMinutes) As String                         'CSVファイルに出力する為の仮想データライン
            DT_WORK = DT_START_MIN
            For i = 0 To sp.TotalMinutes
                MEASURE_DATE_TIME(i) = DT_WORK : DT_WORK = DT_WORK.AddMinutes(1)
            Next

            HEADER_NAME = ""                                                      'ヘッダー初期化
            'ファイル分ループ
            For i = 0 To WATER_SELECT_CT - 1
                temporary.Clear()
                FILE_NAME = W_PATH & "\" & lstW.Items(WATER_SELECT_ARY(i)) & ".csv"
                ' The header label per file is the lstW entry text, in the same order as the data
                ' columns.
                HEADER_NAME = HEADER_NAME & lstW.Items(WATER_SELECT_ARY(i)) & ","   'サイト名取得
                Dim LFParser As New Microsoft.VisualBasic.FileIO.TextFieldParser(FILE_NAME, System.Text.Encoding.GetEncoding(932))
                'デリミタは「,」とする 
                LFParser.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited
                LFParser.Delimiters = New String() {","}
                '"で囲まれている箇所は，１つのフィールドとして扱う
                LFParser.HasFieldsEnclosedInQuotes = True
                '各フィールドの前後にあるスペースは削除する
                LFParser.TrimWhiteSpace = True
                '１行ずつフィールドを読み込む 
                While LFParser.EndOfData = False
                    Dim LFields As String() = LFParser.ReadFields
                    temporary.Add(LFields)
                End While
                LFParser.Close()
                ' k restarts at 0 for each file; data row k is temporary row 15 + k.
                k = 0

                '全時刻分ループ
                For j = 0 To sp.TotalMinutes
                    ' Same ordered walk: rows past VALUE_CT(i) are never read, and a row is placed
                    ' only when its date and time equal the grid minute.
                    If k < VALUE_CT(i) Then
                        DT_WORK = CDate(Trim(temporary.Item(15 + k)(1)) & " " & Trim(temporary.Item(15 + k)(2)))
                        If MEASURE_DATE_TIME(j) = DT_WORK Then '同時刻なら
                            If rdbTogetherWW.Checked = True Then
                                ' Water pressure is copied as text from field 4, with no conversion.
                                DATA_STR = Trim(temporary.Item(15 + k)(4))
                            Else
                                ' The temperature choice takes field 3, copied as text.
                                DATA_STR = Trim(temporary.Item(15 + k)(3))
                            End If
                            Temp_DataLines(j) = Temp_DataLines(j) & DATA_STR & ","
                            k = k + 1
                        Else
                            Temp_DataLines(j) = Temp_DataLines(j) & ","
                        End If
                    Else
                        Temp_DataLines(j) = Temp_DataLines(j) & ","
                    End If
                Next
            Next

            ' Same output step: header, then one line per grid minute, replacing the probed file.
            FileOpen(1, sfd.FileName, OpenMode.Output)
            PrintLine(1, "測定日時," & HEADER_NAME)
            For j = 0 To sp.TotalMinutes
                PrintLine(1, MEASURE_DATE_TIME(j).ToString("yyyy/MM/dd HH:mm:ss") & "," & Temp_DataLines(j))
            Next
            FileClose()
        End If
        ' Restores the controls after a completed save or a cancelled dialog.
        btnPutTogetherW.Enabled = True '1つの表にまとめてのボタンが押せる様になる
        btnPutTogetherW.Text = "複数のデータを" & vbCrLf & "1つの表にまとめて" & vbCrLf & "csv保存"
        rdbTogetherWW.Enabled = True 'ラジオボタンが選択出来る様にする
        rdbTogetherOW.Enabled = True 'ラジオボタンが選択出来る様にする
    End Sub
End Class
