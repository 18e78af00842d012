' Handles the list-panel buttons of the main form for three data sets: water-level,
' atmospheric-pressure and corrected data, served by the W, A and C controls respectively. A
' chosen file is checked by fncRFChk, and on "OK" TP is added to the matching list. List items are
' file names without extension, joined to W_PATH, A_PATH or C_PATH whenever a file is deleted,
' copied or charted. Clicking a water item charts it through subChartDataOpen, and btnC is enabled
' once both the water and atmospheric lists have a selection. Open and save dialogs start in
' INI_DIRECTORY_READ or INI_DIRECTORY_SAVE, and each dialog writes the folder back through
' IniWrite.
Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "　選択ボタン押⇒csv読込（水位or大気圧or補正後データ）"
    '-------------------------------------------------------------------------------
    '　機能：水位データの「選択」ボタンを押した時の処理
    '　引数：sender　：呼び出し元
    '　　　：e　　　：イベント
    '　戻値：
    '-------------------------------------------------------------------------------
    Private Sub btnAddW_Click(sender As Object, e As EventArgs) Handles btnAddW.Click
        Dim strRF As String
        ' A new dialog is built on each click, so only the starting folder carries over between
        ' uses, through INI_DIRECTORY_READ.
        Dim OpenFileDialog1 As New OpenFileDialog             '水位選択ファイルオープン
        '----- [1]水位選択ファイルオープンダイアログの作成 -----
        OpenFileDialog1.Title = "CSVファイル形式を読込（水圧）"
        OpenFileDialog1.InitialDirectory = INI_DIRECTORY_READ
        OpenFileDialog1.Filter = "csv files (*.csv)|*.csv|All files (*.*)|*.*"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.RestoreDirectory = True
        OpenFileDialog1.ShowHelp = False

        '----- [2]水位選択ファイルオープンダイアログの起動判定 -----
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then

            ' The second argument selects the expected data kind: 0 here, 1 for the atmospheric
            ' button and 2 for the corrected one. The result is a status string, either "OK" or an
            ' error code from "e1" to "e5".
            strRF = fncRFChk(OpenFileDialog1.FileName, 0)
            ' The read folder is stored before the result is checked, so it is remembered even
            ' when the file is rejected. The added backslash keeps the value in folder form, e.g.
            ' D:\logs\x.csv gives D:\logs\.
            INI_DIRECTORY_READ = Path.GetDirectoryName(OpenFileDialog1.FileName) + "\"
            IniWrite("Setting", "IniDirectoryRead", INI_DIRECTORY_READ)

            ' A code other than the six listed falls through silently, with no list change and no
            ' message.
            Select Case strRF
                Case "OK"
                    ' The item is added only on "OK". Delete, save and chart code later rebuild
                    ' the full path from this item, W_PATH and ".csv".
                    lstW.Items.Add(TP)
                Case "e1"
                    MessageBox.Show("拡張子がcsvでは無いです", OpenFileDialog1.FileName)
                Case "e2"
                    MessageBox.Show("補正データでは無いです", OpenFileDialog1.FileName)
                Case "e3"
                    MessageBox.Show("水位、大気圧データでは無いです", OpenFileDialog1.FileName)
                ' e4 and e5 share one message.
                Case "e4", "e5"
                    MessageBox.Show("データ形式異常です", OpenFileDialog1.FileName)
            End Select
        End If
    End Sub
    '-------------------------------------------------------------------------------
    '　機能：大気圧データの「選択」ボタンを押した時の処理
    '　引数：sender　：呼び出し元
    '　　　：e　　　：イベント
    '　戻値：
    '-------------------------------------------------------------------------------
    Private Sub btnAddA_Click(sender As Object, e As EventArgs) Handles btnAddA.Click
        Dim strRF As String
        Dim OpenFileDialog1 As New OpenFileDialog             '大気圧選択ファイルオープン
        '----- [1]大気圧選択ファイルオープンダイアログの作成 -----
        OpenFileDialog1.Title = "CSVファイル形式を読込（大気圧）"
        OpenFileDialog1.InitialDirectory = INI_DIRECTORY_READ
        OpenFileDialog1.Filter = "csv files (*.csv)|*.csv|All files (*.*)|*.*"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.RestoreDirectory = True
        OpenFileDialog1.ShowHelp = False

        '----- [2]大気圧選択ファイルオープンダイアログの起動判定 -----
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then

            ' Same flow as the water button, with kind 1 and lstA as the target list.
            strRF = fncRFChk(OpenFileDialog1.FileName, 1)
            INI_DIRECTORY_READ = Path.GetDirectoryName(OpenFileDialog1.FileName) + "\"
            IniWrite("Setting", "IniDirectoryRead", INI_DIRECTORY_READ)

            Select Case strRF
                Case "OK"
                    lstA.Items.Add(TP)
                Case "e1"
                    MessageBox.Show("拡張子がcsvでは無いです", OpenFileDialog1.FileName)
                Case "e2"
                    MessageBox.Show("補正データでは無いです", OpenFileDialog1.FileName)
                Case "e3"
                    MessageBox.Show("水位、大気圧データでは無いです", OpenFileDialog1.FileName)
                Case "e4", "e5"
                    MessageBox.Show("データ形式異常です", OpenFileDialog1.FileName)
            End Select
        End If
    End Sub
    '-------------------------------------------------------------------------------
    '　機能：補正後データの「選択」ボタンを押した時の処理
    '　引数：sender　：呼び出し元
    '　　　：e　　　：イベント
    '　戻値：
    '-------------------------------------------------------------------------------
    Private Sub btnAddC_Click(sender As Object, e As EventArgs) Handles btnAddC.Click
        Dim strRF As String
        Dim OpenFileDialog1 As New OpenFileDialog             '補正後データ選択ファイルオープン
        '----- [1]補正後データ選択ファイルオープンダイアログの作成 -----
        OpenFileDialog1.Title = "CSVファイル形式を読込（補正後データ）"
        OpenFileDialog1.InitialDirectory = INI_DIRECTORY_READ
        OpenFileDialog1.Filter = "csv files (*.csv)|*.csv|All files (*.*)|*.*"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.RestoreDirectory = True
        OpenFileDialog1.ShowHelp = False

        '----- [2]補正後データ選択ファイルオープンダイアログの起動判定 -----
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then

            ' Kind 2 here, and on "OK" the item goes to lstC.
            strRF = fncRFChk(OpenFileDialog1.FileName, 2)
            INI_DIRECTORY_READ = Path.GetDirectoryName(OpenFileDialog1.FileName) + "\"
            IniWrite("Setting", "IniDirectoryRead", INI_DIRECTORY_READ)

            Select Case strRF
                Case "OK"
                    lstC.Items.Add(TP)
                Case "e1"
                    MessageBox.Show("拡張子がcsvでは無いです", OpenFileDialog1.FileName)
                Case "e2"
                    MessageBox.Show("補正データでは無いです", OpenFileDialog1.FileName)
                Case "e3"
                    MessageBox.Show("水位、大気圧データでは無いです", OpenFileDialog1.FileName)
                Case "e4", "e5"
                    MessageBox.Show("データ形式異常です", OpenFileDialog1.FileName)
            End Select
        End If
    End Sub
