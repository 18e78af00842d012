Imports QUALEDOR.Tests.Session

''' <summary>The rules the jobs rest on: file checks, file names, axis limits, correction, offset.</summary>
<Collection("UI")>
Public Class RuleTests

    ''' <summary>
    ''' Every logger below starts from this fixed time, so the stored names and periods the tests
    ''' compare against are known in advance.
    ''' </summary>
    Private Shared ReadOnly Start As New Date(2026, 1, 1, 10, 0, 0)

    <Fact>
    Public Sub FileCheckRefusesOrAsksAsItShould()
        ' Run executes the body on the shared STA thread and rethrows its failure. The Session
        ' opens with its storage removed, and when the Using ends it closes the form, answering
        ' the closing question with Yes.
        Run(Sub()
                Using s As New Session()
                    Dim water As String = WriteLogger("w.csv", "W001", "川", Start, {100.0, 101.0})
                    Dim corrected As String = WriteLogger("c.csv", "W001", "川", Start, {110.0, 111.0}, airPressures:={100.0, 100.0})
                    ' The content is the same as water but the extension is .txt, so only the
                    ' extension check can refuse it.
                    Dim notCsv As String = WriteLogger("w.txt", "W001", "川", Start, {100.0, 101.0})
                    Dim badLabel As String = Path.Combine(Folder, "bad.csv")
                    ' Renames the first header label, so the file fails the format check even
                    ' though everything else is intact.
                    File.WriteAllText(badLabel, File.ReadAllText(water, Text.Encoding.GetEncoding(932)).Replace("型番,", "品番,"), Text.Encoding.GetEncoding(932))
                    Dim shortFile As String = Path.Combine(Folder, "short.csv")
                    ' Keeps 12 of the 13 header rows and no readings, so the file is too short for
                    ' its header.
                    File.WriteAllLines(shortFile, File.ReadAllLines(water, Text.Encoding.GetEncoding(932)).Take(12), Text.Encoding.GetEncoding(932))
                    Dim noStart As String = Path.Combine(Folder, "nostart.csv")
                    ' Empties the start time value but leaves its label in place.
                    File.WriteAllText(noStart, File.ReadAllText(water, Text.Encoding.GetEncoding(932)).Replace("測定開始日時,2026/01/01 10:00:00", "測定開始日時,"), Text.Encoding.GetEncoding(932))

                    ' Each Answer expects exactly one dialog and compares the returned list with
                    ' that dialog's text. Refusals are answered OK and the two questions are
                    ' answered No.
                    Assert.Equal({"拡張子がcsvでは無いです"}, Answer(Sub() Drop(s.Form.lstW, notCsv), DialogResult.OK))
                    Assert.Equal({"補正データでは無いです"}, Answer(Sub() Drop(s.Form.lstC, water), DialogResult.OK))
                    Assert.Equal({"データ形式異常です"}, Answer(Sub() Drop(s.Form.lstW, badLabel), DialogResult.OK))
                    Assert.Equal({"データ形式異常です"}, Answer(Sub() Drop(s.Form.lstW, shortFile), DialogResult.OK))
                    Assert.Equal({"データ形式異常です"}, Answer(Sub() Drop(s.Form.lstW, noStart), DialogResult.OK))
                    ' A plain water file on the barometric list and a corrected file on the water
                    ' list only raise a question. Answering No must leave all three lists empty,
                    ' as checked below.
                    Assert.Equal({"大気圧データでは無いですが、読み込みますか？"}, Answer(Sub() Drop(s.Form.lstA, water), DialogResult.No))
                    Assert.Equal({"補正データですが、読み込みますか？"}, Answer(Sub() Drop(s.Form.lstW, corrected), DialogResult.No))
                    Assert.Empty(s.Form.lstW.Items)
                    Assert.Empty(s.Form.lstA.Items)
                    Assert.Empty(s.Form.lstC.Items)

                    Drop(s.Form.lstW, water)
                    ' Dropping the same file a second time asks whether to overwrite it. Answering
                    ' Yes must replace the item rather than add a second one.
                    Assert.Equal({"同じデータが存在します。上書きしますか？"}, Answer(Sub() Drop(s.Form.lstW, water), DialogResult.Yes))
                    Assert.Equal(1, s.Form.lstW.Items.Count)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub StoredNameReplacesCharactersWindowsRefuses()
        Run(Sub()
                Using s As New Session()
                    ' The site is written as a quoted CSV field, so the doubled quote inside it is
                    ' read back as one quote character.
                    Drop(s.Form.lstW, WriteLogger("w.csv", "W:1", """a/b:c*d?e""""f<g>h|i\j""", Start, {100.0, 101.0}))
                    ' Serial, scale, site and period are joined with ┃. Each character that
                    ' Windows refuses in file names becomes a fullwidth form, the quote becomes
                    ' U+201C and the backslash becomes ￥. The period runs from the first to the
                    ' last reading time.
                    Assert.Equal("W：1┃10m┃a／b：c＊d？e" & ChrW(&H201C) & "f＜g＞h｜i￥j┃2026／01／01 10：00～2026／01／01 10：01", s.Form.lstW.Items(0))
                    ' A single stored file shows that the cleaned name worked as a file name.
                    Assert.Single(Directory.GetFiles(Storage("Water")))
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub FlatReadingsWidenTheAxis()
        Run(Sub()
                Using s As New Session()
                    Drop(s.Form.lstW, WriteLogger("w.csv", "W001", "川", Start, {100.0, 100.0, 100.0}))
                    ClickItem(s.Form.lstW, 0)
                    ' All readings are 100 and the default temperature is 20. With no spread in
                    ' either series, each axis is widened by 0.1 on both sides.
                    Assert.Equal({100.1, 99.9}, {s.Form.chtW.ChartAreas(0).AxisY.Maximum, s.Form.chtW.ChartAreas(0).AxisY.Minimum})
                    Assert.Equal({20.1, 19.9}, {s.Form.chtW.ChartAreas(0).AxisY2.Maximum, s.Form.chtW.ChartAreas(0).AxisY2.Minimum})
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub CorrectionTakesLastFirstOrMatchingBarometricValueByItsPeriod()
        Run(Sub()
                Using s As New Session()
                    Drop(s.Form.lstW, WriteLogger("w.csv", "W001", "川", Start, {110.0, 111.0, 112.0}))
                    ' Each barometric file is of a water model, so the barometric list asks first.
                    Answer(Sub() Drop(s.Form.lstA, WriteLogger("before.csv", "AIR1", "朝", Start.AddHours(-2), {90.0, 91.0, 92.0}, interval:=2)), DialogResult.Yes)
                    ' The file above ends at 10:04, before the water readings, so its last value
                    ' (92) applies. This file starts two hours after the readings, so its first
                    ' value (80) applies.
                    Answer(Sub() Drop(s.Form.lstA, WriteLogger("after.csv", "AIR1", "夜", Start.AddHours(2), {80.0, 81.0, 82.0}, interval:=2)), DialogResult.Yes)
                    ' Ends at 10:09 with more records than the water file has readings, so 10:00 to 10:02 match.
                    Answer(Sub() Drop(s.Form.lstA, WriteLogger("longer.csv", "AIR1", "昼", Start.AddMinutes(-5), Enumerable.Repeat(95.0, 14).Concat({99.0}).ToArray())), DialogResult.Yes)
                    ClickItem(s.Form.lstW, 0)
                    ' All three barometric files share the serial AIR1, so every correction writes
                    ' to this one file name.
                    Dim stored As String = Path.Combine(Storage("Cal"), "W001(水圧)-AIR1(大気圧)┃10m┃川┃2026／01／01 10：00～2026／01／01 10：02.csv")
                    Dim expected As New Dictionary(Of String, String) From {{"朝", "92"}, {"夜", "80"}, {"昼", "95"}}
                    For Each site As String In expected.Keys
                        ' Finds the barometric item by its site rather than by its position in the
                        ' list.
                        ClickItem(s.Form.lstA, s.Form.lstA.Items.Cast(Of String)().ToList().FindIndex(Function(name) name.Contains(site)))
                        ' The first correction creates the file without a dialog. Later
                        ' corrections ask to overwrite it and are answered Yes.
                        Answer(Sub() s.Form.btnC.PerformClick(), If(File.Exists(stored), {CObj(DialogResult.Yes)}, {}))
                        ' Skip(15) passes the 13 header rows, the blank row and the column row.
                        ' Field 5 is the reference pressure column, and every row must take it
                        ' from the selected file.
                        Assert.All(File.ReadAllLines(stored, Text.Encoding.GetEncoding(932)).Skip(15), Sub(line) Assert.Equal(expected(site), line.Split(","c)(5)))
                    Next
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub CorrectionTakesIntervalsInSeconds()
        Run(Sub()
                Using s As New Session()
                    Dim enc As Text.Encoding = Text.Encoding.GetEncoding(932)
                    Dim water As String = WriteLogger("w.csv", "W001", "川", Start, {110.0, 111.0, 112.0})
                    Dim air As String = WriteLogger("a.csv", "AIR1", "屋上", Start, {100.0, 101.0, 102.0})
                    For Each logger As String In {water, air}
                        ' Changes the interval header from 1min to 60sec in both files.
                        File.WriteAllText(logger, File.ReadAllText(logger, enc).Replace(",1min", ",60sec"), enc)
                    Next
                    Drop(s.Form.lstW, water)
                    Answer(Sub() Drop(s.Form.lstA, air), DialogResult.Yes)
                    ClickItem(s.Form.lstW, 0)
                    ClickItem(s.Form.lstA, 0)
                    s.Form.btnC.PerformClick()
                    Dim stored As String = Path.Combine(Storage("Cal"), s.Form.lstC.Items(0) & ".csv")
                    ' Times are written without zero padding. Each reference pressure matches the
                    ' barometric reading of the same minute, which shows that 60sec is read as one
                    ' minute.
                    Assert.Equal({"10:0:0,100", "10:1:0,101", "10:2:0,102"}, File.ReadAllLines(stored, enc).Skip(15).Select(Function(line) line.Split(","c)(2) & "," & line.Split(","c)(5)))
                    ClickItem(s.Form.lstC, 0)
                    Raise(s.Form.chtC, "DoubleClick", EventArgs.Empty)
                    ' After a double-click, the sixth title line carries the whole period, which
                    ' ends at 10:02 only if 60sec spans one minute.
                    Assert.Contains("┃全測定期間=2026／01／01 10：00～2026／01／01 10：02", s.Form.chtC.Titles(0).Text.Split({vbCrLf}, StringSplitOptions.None)(5))
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub OffsetRefusesOutOfRangeAndNonNumbers()
        Run(Sub()
                Using s As New Session()
                    ' A corrected file dropped on the correction list is taken without a question.
                    Drop(s.Form.lstC, WriteLogger("c.csv", "W001", "川", Start, {110.0, 111.0}, airPressures:={100.0, 100.0}))
                    ClickItem(s.Form.lstC, 0)
                    Dim stored As String = Directory.GetFiles(Storage("Cal")).Single()
                    Dim before As String = File.ReadAllText(stored, Text.Encoding.GetEncoding(932))
                    ' The first dialog is the input box that receives the typed value. Index 1 is
                    ' the message that follows it, here refusing 100.5 as outside ±100.
                    Assert.Equal("入力範囲 -100.000～100.000 mH2Oで再度設定してください", Answer(Sub() s.Form.btnCofs.PerformClick(), "100.5", DialogResult.OK)(1))
                    Assert.Equal("数値を入力してください", Answer(Sub() s.Form.btnCofs.PerformClick(), "abc", DialogResult.OK)(1))
                    ' Refused offsets must leave the text of the stored file unchanged.
                    Assert.Equal(before, File.ReadAllText(stored, Text.Encoding.GetEncoding(932)))
                    ' For the first point, (110 − 100) × 0.10197 = 1.0197, the same formula the
                    ' logger's level column carries, so no offset was applied.
                    Assert.Equal(10 * 0.10197, s.Form.chtC.Series(0).Points(0).YValues(0), 4)
                End Using
            End Sub)
    End Sub

End Class
