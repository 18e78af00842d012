' Copies logger CSV files dropped onto three list boxes into per-list storage folders under names
' built from their header values, and offers a helper that resets a chart. Each DragDrop handler
' passes every dropped path to fncRFChk with a list number (0 for lstW, 1 for lstA, 2 for lstC).
' fncRFChk reads the 13 header rows, checks the layout, may ask the user to confirm, and stores
' the header values in shared fields (W_*, A_* or C_*). It then copies the file to W_PATH, A_PATH
' or C_PATH and leaves the new name in TP, which the handler adds to its list only when "OK" comes
' back. fncKinsokuFileName and fncKinsoku2Byte swap characters that are not allowed in file names
' for the given replacements.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resets the chart to exactly one legend ("Legend1"), one chart area ("ChartArea1"), no series
    ''' or annotations, and the single title ct, on a plain white background.
    ''' </summary>
    Private Sub ChartClear(cht As DataVisualization.Charting.Chart, ct As String)
        With cht
            .Titles.Clear()         ' タイトル削除
            .BackGradientStyle = DataVisualization.Charting.GradientStyle.None
            .BackColor = Color.White        ' バックカラーを白色に設定
            ' This must follow the BackColor assignment so that the border takes the white that
            ' was just set.
            .BorderColor = .BackColor
            .BorderSkin.SkinStyle = DataVisualization.Charting.BorderSkinStyle.None
            .Legends.Clear()
            .Legends.Add("Legend1")
            .Series.Clear()
            .ChartAreas.Clear()
            .ChartAreas.Add("ChartArea1")
            .Annotations.Clear()
            ' Added last because Titles was cleared first, so ct ends up as the only title.
            .Titles.Add(ct)
        End With

    End Sub

    ''' <summary>
    ''' Accepts only file-list drags, shown with the copy cursor. Any other data gets None, so
    ''' DragDrop is not raised for it.
    ''' </summary>
    Private Sub lstW_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstW.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub
    ''' <summary>
    ''' Same rule as lstW; dropped files then reach fncRFChk with listNo 1.
    ''' </summary>
    Private Sub lstA_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstA.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub
    ''' <summary>
    ''' Same rule as lstW; dropped files then reach fncRFChk with listNo 2.
    ''' </summary>
    Private Sub lstC_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstC.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub lstW_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstW.DragDrop
        Dim files() As String
        Dim strResult As String
        Dim sFile As String

        ' A FileDrop payload is an array of full paths, one for each dropped file or folder.
        files = CType(e.Data.GetData(DataFormats.FileDrop, False), String())

        For Each sFile In files
            ' The folder is saved to the INI before the file is checked, so a rejected file still
            ' becomes the remembered read directory.
            INI_DIRECTORY_READ = System.IO.Path.GetDirectoryName(sFile) & "\"
            IniWrite("Setting", "IniDirectoryRead", INI_DIRECTORY_READ)
            ' listNo 0 selects the water-level rules, the W_* fields and the W_PATH destination.
            strResult = fncRFChk(sFile, 0)
            ' TP is read only on "OK", because fncRFChk sets it only after the copy has succeeded.
            If strResult = "OK" Then
                'リストボックスに追加
                lstW.Items.Add(TP)
            ElseIf strResult = "e1" Then
                System.Windows.Forms.MessageBox.Show("拡張子がcsvでは無いです", sFile)
            ElseIf strResult = "e2" Then
                System.Windows.Forms.MessageBox.Show("補正データでは無いです", sFile)
            ElseIf strResult = "e3" Then
                System.Windows.Forms.MessageBox.Show("水位、大気圧データでは無いです", sFile)
            ElseIf strResult = "e4" Or strResult = "e5" Then
                ' Any other result (e6, e7, CANCEL) shows nothing here, because those come from a
                ' dialog the user has just answered.
                System.Windows.Forms.MessageBox.Show("データ形式異常です", sFile)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Same flow as lstW_DragDrop, but with the barometric rules (listNo 1) and lstA.
    ''' </summary>
    Private Sub lstA_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstA.DragDrop
        Dim files() As String
        Dim strResult As String
        Dim sFile As String

        files = CType(e.Data.GetData(DataFormats.FileDrop, False), String())

        For Each sFile In files
            INI_DIRECTORY_READ = System.IO.Path.GetDirectoryName(sFile) & "\"
            IniWrite("Setting", "IniDirectoryRead", INI_DIRECTORY_READ)
            ' listNo 1 selects the barometric rules, the A_* fields and A_PATH.
            strResult = fncRFChk(sFile, 1)
            If strResult = "OK" Then
                'リストボックスに追加
                lstA.Items.Add(TP)
            ElseIf strResult = "e1" Then
                System.Windows.Forms.MessageBox.Show("拡張子がcsvでは無いです", sFile)
            ElseIf strResult = "e2" Then
                System.Windows.Forms.MessageBox.Show("補正データでは無いです", sFile)
            ElseIf strResult = "e3" Then
                System.Windows.Forms.MessageBox.Show("水位、大気圧データでは無いです", sFile)
            ElseIf strResult = "e4" Or strResult = "e5" Then
                System.Windows.Forms.MessageBox.Show("データ形式異常です", sFile)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Same flow as lstW_DragDrop, but for corrected data (listNo 2) and lstC.
    ''' </summary>
    Private Sub lstC_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstC.DragDrop
        Dim files() As String
        Dim strResult As String
        Dim sFile As String

        files = CType(e.Data.GetData(DataFormats.FileDrop, False), String())

        For Each sFile In files
            INI_DIRECTORY_READ = System.IO.Path.GetDirectoryName(sFile) & "\"
            IniWrite("Setting", "IniDirectoryRead", INI_DIRECTORY_READ)
            ' listNo 2 requires all 13 header rows to have a tenth column, and stores into C_* and
            ' C_PATH.
            strResult = fncRFChk(sFile, 2)
            If strResult = "OK" Then
                'リストボックスに追加
                lstC.Items.Add(TP)
            ElseIf strResult = "e1" Then
                System.Windows.Forms.MessageBox.Show("拡張子がcsvでは無いです", sFile)
            ElseIf strResult = "e2" Then
                System.Windows.Forms.MessageBox.Show("補正データでは無いです", sFile)
            ElseIf strResult = "e3" Then
                System.Windows.Forms.MessageBox.Show("水位、大気圧データでは無いです", sFile)
            ElseIf strResult = "e4" Or strResult = "e5" Then
                System.Windows.Forms.MessageBox.Show("データ形式異常です", sFile)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Checks a dropped logger CSV and copies it into the storage folder for list listNo (0 water,
    ''' 1 barometric, 2 corrected). Returns OK, e1 to e7 or CANCEL; the drop handlers show no
    ''' message for e6, e7 or CANCEL.
    ''' </summary>
    Private Function fncRFChk(ByVal fn As String, ByVal listNo As Integer) As String
        '戻り値	
        '	OK
        '	e1	拡張子異常
        '	e2	フィールド異常（補正）
        '	e3	フィールド異常（データ）
        '	e4	データ開始カラム異常
        '   e5  型番、ch、停止ｂの有無
        'CANCEL	キャンセル

        Dim PB_PATH As String
        Dim StrWorks0 As String
        Dim StrWorks1 As String
        Dim StrWorks2 As String
        Dim StrWorks3 As String
        Dim StrWorks4 As String
        Dim strFILE_NAME As String

        Dim WS As String
        Dim WR As String
        Dim T1 As String
        Dim T2 As DateTime
        Dim T3 As DateTime
        Dim t4 As String
        Dim t5 As String

        'ファイル名の拡張子チェック
        If System.IO.Path.GetExtension(fn).ToLower() <> ".csv" Then
            ' Rejected on extension alone, before the file is opened; the comparison ignores case,
            ' so ".CSV" passes.
            Return "e1"
        End If

        'CSV読み込み
        Dim GIKU_txt As Microsoft.VisualBasic.FileIO.TextFieldParser
        Dim GIKU_txt_data As New System.Collections.ArrayList()
        ' Decoded with code page 932, so Japanese header labels such as 型番 only match if the file
        ' was written in that encoding.
        GIKU_txt = New Microsoft.VisualBasic.FileIO.TextFieldParser(fn, System.Text.Encoding.GetEncoding(932))
        GIKU_txt.TextFieldType = FileIO.FieldType.Delimited
        GIKU_txt.Delimiters = New String() {","}
        ' Quoted fields may contain commas without being split.
        GIKU_txt.HasFieldsEnclosedInQuotes = True                                   'フィールドが"で囲まれているかを設定します。
        GIKU_txt.TrimWhiteSpace = True                                              '各フィールドの前後にあるスペースを削除するかどうかを設定します。

        Dim fields() As String
        ' Only the 13 header rows are read; the data rows are not parsed here. A row past the end
        ' of a shorter file is kept empty, so reading its fields is refused below like a missing
        ' field.
        Try
            ' Each entry of GIKU_txt_data is a String() row, indexed below as
            ' GIKU_txt_data(row)(column).
            For I As Integer = 1 To 13
                fields = GIKU_txt.ReadFields()
                GIKU_txt_data.Add(If(fields, New String() {}))
            Next
        Finally
            GIKU_txt.Close()
        End Try

        ' 補正チェック
        If listNo = 2 Then
            Try
                ' Corrected data is recognised by every header row having a field at index 9.
                ' Reading all 13 is the test; the values are thrown away.
                StrWorks0 = Trim(GIKU_txt_data(0)(9))
                StrWorks1 = Trim(GIKU_txt_data(1)(9))
                StrWorks2 = Trim(GIKU_txt_data(2)(9))
                StrWorks3 = Trim(GIKU_txt_data(3)(9))
                StrWorks4 = Trim(GIKU_txt_data(4)(9))
                StrWorks0 = Trim(GIKU_txt_data(5)(9))
                StrWorks1 = Trim(GIKU_txt_data(6)(9))
                StrWorks2 = Trim(GIKU_txt_data(7)(9))
                StrWorks3 = Trim(GIKU_txt_data(8)(9))
                StrWorks0 = Trim(GIKU_txt_data(9)(9))
                StrWorks1 = Trim(GIKU_txt_data(10)(9))
                StrWorks2 = Trim(GIKU_txt_data(11)(9))
                StrWorks3 = Trim(GIKU_txt_data(12)(9))
            Catch ex As IndexOutOfRangeException
                ' A single row without a tenth field means the file is not corrected data, and it
                ' is refused for lstC.
                Return "e2"
            End Try
        Else
            Try
                ' Same probe as above, but here success means corrected data was dropped on the
                ' water or barometric list.
                StrWorks0 = Trim(GIKU_txt_data(0)(9))
                StrWorks1 = Trim(GIKU_txt_data(1)(9))
                StrWorks2 = Trim(GIKU_txt_data(2)(9))
                StrWorks3 = Trim(GIKU_txt_data(3)(9))
                StrWorks4 = Trim(GIKU_txt_data(4)(9))
                StrWorks0 = Trim(GIKU_txt_data(5)(9))
                StrWorks1 = Trim(GIKU_txt_data(6)(9))
                StrWorks2 = Trim(GIKU_txt_data(7)(9))
                StrWorks3 = Trim(GIKU_txt_data(8)(9))
                StrWorks0 = Trim(GIKU_txt_data(9)(9))
                StrWorks1 = Trim(GIKU_txt_data(10)(9))
                StrWorks2 = Trim(GIKU_txt_data(11)(9))
                StrWorks3 = Trim(GIKU_txt_data(12)(9))
                ' This dialog is reached only if all 13 reads succeeded. No is the default button,
                ' so pressing Enter refuses the file.
                Dim result As DialogResult = MessageBox.Show("補正データですが、読み込みますか？",
                                             "確認",
                                             MessageBoxButtons.YesNo,
                                             MessageBoxIcon.Exclamation,
                                             MessageBoxDefaultButton.Button2)
                If result = DialogResult.No Then
                    ' e6 means the user declined; the drop handlers show no further message.
                    Return "e6"
                End If
            Catch ex As IndexOutOfRangeException
            End Try

            ' A short row in the probe above was caught silently, which is how ordinary water or
            ' barometric files get here.
            Try
                '水位、大気圧チェック
                StrWorks0 = Trim(GIKU_txt_data(0)(1))

                ' Row 0, column 1 holds the model value that is compared against the marker
                ' string.
                If listNo = 0 Then
                    ' A model cell containing RALVONIA-00M marks barometric data. In the water list its
                    ' presence needs confirming; in the barometric list its absence does.
                    If StrWorks0.IndexOf("RALVONIA-00M") <> -1 Then
                        Dim result1 As DialogResult = MessageBox.Show("水圧データでは無いですが、読み込みますか？",
                                                     "確認",
                                                     MessageBoxButtons.YesNo,
                                                     MessageBoxIcon.Exclamation,
                                                     MessageBoxDefaultButton.Button2)
                        If result1 = DialogResult.No Then
                            Return "e6"
                        End If
                    End If
                ElseIf listNo = 1 Then
                    If StrWorks0.IndexOf("RALVONIA-00M") = -1 Then
                        Dim result1 As DialogResult = MessageBox.Show("大気圧データでは無いですが、読み込みますか？",
                                                     "確認",
                                                     MessageBoxButtons.YesNo,
                                                     MessageBoxIcon.Exclamation,
                                                     MessageBoxDefaultButton.Button2)
                        If result1 = DialogResult.No Then
                            ' e7 differs from e6 only in which confirmation was declined; neither
                            ' has a message in the handlers.
                            Return "e7"
                        End If
                    End If
                End If

            Catch ex As IndexOutOfRangeException
                ' Row 0 has no second field, so the model value cannot be read.
                Return "e4"
            End Try
        End If

        Try
            ' Layout anchors: row 0 must be labelled 型番 and row 12 停止の種類, otherwise the column
            ' offsets below would point at the wrong values.
            If Trim(GIKU_txt_data(0)(0)) <> "型番" Or Trim(GIKU_txt_data(12)(0)) <> "停止の種類" Then
                Return "e4"
            End If
            If listNo = 0 Then
                ' Column 1 holds the values: row 1 serial, row 2 the TITEN1 value, row 8 range,
                ' row 9 start time, row 10 stop time.
                W_SER = Trim(GIKU_txt_data(1)(1))
                W_RANGE = Trim(GIKU_txt_data(8)(1))
                W_TITEN1 = Trim(GIKU_txt_data(2)(1))
                W_STA = Trim(GIKU_txt_data(9)(1))
                W_STO = Trim(GIKU_txt_data(10)(1))

                WS = W_SER
                WR = W_RANGE
                T1 = W_TITEN1
                ' A start or stop text that does not convert to DateTime throws
                ' InvalidCastException, which turns into e5.
                T2 = CType(W_STA, DateTime)
                T3 = CType(W_STO, DateTime)
                ' Seconds are dropped, so two files that differ only in seconds get the same name
                ' and hit the overwrite prompt.
                t4 = T2.ToString("yyyy/MM/dd") + " " + T2.ToString("HH:mm")
                t5 = T3.ToString("yyyy/MM/dd") + " " + T3.ToString("HH:mm")
            ElseIf listNo = 1 Then
                A_SER = Trim(GIKU_txt_data(1)(1))
                A_RANGE = Trim(GIKU_txt_data(8)(1))
                A_TITEN1 = Trim(GIKU_txt_data(2)(1))
                A_STA = Trim(GIKU_txt_data(9)(1))
                A_STO = Trim(GIKU_txt_data(10)(1))

                WS = A_SER
                WR = A_RANGE
                T1 = A_TITEN1
                T2 = CType(A_STA, DateTime)
                T3 = CType(A_STO, DateTime)
                t4 = T2.ToString("yyyy/MM/dd") + " " + T2.ToString("HH:mm")
                t5 = T3.ToString("yyyy/MM/dd") + " " + T3.ToString("HH:mm")
            ElseIf listNo = 2 Then
                C_SER = Trim(GIKU_txt_data(1)(1))
                C_RANGE = Trim(GIKU_txt_data(8)(1))
                C_TITEN1 = Trim(GIKU_txt_data(2)(1))
                C_STA = Trim(GIKU_txt_data(9)(1))
                C_STO = Trim(GIKU_txt_data(10)(1))
                ' The second serial comes from row 1, column 9, which only corrected files are
                ' known to have.
                C_SER_2 = Trim(GIKU_txt_data(1)(9))

                ' For corrected files the name part joins two serials, labelled water pressure and
                ' barometric.
                WS = C_SER & "(水圧)-" & C_SER_2 & "(大気圧)"
                WR = C_RANGE
                T1 = C_TITEN1
                T2 = CType(C_STA, DateTime)
                T3 = CType(C_STO, DateTime)
                t4 = T2.ToString("yyyy/MM/dd") + " " + T2.ToString("HH:mm")
                t5 = T3.ToString("yyyy/MM/dd") + " " + T3.ToString("HH:mm")
            End If
        Catch ex As IndexOutOfRangeException
            ' Both a missing field and an unparseable time map to e5, which the handlers show like
            ' e4.
            Return "e5"
        Catch ex As InvalidCastException
            Return "e5"
        End Try

        ' Only these three header-derived parts are sanitized; the time parts are handled
        ' separately below.
        T1 = fncKinsokuFileName(T1)
        WS = fncKinsokuFileName(WS)
        WR = fncKinsokuFileName(WR)

        ' The formatted times always contain / and :, so those are swapped for the same
        ' replacements fncKinsokuFileName would use.
        t4 = t4.Replace("/", "／")
        t4 = t4.Replace(":", "：")
        t5 = t5.Replace("/", "／")
        t5 = t5.Replace(":", "：")

        ' Layout is serial┃range┃TITEN1┃start～stop; serial 123, range 10m, TITEN1 A give
        ' "123┃10m┃A┃" followed by the two times in yyyy／MM／dd HH：mm form.
        strFILE_NAME = WS & "┃" & WR & "┃" & T1 & "┃" & t4 & "～"
        strFILE_NAME = strFILE_NAME & t5

        ' The destination folder is chosen by listNo, matching the list that received the drop.
        If listNo = 0 Then
            PB_PATH = W_PATH
        ElseIf listNo = 1 Then
            PB_PATH = A_PATH
        ElseIf listNo = 2 Then
            PB_PATH = C_PATH
        End If

        ' ファイルコピー
        Try
            ' Copy without overwrite throws IOException when the target exists, which is treated
            ' as a duplicate. Other IO errors also land in that dialog.
            System.IO.File.Copy(fn, PB_PATH & "\" & strFILE_NAME & ".csv")
        Catch ex As System.IO.IOException
            Dim result As DialogResult = MessageBox.Show("同じデータが存在します。上書きしますか？",
                                                         fn,
                                                         MessageBoxButtons.YesNo,
                                                         MessageBoxIcon.Exclamation,
                                                         MessageBoxDefaultButton.Button2)
            If result = DialogResult.Yes Then
                ' After an overwrite the result is e6, so the handler does not add the name to the
                ' list again.
                System.IO.File.Copy(fn, PB_PATH & "\" & strFILE_NAME & ".csv", (True))
                Return "e6"
            Else
                ' Declining leaves the existing copy untouched.
                Return "CANCEL"
            End If
        End Try

        ' TP is a shared field; the caller must read it right after an "OK" result, before the
        ' next file is checked.
        TP = strFILE_NAME

        Return ("OK")

    End Function

    ''' <summary>
    ''' Returns s unchanged if its trimmed form has no forbidden file-name character. Otherwise each
    ''' forbidden character is replaced in turn, and the result comes back trimmed, because
    ''' fncKinsoku2Byte trims.
    ''' </summary>
    Private Function fncKinsokuFileName(ByVal s As String) As String
        Dim bads() As Char = "\/:*?""<>|".ToCharArray()
        If s.Trim.IndexOfAny(bads) >= 0 Then
            '禁則文字の置換（ファイル名 2Byteなし）
            s = fncKinsoku2Byte(s, "\", "￥")
            s = fncKinsoku2Byte(s, "/", "／")
            s = fncKinsoku2Byte(s, ":", "：")
            s = fncKinsoku2Byte(s, "*", "＊")
            s = fncKinsoku2Byte(s, "?", "？")
            ' The double quote is given as ControlChars.Quote and its replacement as a character
            ' code instead of a literal.
            s = fncKinsoku2Byte(s, ControlChars.Quote, Chr(33127))
            s = fncKinsoku2Byte(s, "<", "＜")
            s = fncKinsoku2Byte(s, ">", "＞")
            s = fncKinsoku2Byte(s, "|", "｜")
        End If
        Return s
    End Function

    ''' <summary>
    ''' Replaces every occurrence of kin1 (a single character) with kin2 in the trimmed s, one per
    ''' loop pass. For example, "a:b:c" with ":" becomes "a：b:c" and then "a：b：c", and the third
    ''' pass finds none and exits.
    ''' </summary>
    Private Function fncKinsoku2Byte(ByVal s As String, ByVal kin1 As String, ByVal kin2 As String) As String
        'ファイル名禁則文字

        Dim a As Integer
        Dim sw1 As String
        Dim sw3 As Integer
        Dim sw4 As String

        Dim s1 As String = s.Trim

        ' Empty or all-blank input returns "" without entering the loop.
        If s1.Length = 0 Then Return ""

        Do While 1
            ' An occurrence at index 0 needs no prefix: kin2 followed by the rest of the string.
            If s1.IndexOf(kin1) = 0 Then
                s1 = kin2 & s1.Substring(1, s1.Length - 1)
            ElseIf s1.IndexOf(kin1) <> -1 Then
                sw1 = s1.Substring(0, s1.IndexOf(kin1))
                a = s1.Length - 1
                ' An occurrence at the last index needs no suffix: prefix followed by kin2.
                If a = s1.IndexOf(kin1) Then
                    s1 = sw1 & kin2
                Else
                    ' sw3 is the number of characters after the match. For "a:b:c" at index 1 it
                    ' is 5 - 1 - 1 = 3, so sw4 is "b:c".
                    sw3 = s1.Length - s1.IndexOf(kin1) - 1
                    sw4 = s1.Substring(s1.IndexOf(kin1) + 1, sw3)
                    s1 = sw1 & kin2 & sw4
                End If
            Else
                Exit Do
            End If
        Loop
        ' The trimmed string is returned even when nothing was replaced.
        Return s1

    End Function

End Class