#End Region


    ''' <summary>
    ''' Deletes the selected water file from W_PATH after a Yes/No prompt whose default button is
    ''' No. It then removes the list item and returns the W panel to its no-selection state.
    ''' </summary>
    Private Sub btnDelW_Click(sender As Object, e As EventArgs) Handles btnDelW.Click
        Dim strFile As String
        Dim strMsg As String
        Dim Dlgres As DialogResult

        ' The empty branches make the method do nothing when the list is empty or nothing is
        ' selected.
        If lstW.Items.Count = 0 Then
        ElseIf lstW.SelectedIndex = -1 Then
        Else
            strFile = W_PATH & "\" & lstW.SelectedItem & ".csv"

            strMsg = lstW.SelectedItem & "を削除しますか？"
            Dlgres = MessageBox.Show(strMsg, "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)
            If Dlgres = DialogResult.Yes Then
                'Yesボタンがクリックされたとき

                Call File.Delete(strFile)
                ' The item is removed only after File.Delete returns, so an exception there leaves
                ' the list unchanged.
                lstW.Items.RemoveAt(lstW.SelectedIndex)

                btnDelW.Enabled = False
                btnCsvSaveW.Enabled = False
                btnPngSaveW.Enabled = False

                ' The add button is re-enabled, while the per-file buttons stay off until
                ' lstW_Click charts another item.
                btnAddW.Enabled = True

                btnDelW.Enabled = False
                btnCsvSaveW.Enabled = False
                btnPngSaveW.Enabled = False
                btnPrintW.Enabled = False
                ' btnC needs a selection in both lists, so losing the water selection disables it,
                ' and its text asks for both again.
                btnC.Enabled = False

                btnC.Text = "水圧データと大気圧データを選択して下さい"

                ' ChartClear replaces the chart with a placeholder that asks for a list click.
                Call ChartClear(chtW, "水圧データ" & vbCrLf & "リストをクリックしてグラフ表示")
                W_SEL_FG = False
                ' W_BEFORE_INDEX is the index lstW_Click last charted. Resetting it to a value
                ' unlike the selected index lets the next click pass the reload check instead of
                ' being skipped.
                W_BEFORE_INDEX = 100000
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as btnDelW_Click for the atmospheric list, folder A_PATH and chart chtA.
    ''' </summary>
    Private Sub btnDelA_Click(sender As Object, e As EventArgs) Handles btnDelA.Click
        Dim strFile As String
        Dim strMsg As String
        Dim Dlgres As DialogResult

        If lstA.Items.Count = 0 Then
        ElseIf lstA.SelectedIndex = -1 Then
        Else
            strFile = A_PATH & "\" & lstA.SelectedItem & ".csv"

            strMsg = lstA.SelectedItem & "を削除しますか？"
            Dlgres = MessageBox.Show(strMsg, "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)
            If Dlgres = DialogResult.Yes Then
                'Yesボタンがクリックされたとき

                Call File.Delete(strFile)
                lstA.Items.RemoveAt(lstA.SelectedIndex)

                btnDelA.Enabled = False
                btnCsvSaveA.Enabled = False
                btnPngSaveA.Enabled = False

                btnAddA.Enabled = True

                btnDelA.Enabled = False
                btnCsvSaveA.Enabled = False
                btnPngSaveA.Enabled = False
                btnPrintA.Enabled = False
                btnC.Enabled = False

                btnC.Text = "水圧データと大気圧データを選択して下さい"

                Call ChartClear(chtA, "大気圧データ" & vbCrLf & "リストをクリックしてグラフ表示")
                A_SEL_FG = False
                A_BEFORE_INDEX = 100000
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as the other delete handlers for the corrected list, except that btnCofs is disabled
    ''' and btnC is left untouched.
    ''' </summary>
    Private Sub btnDelC_Click(sender As Object, e As EventArgs) Handles btnDelC.Click
        Dim strFile As String
        Dim strMsg As String
        Dim Dlgres As DialogResult

        If lstC.Items.Count = 0 Then
        ElseIf lstC.SelectedIndex = -1 Then
        Else
            strFile = C_PATH & "\" & lstC.SelectedItem & ".csv"

            strMsg = lstC.SelectedItem & "を削除しますか？"
            Dlgres = MessageBox.Show(strMsg, "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)
            If Dlgres = DialogResult.Yes Then
                'Yesボタンがクリックされたとき

                Call File.Delete(strFile)
                lstC.Items.RemoveAt(lstC.SelectedIndex)

                btnDelC.Enabled = False
                btnCsvSaveC.Enabled = False
                btnPngSaveC.Enabled = False

                btnAddC.Enabled = True

                btnDelC.Enabled = False
                btnCsvSaveC.Enabled = False
                btnPngSaveC.Enabled = False
                btnPrintC.Enabled = False
                btnCofs.Enabled = False

                Call ChartClear(chtC, "補正後データ" & vbCrLf & "リストをクリックしてグラフ表示")
                C_SEL_FG = False
                C_BEFORE_INDEX = 100000
            End If
        End If
    End Sub


#Region " CSVファイルをコピーして保存 "
    '-------------------------------------------------------------------------------
    '　機能：水位データのCSV保存
    '　引数：sender　：呼び出し元
    '　　　：e　　　：イベント
    '　戻値：
    '-------------------------------------------------------------------------------
    Private Sub btnCsvSaveW_Click(sender As Object, e As EventArgs) Handles btnCsvSaveW.Click
        ' Copies the selected water CSV unchanged to a chosen path. The dialog suggests the list
        ' item name plus ".csv".
        Dim strFile As String
        Dim SaveFileDialog1 As New SaveFileDialog 'データを保存

        If (lstW.Items.Count = 0) Then
        ElseIf (lstW.SelectedIndex = -1) Then
        Else
            strFile = W_PATH & "\" & lstW.SelectedItem & ".csv"

            SaveFileDialog1.Title = "CSVファイルを保存　※範囲選択したデータ以外も含む全データを保存"
            SaveFileDialog1.InitialDirectory = INI_DIRECTORY_SAVE

            SaveFileDialog1.Filter =
                "csv files (*.csv)|*.csv|All files (*.*)|*.*"
            SaveFileDialog1.FilterIndex = 1
            SaveFileDialog1.RestoreDirectory = True
            SaveFileDialog1.ShowHelp = False
            SaveFileDialog1.FileName = lstW.SelectedItem & ".csv"

            If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Try
                    ' The third argument True overwrites an existing destination file.
                    IO.File.Copy(strFile, SaveFileDialog1.FileName, True)
                Catch ex As Exception When TypeOf ex Is IO.IOException OrElse TypeOf ex Is UnauthorizedAccessException
                    MessageBox.Show("ファイルが開かれています。ファイルを閉じて、再度「Csv保存」を行って下さい。")
                End Try
                ' The save folder is remembered even if the copy failed.
                INI_DIRECTORY_SAVE = Path.GetDirectoryName(SaveFileDialog1.FileName) + "\"
                IniWrite("Setting", "IniDirectorySave", INI_DIRECTORY_SAVE)
            End If
        End If
    End Sub
    '-------------------------------------------------------------------------------
    '　機能：大気圧データのCSV保存
    '　引数：sender　：呼び出し元
    '　　　：e　　　：イベント
    '　戻値：
    '-------------------------------------------------------------------------------
    Private Sub btnCsvSaveA_Click(sender As Object, e As EventArgs) Handles btnCsvSaveA.Click
        ' Same unchanged copy as btnCsvSaveW_Click, with the source taken from A_PATH.
        Dim strFile As String
        Dim SaveFileDialog1 As New SaveFileDialog 'データを保存

        If (lstA.Items.Count = 0) Then
        ElseIf (lstA.SelectedIndex = -1) Then
        Else
            strFile = A_PATH & "\" & lstA.SelectedItem & ".csv"

            SaveFileDialog1.Title = "CSVファイルを保存　※範囲選択したデータ以外も含む全データを保存"
            SaveFileDialog1.InitialDirectory = INI_DIRECTORY_SAVE

            SaveFileDialog1.Filter =
                "csv files (*.csv)|*.csv|All files (*.*)|*.*"
            SaveFileDialog1.FilterIndex = 1
            SaveFileDialog1.RestoreDirectory = True
            SaveFileDialog1.ShowHelp = False
            SaveFileDialog1.FileName = lstA.SelectedItem & ".csv"

            If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Try
                    IO.File.Copy(strFile, SaveFileDialog1.FileName, True)
                Catch ex As Exception When TypeOf ex Is IO.IOException OrElse TypeOf ex Is UnauthorizedAccessException
                    MessageBox.Show("ファイルが開かれています。ファイルを閉じて、再度「Csv保存」を行って下さい。")
                End Try
                INI_DIRECTORY_SAVE = Path.GetDirectoryName(SaveFileDialog1.FileName) + "\"
                IniWrite("Setting", "IniDirectorySave", INI_DIRECTORY_SAVE)
            End If
        End If

    End Sub
    '-------------------------------------------------------------------------------
    '　機能：補正後データのCSV保存
    '　引数：sender　：呼び出し元
    '　　　：e　　　：イベント
    '　戻値：
    '-------------------------------------------------------------------------------
    Private Sub btnCsvSaveC_Click(sender As Object, e As EventArgs) Handles btnCsvSaveC.Click
        ' Unlike the other two CSV saves, this one writes an extended copy. It rewrites the source
        ' line by line into a temp file, adding an offset label, a starting offset value and a
        ' per-row formula column, then copies that temp file to the chosen path. The source file
        ' in C_PATH is not modified.
        Dim strFile As String
        Dim SaveFileDialog1 As New SaveFileDialog 'データを保存
        Dim ln As Long 'キー単位で行を検索するためのカウンタ
        If (lstC.Items.Count = 0) Then
        ElseIf (lstC.SelectedIndex = -1) Then
        Else
            strFile = C_PATH & "\" & lstC.SelectedItem & ".csv"

            SaveFileDialog1.Title = "CSVファイルを保存　※範囲選択したデータ以外も含む全データを保存"
            SaveFileDialog1.InitialDirectory = INI_DIRECTORY_SAVE

            SaveFileDialog1.Filter =
                "csv files (*.csv)|*.csv|All files (*.*)|*.*"
            SaveFileDialog1.FilterIndex = 1
            SaveFileDialog1.RestoreDirectory = True
            SaveFileDialog1.ShowHelp = False
            SaveFileDialog1.FileName = lstC.SelectedItem & ".csv"
            If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then

                ' cols collects the parsed field arrays of the first 15 rows only, which is enough
                ' to inspect row 15.
                Dim cols As New ArrayList '検索用の一列分の配列
                'csvファイルを文字列配列にして戻すオブジェクトのインスタンス化
                Dim parser3 As New Microsoft.VisualBasic.FileIO.TextFieldParser(
                strFile, System.Text.Encoding.GetEncoding(932))
                parser3.TextFieldType = FileIO.FieldType.Delimited
                parser3.Delimiters = New String() {","}
                parser3.HasFieldsEnclosedInQuotes = True
                ' With trimming on, a field holding only spaces reads as empty, so such a column
                ' counts as absent in the check below.
                parser3.TrimWhiteSpace = True

                '----- [2]データの読込・文字列配列化 -----
                For ln = 1 To 15
                    Dim cls As String() = parser3.ReadFields()
                    cols.Add(cls)
                Next
                parser3.Close()

                Dim hasOffsetLevelColumn As Boolean
                hasOffsetLevelColumn = False
                '15行目の8列目のデータが有るかを調べる（グラフタイトル）
                Try
                    ' cols.Item(14) is row 15 and cls(7) is its eighth field. For example, a row
                    ' "a,b,c,d,e,f,g" has seven fields, so indexing throws and the flag stays
                    ' False. "a,b,c,d,e,f,g,h" sets it True, and "a,b,c,d,e,f,g, " trims to empty
                    ' and gives False.
                    Dim cls As Object = cols.Item(14)
                    Dim strItem1 As String = cls(7)
                    strItem1 = Trim(strItem1)
                    If (strItem1 = "") Then
                        hasOffsetLevelColumn = False
                    Else
                        hasOffsetLevelColumn = True
                    End If
                Catch ex As IndexOutOfRangeException
                    hasOffsetLevelColumn = False
                End Try

                'CSVファイルを読み込む
                Dim sr As New System.IO.StreamReader(strFile, System.Text.Encoding.GetEncoding("shift_jis"))
                ' GetTempFileName creates an empty temp file, which the writer then overwrites
                ' because its append argument is False.
                Dim fileName As String = System.IO.Path.GetTempFileName()
                Dim sw As New System.IO.StreamWriter(fileName, False, System.Text.Encoding.GetEncoding("shift_jis"))
                Dim hasOffsetLabel As Boolean
                hasOffsetLabel = True
                ' ln restarts at 1 and now counts physical lines, which also supplies the row
                ' number used in each formula.
                ln = 1
                Dim line_subSt2 As String
                Do While (sr.Peek() > -1)
                    line_subSt2 = sr.ReadLine()
                    If ln = 1 Then
                        ' Row 1 gets the offset label only when it is not already there.
                        ' hasOffsetLabel then turns False, which also makes row 2 get its starting
                        ' offset value.
                        If line_subSt2.IndexOf("RALVONIA-GRH-01 水位オフセット(mH2O)") = -1 Then
                            line_subSt2 = line_subSt2 + ",,RALVONIA-GRH-01 水位オフセット(mH2O)"
                            hasOffsetLabel = False
                        End If
                    End If

                    If ln = 2 Then
                        If hasOffsetLabel = False Then
                            ' Example: a row 2 of "x,y" is written as "x,y,,0".
                            line_subSt2 = line_subSt2 + ",,0"              'M14 = 0　のセット
                        End If
                    End If
                    ' Rows 15 and 16 onward are extended only when hasOffsetLevelColumn is False. A
                    ' file whose row 15 already has an eighth column is treated as already
                    ' extended, so saving it again adds no second formula column.
                    If ln = 15 Then
                        If hasOffsetLevelColumn = False Then
                            line_subSt2 = line_subSt2 + ",補正後水位 + 水位オフセット[mH2O]"    'M15 = "補正後水位 + 水位オフセット[mH2O]"　のセット
                        End If
                    End If
                    If ln >= 16 Then
                        If hasOffsetLevelColumn = False Then                                                 'M16 = =G16+L2　のセット
                            line_subSt2 = line_subSt2 & ",=" & "G" & ln & "+" & "L2"
                        End If
                    End If

                    ' Every line is written, changed or not, so the temp file has as many lines as
                    ' the source.
                    sw.WriteLine(line_subSt2)
                    ln = ln + 1
                Loop
                'ファイルを閉じる
                sr.Close()
                sw.Close()
                Try
                    ' Only the rewritten temp file reaches the destination, overwriting it. Copy
                    ' failures get the same open-file message as the other saves.
                    IO.File.Copy(fileName, SaveFileDialog1.FileName, True)
                Catch ex As Exception When TypeOf ex Is IO.IOException OrElse TypeOf ex Is UnauthorizedAccessException
                    MessageBox.Show("ファイルが開かれています。ファイルを閉じて、再度「Csv保存」を行って下さい。")
                End Try
                ' The temp file is deleted whether or not the copy succeeded.
                Call File.Delete(fileName)
                INI_DIRECTORY_SAVE = Path.GetDirectoryName(SaveFileDialog1.FileName) + "\"
                IniWrite("Setting", "IniDirectorySave", INI_DIRECTORY_SAVE)
            End If
        End If
    End Sub
#End Region


#Region "グラフをPNGファイルで保存"
    '-------------------------------------------------------------------------------
    '　機能：水位データのPNG保存
    '　引数：sender　：呼び出し元
    '　　　：e　　　：イベント
    '　戻値：
    '-------------------------------------------------------------------------------
    Private Sub btnPngSaveW_Click(sender As Object, e As EventArgs) Handles btnPngSaveW.Click
        ' Renders chtW at a fixed 1000 by 600 pixels into a bitmap saved at the chosen path. It
        ' then puts the chart's size, docking and title back as they were.
        Dim SaveFileDialog1 As New SaveFileDialog 'データを保存

        Dim bm As Bitmap           '画像ビットマップ
        Dim wk_int_w As Long       '一時波形エリア（width）
        Dim wk_int_h As Long       '一時波形エリア（hight）

        If (lstW.Items.Count = 0) Then
        ElseIf (lstW.SelectedIndex = -1) Then
        Else
            SaveFileDialog1.Title = "pngファイルを保存"
            SaveFileDialog1.InitialDirectory = INI_DIRECTORY_SAVE

            SaveFileDialog1.Filter =
                "png files (*.png)|*.png|All files (*.*)|*.*"
            SaveFileDialog1.FilterIndex = 1
            SaveFileDialog1.RestoreDirectory = True
            SaveFileDialog1.ShowHelp = False
            ' The suggested name joins W_SER, W_RANGE, W_STA_V and W_STO_V. For example, S1, R2, a
            ' and b give "S1┃R2┃a～b.png".
            SaveFileDialog1.FileName = W_SER + "┃" + W_RANGE + "┃" + W_STA_V + "～" + W_STO_V + ".png"
            If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then

                ' The on-screen size is kept first because it is overwritten below for the render.
                wk_int_w = chtW.Width
                wk_int_h = chtW.Height

                ' When W_MAX_FG is set, the chart is docked, and Fill docking would override the
                ' Width and Height set below. So it is undocked for the render and docked with
                ' Fill again afterwards.
                If W_MAX_FG = True Then
                    chtW.Dock = DockStyle.None
                End If
                ' When W_MAX_FG is not set, the shown title is W_G_TITLE_S. It is swapped for
                ' W_G_TITLE_L only for the image and swapped back after drawing.
                If W_MAX_FG = False Then
                    chtW.Titles.Clear()
                    chtW.Titles.Add(W_G_TITLE_L)
                End If

                chtW.Width = 1000
                chtW.Height = 600

                bm = New Bitmap(chtW.Width, chtW.Height)
                chtW.Visible = False
                ' DrawToBitmap captures the chart with its temporary size and title.
                chtW.DrawToBitmap(bm, New Rectangle(0, 0, chtW.Width, chtW.Height))

                If W_MAX_FG = True Then
                    chtW.Dock = DockStyle.Fill
                End If
                If W_MAX_FG = False Then
                    chtW.Titles.Clear()
                    chtW.Titles.Add(W_G_TITLE_S)
                End If

                ' The docking or title is restored first, then the saved width and height, and
                ' only then is the chart shown again.
                chtW.Width = wk_int_w
                chtW.Height = wk_int_h
                chtW.Visible = True

                ' The bitmap is written only after the chart is back to normal, and it is disposed
                ' right after saving.
                bm.Save(SaveFileDialog1.FileName)
                bm.Dispose()

                INI_DIRECTORY_SAVE = Path.GetDirectoryName(SaveFileDialog1.FileName) + "\"
                IniWrite("Setting", "IniDirectorySave", INI_DIRECTORY_SAVE)
            End If
        End If

    End Sub
    '-------------------------------------------------------------------------------
    '　機能：大気圧データのPNG保存
    '　引数：sender　：呼び出し元
    '　　　：e　　　：イベント
    '　戻値：
    '-------------------------------------------------------------------------------
    Private Sub btnPngSaveA_Click(sender As Object, e As EventArgs) Handles btnPngSaveA.Click
        ' Same render-and-restore steps as btnPngSaveW_Click, using chtA, A_MAX_FG and the
        ' A_G_TITLE_L/A_G_TITLE_S pair.
        Dim SaveFileDialog1 As New SaveFileDialog 'データを保存

        Dim bm As Bitmap           '画像ビットマップ
        Dim wk_int_w As Long       '一時波形エリア（width）
        Dim wk_int_h As Long       '一時波形エリア（hight）

        If (lstA.Items.Count = 0) Then
        ElseIf (lstA.SelectedIndex = -1) Then
        Else
            SaveFileDialog1.Title = "pngファイルを保存"
            SaveFileDialog1.InitialDirectory = INI_DIRECTORY_SAVE

            SaveFileDialog1.Filter =
                "png files (*.png)|*.png|All files (*.*)|*.*"
            SaveFileDialog1.FilterIndex = 1
            SaveFileDialog1.RestoreDirectory = True
            SaveFileDialog1.ShowHelp = False
            SaveFileDialog1.FileName = A_SER + "┃" + A_RANGE + "┃" + A_STA_V + "～" + A_STO_V + ".png"
            If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then

                wk_int_w = chtA.Width
                wk_int_h = chtA.Height

                If A_MAX_FG = True Then
                    chtA.Dock = DockStyle.None
                End If
                If A_MAX_FG = False Then
                    chtA.Titles.Clear()
                    chtA.Titles.Add(A_G_TITLE_L)
                End If

                chtA.Width = 1000
                chtA.Height = 600

                bm = New Bitmap(chtA.Width, chtA.Height)
                chtA.Visible = False
                chtA.DrawToBitmap(bm, New Rectangle(0, 0, chtA.Width, chtA.Height))

                If A_MAX_FG = True Then
                    chtA.Dock = DockStyle.Fill
                End If
                If A_MAX_FG = False Then
                    chtA.Titles.Clear()
                    chtA.Titles.Add(A_G_TITLE_S)
                End If

                chtA.Width = wk_int_w
                chtA.Height = wk_int_h
                chtA.Visible = True

                bm.Save(SaveFileDialog1.FileName)
                bm.Dispose()

                INI_DIRECTORY_SAVE = Path.GetDirectoryName(SaveFileDialog1.FileName) + "\"
                IniWrite("Setting", "IniDirectorySave", INI_DIRECTORY_SAVE)

            End If
        End If
    End Sub
    '-------------------------------------------------------------------------------
    '　機能：補正後データのPNG保存
    '　引数：sender　：呼び出し元
    '　　　：e　　　：イベント
    '　戻値：
    '-------------------------------------------------------------------------------
    Private Sub btnPngSaveC_Click(sender As Object, e As EventArgs) Handles btnPngSaveC.Click
        ' Same render-and-restore steps as btnPngSaveW_Click, using chtC, C_MAX_FG and the
        ' C_G_TITLE_L/C_G_TITLE_S pair.
        Dim SaveFileDialog1 As New SaveFileDialog 'データを保存

        Dim bm As Bitmap           '画像ビットマップ
        Dim wk_int_w As Long       '一時波形エリア（width）
        Dim wk_int_h As Long       '一時波形エリア（hight）

        If (lstC.Items.Count = 0) Then
        ElseIf (lstC.SelectedIndex = -1) Then
        Else
            SaveFileDialog1.Title = "pngファイルを保存"
            SaveFileDialog1.InitialDirectory = INI_DIRECTORY_SAVE

            SaveFileDialog1.Filter =
                "png files (*.png)|*.png|All files (*.*)|*.*"
            SaveFileDialog1.FilterIndex = 1
            SaveFileDialog1.RestoreDirectory = True
            SaveFileDialog1.ShowHelp = False
            SaveFileDialog1.FileName = C_SER + "┃" + C_RANGE + "┃" + C_STA_V + "～" + C_STO_V + ".png"
            If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then

                wk_int_w = chtC.Width
                wk_int_h = chtC.Height

                If C_MAX_FG = True Then
                    chtC.Dock = DockStyle.None
                End If
                If C_MAX_FG = False Then
                    chtC.Titles.Clear()
                    chtC.Titles.Add(C_G_TITLE_L)
                End If

                chtC.Width = 1000
                chtC.Height = 600

                bm = New Bitmap(chtC.Width, chtC.Height)
                chtC.Visible = False
                chtC.DrawToBitmap(bm, New Rectangle(0, 0, chtC.Width, chtC.Height))

                If C_MAX_FG = True Then
                    chtC.Dock = DockStyle.Fill
                End If
                If C_MAX_FG = False Then
                    chtC.Titles.Clear()
                    chtC.Titles.Add(C_G_TITLE_S)
                End If

                chtC.Width = wk_int_w
                chtC.Height = wk_int_h
                chtC.Visible = True

                bm.Save(SaveFileDialog1.FileName)
                bm.Dispose()

                INI_DIRECTORY_SAVE = Path.GetDirectoryName(SaveFileDialog1.FileName) + "\"
                IniWrite("Setting", "IniDirectorySave", INI_DIRECTORY_SAVE)

            End If
        End If
    End Sub
#End Region

#Region "リストクリックでグラフ表示"
    '-------------------------------------------------------------------------------
    '　機能：水位データのグラフ表示
    '　引数：sender　：呼び出し元
    '　　　：e　　　：イベント
    '　戻値：
    '-------------------------------------------------------------------------------
    Private Sub lstW_Click(sender As Object, e As EventArgs) Handles lstW.Click
        ' Handles clicks on lstW in two modes. With several items selected, it records them for
        ' merging and shows the merge controls. With one item, it charts that item unless it was
        ' already charted. Either way, it then enables btnC if both lists have a selection.
        Dim jdg As Long
        Dim FullPath As String

        If lstW.SelectedIndices.Count > 1 Then
            '複数が選択されいる場合
            ReDim WATER_SELECT_ARY(lstW.SelectedIndices.Count - 1)
            WATER_SELECT_CT = lstW.SelectedIndices.Count
            For jdg = 0 To lstW.SelectedIndices.Count - 1
                WATER_SELECT_ARY(jdg) = lstW.SelectedIndices.Item(jdg)
            Next
            ' The per-file buttons are hidden while several items are selected, and the merge
            ' button and its two option buttons are shown instead.
            btnAddW.Visible = False
            btnDelW.Visible = False
            btnCsvSaveW.Visible = False
            btnPngSaveW.Visible = False
            btnPrintW.Visible = False
            btnPutTogetherW.Visible = True
            rdbTogetherWW.Visible = True
            rdbTogetherOW.Visible = True
        Else
            '１つだけが選択されている場合
            btnAddW.Visible = True
            btnDelW.Visible = True
            btnCsvSaveW.Visible = True
            btnPngSaveW.Visible = True
            btnPrintW.Visible = True
            btnPutTogetherW.Visible = False
            rdbTogetherWW.Visible = False
            rdbTogetherOW.Visible = False
            ' The chart is reloaded only when the selected index differs from W_BEFORE_INDEX and
            ' is not -1, so clicking the already charted item again does not reread its file.
            If W_BEFORE_INDEX <> lstW.SelectedIndex And lstW.SelectedIndex <> -1 Then
                W_BEFORE_INDEX = lstW.SelectedIndex
                ' The form is disabled while the file loads and is re-enabled at the end of this
                ' method on every path.
                Me.Enabled = False

                FullPath = W_PATH & "\" & lstW.SelectedItem & ".csv"
                Call subChartDataOpen(FullPath, chtW)

                btnDelW.Enabled = True
                btnCsvSaveW.Enabled = True
                btnPngSaveW.Enabled = True
                btnPrintW.Enabled = True
            End If
            ' W_BEFORE_INDEX follows the selection even when no reload ran, including -1 when the
            ' click left nothing selected.
            W_BEFORE_INDEX = lstW.SelectedIndex
        End If

        ' SelectedIndex gives the first selected index, so this test also holds in multi-select
        ' mode. The button text uses W_SER and A_SER as they stand when the click is handled.
        If lstW.SelectedIndex <> -1 And lstA.SelectedIndex <> -1 Then
            btnC.Text = "水位計" + W_SER + "を大気圧計" + A_SER + "で補正する"
            btnC.Enabled = True
        End If


        Me.Enabled = True

    End Sub
#End Region

End Class
