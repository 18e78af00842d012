Imports System.Windows.Forms.DataVisualization.Charting
Imports QUALEDOR.Tests.Session

''' <summary>One test a job, driven through frmMain as a user drives it.</summary>
<Collection("UI")>
Public Class JobTests

    ''' <summary>
    ''' Base time of every logger file the tests write; the expected names and periods below are
    ''' counted in minutes from it.
    ''' </summary>
    Private Shared ReadOnly Start As New Date(2026, 1, 1, 10, 0, 0)
    ''' <summary>
    ''' Stored water file name as the program builds it: serial, level range, site and measurement
    ''' span joined by ┃, with full-width digits in the span. Five readings a minute apart from
    ''' Start give the four-minute span.
    ''' </summary>
    Private Const WaterName As String = "W001┃10m┃川┃2026／01／01 10：00～2026／01／01 10：04"
    ''' <summary>
    ''' Six barometric readings two minutes apart, starting two minutes before Start, give a
    ''' ten-minute span that reaches past the water period on both sides.
    ''' </summary>
    Private Const AirName As String = "AIR1┃10m┃屋上┃2026／01／01 09：58～2026／01／01 10：08"

    ''' <summary>Starts the program with one water file and one barometric file stored.</summary>
    Private Shared Function WithStoredFiles() As Session
        Dim s As New Session()
        Directory.CreateDirectory(Storage("Water"))
        Directory.CreateDirectory(Storage("Air"))
        ' Five pressures and five temperatures, each spanning a range of 4; later tests check axis
        ' limits padded from these ranges.
        File.Copy(WriteLogger("w.csv", "W001", "川", Start, {100.0, 102.0, 104.0, 103.0, 101.0}, {10.0, 11.0, 12.0, 13.0, 14.0}),
                  Path.Combine(Storage("Water"), WaterName & ".csv"))
        ' Barometric readings fall every two minutes, so odd water minutes sit midway between two
        ' of them, which the correction test relies on.
        File.Copy(WriteLogger("a.csv", "AIR1", "屋上", Start.AddMinutes(-2), {100.0, 100.5, 101.0, 101.5, 102.0, 102.5}, interval:=2),
                  Path.Combine(Storage("Air"), AirName & ".csv"))
        ' The first session is closed and the program restarted with fresh:=False over the copied
        ' files, so the lists have to be filled at start-up rather than by an Add.
        s.Dispose()
        Return New Session(fresh:=False)
    End Function

    <Fact>
    Public Sub StartFillsListsAndKeepsSettings()
        Run(Sub()
                Using s As New Session()
                    Assert.Empty(s.Form.lstW.Items)
                    ' Before any file is chosen, each chart title tells the user to click the
                    ' list.
                    Assert.Equal("水圧データ" & vbNewLine & "リストをクリックしてグラフ表示", s.Form.chtW.Titles(0).Text)
                    Assert.Equal("補正後データ" & vbNewLine & "リストをクリックしてグラフ表示", s.Form.chtC.Titles(0).Text)
                End Using
                ' The settings file sits under the common application data folder; after a first
                ' run its read folder is the drive root.
                Dim ini As String = Path.Combine(Application.CommonAppDataPath, "setting.ini")
                Assert.Contains("IniDirectoryRead=C:\", File.ReadAllText(ini))
                Using s As Session = WithStoredFiles()
                    ' Stored files appear in the lists by name, without the .csv extension.
                    Assert.Equal({WaterName}, s.Form.lstW.Items.Cast(Of String)())
                    Assert.Equal({AirName}, s.Form.lstA.Items.Cast(Of String)())
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub AddCopiesAndListsEachKind()
        Run(Sub()
                Using s As New Session()
                    Dim water As String = WriteLogger("w.csv", "W001", "川", Start, {100.0, 101.0})
                    Dim air As String = WriteLogger("a.csv", "AIR1", "屋上", Start, {100.0, 100.0})
                    ' This file also carries barometric pressures; the corrected list names it
                    ' after both serials.
                    Dim corrected As String = WriteLogger("c.csv", "W001", "川", Start, {110.0, 111.0}, airPressures:={100.0, 100.0})
                    Answer(Sub() s.Form.btnAddW.PerformClick(), water)
                    ' The barometric model check asks before taking a file of another model.
                    Dim asked As List(Of String) = Answer(Sub() s.Form.btnAddA.PerformClick(), air, DialogResult.Yes)
                    Assert.Equal("大気圧データでは無いですが、読み込みますか？", asked(1))
                    Answer(Sub() s.Form.btnAddC.PerformClick(), corrected)
                    ' Two readings a minute apart give a one-minute span in the stored name.
                    Dim stored As String = "W001┃10m┃川┃2026／01／01 10：00～2026／01／01 10：01"
                    Assert.Equal({stored}, s.Form.lstW.Items.Cast(Of String)())
                    ' The stored copy is byte for byte the file that was added.
                    Assert.Equal(File.ReadAllBytes(water), File.ReadAllBytes(Path.Combine(Storage("Water"), stored & ".csv")))
                    Assert.Equal("AIR1┃10m┃屋上┃2026／01／01 10：00～2026／01／01 10：01", s.Form.lstA.Items(0))
                    Assert.Equal("W001(水圧)-AIR1(大気圧)┃10m┃川┃2026／01／01 10：00～2026／01／01 10：01", s.Form.lstC.Items(0))
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub ClickingStoredFileChartsIt()
        Run(Sub()
                Using s As Session = WithStoredFiles()
                    ClickItem(s.Form.lstW, 0)
                    Dim chart As Chart = s.Form.chtW
                    ' Pressure and temperature become two series, the temperature one on the
                    ' secondary Y axis.
                    Assert.Equal({"水圧(kPa　abs)", "水温(℃)"}, chart.Series.Select(Function(x) x.Name))
                    Assert.Equal({100.0, 102.0, 104.0, 103.0, 101.0}, chart.Series(0).Points.Select(Function(p) p.YValues(0)))
                    ' Each X label holds month/day and time on two lines, while X itself is the
                    ' point number.
                    Assert.Equal("01/01" & vbCrLf & "10:00", chart.Series(0).Points(0).AxisLabel)
                    Assert.Equal(AxisType.Secondary, chart.Series(1).YAxisType)
                    ' A tenth of the data range pads each Y axis.
                    Assert.Equal(104.4, chart.ChartAreas(0).AxisY.Maximum, 3)
                    Assert.Equal(99.6, chart.ChartAreas(0).AxisY.Minimum, 3)
                    Assert.Equal(14.4, chart.ChartAreas(0).AxisY2.Maximum, 3)
                    ' X limits are the first and last point numbers, 1 and 5 for five readings,
                    ' not times.
                    Assert.Equal(1.0, chart.ChartAreas(0).AxisX.Minimum)
                    Assert.Equal(5.0, chart.ChartAreas(0).AxisX.Maximum)
                    ' At normal size the title stays on one line, its parts joined by full-width
                    ' spaces.
                    Assert.Equal("－水圧データ－　■水位計　製番=W001┃水位レンジ=10m┃地点1=川", chart.Titles(0).Text)
                    ' The PNG button is expected to be enabled once a chart is shown.
                    Assert.True(s.Form.btnPngSaveW.Enabled)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub DroppingFilesOnListAddsThem()
        Run(Sub()
                Using s As New Session()
                    Dim water As String = WriteLogger("w.csv", "W001", "川", Start, {100.0, 101.0})
                    Drop(s.Form.lstW, water)
                    Assert.Equal({"W001┃10m┃川┃2026／01／01 10：00～2026／01／01 10：01"}, s.Form.lstW.Items.Cast(Of String)())
                    Assert.Contains("IniDirectoryRead=" & Folder & "\", File.ReadAllText(Path.Combine(Application.CommonAppDataPath, "setting.ini")))
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub PAndLSwitchPointsAndLinesWithListFocused()
        Run(Sub()
                Using s As Session = WithStoredFiles()
                    ClickItem(s.Form.lstW, 0)
                    ' An upper-case P and a lower-case l are sent, so the keys work in either
                    ' case. Each key changes every series and leaves the list selection where it
                    ' was.
                    TypeKey(s.Form.lstW, "P"c)
                    Assert.Equal(SeriesChartType.FastPoint, s.Form.chtW.Series(0).ChartType)
                    Assert.Equal(SeriesChartType.FastPoint, s.Form.chtW.Series(1).ChartType)
                    Assert.Equal(0, s.Form.lstW.SelectedIndex)
                    TypeKey(s.Form.lstW, "l"c)
                    Assert.Equal(SeriesChartType.FastLine, s.Form.chtW.Series(0).ChartType)
                    Assert.Equal(0, s.Form.lstW.SelectedIndex)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub DoubleClickMaximizesAndRestoresChart()
        Run(Sub()
                Using s As Session = WithStoredFiles()
                    ClickItem(s.Form.lstW, 0)
                    ' The first double-click fills the form with the chart, spreads the title over
                    ' several lines and makes the form sizable.
                    Raise(s.Form.chtW, "DoubleClick", EventArgs.Empty)
                    Assert.Equal(DockStyle.Fill, s.Form.chtW.Dock)
                    Assert.StartsWith("－水圧データ－" & vbCrLf & vbCrLf & "■水位計", s.Form.chtW.Titles(0).Text)
                    Assert.Equal(FormBorderStyle.Sizable, s.Form.FormBorderStyle)
                    Raise(s.Form.chtW, "DoubleClick", EventArgs.Empty)
                    ' The second double-click puts back the chart's size, the group box's position
                    ' and the one-line title of the normal layout.
                    Assert.Equal(DockStyle.None, s.Form.chtW.Dock)
                    Assert.Equal(New Size(517, 150), s.Form.chtW.Size)
                    Assert.Equal(New Point(853, 25), s.Form.gpbW.Location)
                    Assert.Equal("－水圧データ－　■水位計　製番=W001┃水位レンジ=10m┃地点1=川", s.Form.chtW.Titles(0).Text)
                End Using
            End Sub)
    End Sub

    ''' <summary>The first pixel of the plot area at or past an X value.</summary>
    Private Shared Function PixelOf(chart As Chart, value As Double) As Integer
        Dim x As Integer = 0
        ' Steps one pixel at a time from the left edge and stops at the first pixel whose axis
        ' value reaches the target; this needs values that grow with x, as on an axis drawn left
        ' to right.
        Do While chart.ChartAreas(0).AxisX.PixelPositionToValue(x) < value
            x += 1
        Loop
        Return x
    End Function

    <Fact>
    Public Sub MaximizedChartZoomsResetsAndReadsOut()
        Run(Sub()
                Using s As Session = WithStoredFiles()
                    Dim chart As Chart = s.Form.chtW
                    ClickItem(s.Form.lstW, 0)
                    Raise(chart, "DoubleClick", EventArgs.Empty)
                    ' A release with no press before it comes first; the zoom below must still
                    ' take its range only from the press and release that follow.
                    Mouse(chart, "MouseUp", MouseButtons.Left, 10, 10)
                    ' Pressing at point 2 and releasing at point 4 zooms X to 2..4.
                    Mouse(chart, "MouseDown", MouseButtons.Left, PixelOf(chart, 2), 100)
                    Mouse(chart, "MouseUp", MouseButtons.Left, PixelOf(chart, 4), 100)
                    Assert.Equal({2.0, 4.0}, {chart.ChartAreas(0).AxisX.Minimum, chart.ChartAreas(0).AxisX.Maximum})
                    ' Points 2 to 4 were read one and three minutes after Start, and three points
                    ' are shown.
                    Assert.Contains("測定期間=2026／01／01 10：01～2026／01／01 10：03" & vbCrLf, chart.Titles(0).Text)
                    Assert.Contains("表示データー数=3┃", chart.Titles(0).Text)
                    ' Shown pressures 102, 104 and 103 span 2, so a tenth is 0.2, giving limits
                    ' 104.2 and 101.8, compared exactly here.
                    Assert.Equal({104.2, 101.8}, {chart.ChartAreas(0).AxisY.Maximum, chart.ChartAreas(0).AxisY.Minimum})
                    Mouse(chart, "MouseMove", MouseButtons.None, PixelOf(chart, 3), 100)
                    ' Hovering at point 3 puts its time, pressure and temperature, to three
                    ' decimals, at the end of the form caption.
                    Assert.EndsWith("■01/01 10:02 104.000kPa 12.000℃", s.Form.Text)
                    ' A right-button press and release restore the full view: X back to 1..5, Y to
                    ' the padding of all the data, and the title shows the whole measurement
                    ' period.
                    Mouse(chart, "MouseDown", MouseButtons.Right, 10, 10)
                    Mouse(chart, "MouseUp", MouseButtons.Right, 10, 10)
                    Assert.Equal({1.0, 5.0}, {chart.ChartAreas(0).AxisX.Minimum, chart.ChartAreas(0).AxisX.Maximum})
                    Assert.Equal({104.4, 99.6}, {chart.ChartAreas(0).AxisY.Maximum, chart.ChartAreas(0).AxisY.Minimum})
                    Assert.Contains("全測定期間=2026／01／01 10：00～2026／01／01 10：04", chart.Titles(0).Text)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub ListTooltipShowsItemUnderMouse()
        Run(Sub()
                Using s As Session = WithStoredFiles()
                    ' The mouse is moved a few pixels inside the first item's rectangle, so the
                    ' tooltip must name that item.
                    Dim item As Rectangle = s.Form.lstW.GetItemRectangle(0)
                    Mouse(s.Form.lstW, "MouseMove", MouseButtons.None, item.X + 5, item.Y + 3)
                    Assert.Equal(WaterName, s.Form.ToolTip1.GetToolTip(s.Form.lstW))
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub HeaderLabelSortsListAndSelectionFollows()
        Run(Sub()
                Using s As Session = WithStoredFiles()
                    ' A second barometric file is stored and added to the list by hand, with
                    ' serial AIR2 beside the existing AIR1.
                    Dim other As String = "AIR2┃10m┃山┃2026／01／01 09：58～2026／01／01 10：08"
                    File.Copy(WriteLogger("a2.csv", "AIR2", "山", Start.AddMinutes(-2), {90.0, 91.0, 92.0, 93.0, 94.0, 95.0}, interval:=2),
                              Path.Combine(Storage("Air"), other & ".csv"))
                    s.Form.lstA.Items.Add(other)
                    ' The first click on the serial header puts AIR2 ahead of AIR1. The clicked
                    ' header turns yellow and the range header goes back to the normal control
                    ' color.
                    Raise(s.Form.lblASer, "Click", EventArgs.Empty)
                    Assert.Equal({other, AirName}, s.Form.lstA.Items.Cast(Of String)())
                    Assert.Equal(Color.Yellow, s.Form.lblASer.BackColor)
                    Assert.Equal(SystemColors.Control, s.Form.lblARange.BackColor)
                    ' AIR1 is selected at index 1. After the second click reverses the order it
                    ' sits at index 0 and must still be the selected item.
                    ClickItem(s.Form.lstA, 1)
                    Raise(s.Form.lblASer, "Click", EventArgs.Empty)
                    Assert.Equal({AirName, other}, s.Form.lstA.Items.Cast(Of String)())
                    Assert.Equal(AirName, s.Form.lstA.SelectedItem)
                    ' Clicking index 1 must now chart the file at that position, AIR2.
                    ClickItem(s.Form.lstA, 1)
                    Assert.Contains("製番=AIR2", s.Form.chtA.Titles(0).Text)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub DeleteRemovesStoredFileAfterConfirming()
        Run(Sub()
                Using s As Session = WithStoredFiles()
                    ClickItem(s.Form.lstW, 0)
                    ' Only Yes is supplied here; the first prompt is the deletion question naming
                    ' the file.
                    Dim asked As List(Of String) = Answer(Sub() s.Form.btnDelW.PerformClick(), DialogResult.Yes)
                    Assert.Equal(WaterName & "を削除しますか？", asked(0))
                    Assert.False(File.Exists(Path.Combine(Storage("Water"), WaterName & ".csv")))
                    Assert.Empty(s.Form.lstW.Items)
                    ' Deleting also clears the chart's series and puts back the click-the-list
                    ' title.
                    Assert.Empty(s.Form.chtW.Series)
                    Assert.Equal("水圧データ" & vbCrLf & "リストをクリックしてグラフ表示", s.Form.chtW.Titles(0).Text)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub CsvSaveCopiesAndExtendsCorrectedDataOnce()
        Run(Sub()
                Using s As Session = WithStoredFiles()
                    ClickItem(s.Form.lstW, 0)
                    Dim target As String = Path.Combine(Folder, "copy.csv")
                    ' The save dialog is expected to propose the stored name with .csv, and the
                    ' saved copy must equal the stored file byte for byte.
                    Assert.Equal({WaterName & ".csv"}, Answer(Sub() s.Form.btnCsvSaveW.PerformClick(), target))
                    Assert.Equal(File.ReadAllBytes(Path.Combine(Storage("Water"), WaterName & ".csv")), File.ReadAllBytes(target))

                    Directory.CreateDirectory(Storage("Cal"))
                    Dim stored As String = Path.Combine(Storage("Cal"), "c.csv")
                    ' A corrected file is put straight into storage and its name, without
                    ' extension, added to the list without going through Add.
                    File.Copy(WriteLogger("c.csv", "W001", "川", Start, {110.0, 111.0}, airPressures:={100.0, 100.0}), stored)
                    s.Form.lstC.Items.Add("c")
                    ClickItem(s.Form.lstC, 0)
                    Dim first As String = Path.Combine(Folder, "c1.csv")
                    Answer(Sub() s.Form.btnCsvSaveC.PerformClick(), first)
                    ' Saved CSV text is read in code page 932 (Shift JIS).
                    Dim lines As String() = File.ReadAllLines(first, Text.Encoding.GetEncoding(932))
                    ' The first save extends the corrected file. The header gains an offset
                    ' column, and the second line ends with AIR1 and an offset of 0. Each data row
                    ' gains a formula adding column G of its own spreadsheet row to cell L2;
                    ' lines(15) is spreadsheet row 16.
                    Assert.StartsWith("型番,WL-100,,,,,,,型番,WL-100,,", lines(0))
                    Assert.EndsWith("水位オフセット(mH2O)", lines(0))
                    Assert.EndsWith(",製番,AIR1,,0", lines(1))
                    Assert.EndsWith(",基準大気圧,補正後水位,補正後水位 + 水位オフセット[mH2O]", lines(14))
                    Assert.EndsWith(",=G16+L2", lines(15))
                    Assert.EndsWith(",=G17+L2", lines(16))
                    ' The extended output is copied back over the stored file and saved again.
                    ' Identical lines show that an extended file is not extended a second time.
                    File.Copy(first, stored, True)
                    Dim second As String = Path.Combine(Folder, "c2.csv")
                    Answer(Sub() s.Form.btnCsvSaveC.PerformClick(), second)
                    Assert.Equal(lines, File.ReadAllLines(second, Text.Encoding.GetEncoding(932)))
                    ' A read-only target gets the message, not an unhandled error.
                    Lock(second)
                    ' Selecting the barometric item gives the air save button a file, so all three
                    ' buttons reach the locked target.
                    ClickItem(s.Form.lstA, 0)
                    For Each button As Button In {s.Form.btnCsvSaveW, s.Form.btnCsvSaveA, s.Form.btnCsvSaveC}
                        ' Each button gets the locked path and two OKs, and the open-file message
                        ' must be among the prompts shown.
                        Assert.Contains("ファイルが開かれています。ファイルを閉じて、再度「Csv保存」を行って下さい。", Answer(Sub() button.PerformClick(), second, DialogResult.OK, DialogResult.OK))
                    Next
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub PngSaveWritesChartPicture()
        Run(Sub()
                Using s As Session = WithStoredFiles()
                    ClickItem(s.Form.lstW, 0)
                    ' The size is kept to check that the save leaves the on-screen chart as it
                    ' was.
                    Dim shown As Size = s.Form.chtW.Size
                    Dim target As String = Path.Combine(Folder, "chart.png")
                    Answer(Sub() s.Form.btnPngSaveW.PerformClick(), target)
                    Using picture As New Bitmap(target)
                        ' The picture is 1000 by 600, whatever size the chart has on screen.
                        Assert.Equal(New Size(1000, 600), picture.Size)
                        Dim blue As Integer = 0
                        ' Every second pixel in each direction is sampled, 500 by 300 points; more
                        ' than 100 pure blue ones are taken as the drawn pressure series.
                        For x As Integer = 0 To 999 Step 2
                            For y As Integer = 0 To 599 Step 2
                                If picture.GetPixel(x, y).ToArgb() = Color.Blue.ToArgb() Then blue += 1
                            Next
                        Next
                        Assert.True(blue > 100, "the pressure series is drawn")
                    End Using
                    Assert.Equal(shown, s.Form.chtW.Size)
                    Assert.True(s.Form.chtW.Visible)
                    Assert.StartsWith("－水圧データ－　■水位計", s.Form.chtW.Titles(0).Text)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub PrintSendsChartToPrinter()
        Run(Sub()
                Using s As Session = WithStoredFiles()
                    ' The printer is expected to write PDF files into a PDF folder under the user
                    ' profile; the folder is created in case it is not there yet.
                    Dim outbox As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
                    Directory.CreateDirectory(outbox)
                    ' One second of slack allows for file times coarser than the clock.
                    Dim before As Date = Date.Now.AddSeconds(-1)
                    ClickItem(s.Form.lstW, 0)
                    Answer(Sub() s.Form.btnPrintW.PerformClick(), DialogResult.OK)
                    Dim printout As String = Nothing
                    ' Polls up to 60 times, half a second apart, for a PDF written since the print
                    ' began.
                    For wait As Integer = 1 To 60
                        printout = Directory.GetFiles(outbox, "*.pdf").FirstOrDefault(Function(f) File.GetLastWriteTime(f) >= before)
                        If printout IsNot Nothing Then Exit For
                        Threading.Thread.Sleep(500)
                    Next
                    Assert.NotNull(printout)
                    ' Waits a further second so the file is complete before its bytes are read.
                    Threading.Thread.Sleep(1000)
                    ' The PDF must hold an RGB image of 1000 by 600, the same size as the saved
                    ' PNG.
                    Assert.Contains("/Subtype/Image" & vbLf & "/ColorSpace/DeviceRGB" & vbLf & "/Width 1000" & vbLf & "/Height 600", Text.Encoding.ASCII.GetString(File.ReadAllBytes(printout)))
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub CorrectionWritesCorrectedFileWithNearestBarometricValue()
        Run(Sub()
                Using s As Session = WithStoredFiles()
                    ClickItem(s.Form.lstW, 0)
                    ClickItem(s.Form.lstA, 0)
                    ' With one water item and one barometric item selected, the correction button
                    ' names both serials.
                    Assert.Equal("水位計W001を大気圧計AIR1で補正する", s.Form.btnC.Text)
                    s.Form.btnC.PerformClick()
                    Dim name As String = "W001(水圧)-AIR1(大気圧)┃10m┃川┃2026／01／01 10：00～2026／01／01 10：04"
                    Assert.Equal({name}, s.Form.lstC.Items.Cast(Of String)())
                    Dim lines As String() = File.ReadAllLines(Path.Combine(Storage("Cal"), name & ".csv"), Text.Encoding.GetEncoding(932))
                    Assert.Equal("製番,W001,,,,,,,製番,AIR1", lines(1))
                    ' Column 5 of each data row holds the barometric value nearest in time. Water
                    ' is read each minute from Start, barometric every two minutes from two
                    ' minutes before. Minute 0 takes 100.5. Minute 1, midway between 100.5 and
                    ' 101, takes 101, and minute 3 takes 101.5, so a tie goes to the later
                    ' reading.
                    Assert.Equal({"100.5", "101", "101", "101.5", "101.5"}, lines.Skip(15).Select(Function(l) l.Split(","c)(5)))
                    ' The second data row holds number 2, its time with unpadded fields,
                    ' temperature 11, pressure 102 and barometric 101. Its formula for spreadsheet
                    ' row 17 multiplies the difference by 0.10197.
                    Assert.Equal("2,2026/1/1,10:1:0,11,102,101,=(E17-F17)*0.10197", lines(16))
                    ClickItem(s.Form.lstC, 0)
                    ' Charting the corrected file gives (102 - 101) * 0.10197 for the second
                    ' point, to four decimals.
                    Assert.Equal((102.0 - 101.0) * 0.10197, s.Form.chtC.Series(0).Points(1).YValues(0), 4)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub OffsetShiftsLevelTitleAndHeader()
        Run(Sub()
                Using s As New Session()
                    Directory.CreateDirectory(Storage("Cal"))
                    Dim stored As String = Path.Combine(Storage("Cal"), "c.csv")
                    File.Copy(WriteLogger("c.csv", "W001", "川", Start, {110.0, 111.0}, airPressures:={100.0, 100.0}), stored)
                    s.Form.lstC.Items.Add("c")
                    ClickItem(s.Form.lstC, 0)
                    ' The offset is typed as 0.5 and confirmed; the second prompt asks whether to
                    ' shift the level by it.
                    Dim asked As List(Of String) = Answer(Sub() s.Form.btnCofs.PerformClick(), "0.5", DialogResult.Yes)
                    Assert.Equal("水位を0.5mH2Oオフセットしますか？", asked(1))
                    ' The levels are (110 - 100) * 0.10197 and (111 - 100) * 0.10197, each plus
                    ' the 0.5 offset.
                    Assert.Equal(10 * 0.10197 + 0.5, s.Form.chtC.Series(0).Points(0).YValues(0), 4)
                    Assert.Equal(11 * 0.10197 + 0.5, s.Form.chtC.Series(0).Points(1).YValues(0), 4)
                    ' The offset is also written at the end of the stored file's second line.
                    Assert.EndsWith(",,0.5", File.ReadAllLines(stored, Text.Encoding.GetEncoding(932))(1))
                    Raise(s.Form.chtC, "DoubleClick", EventArgs.Empty)
                    ' When maximized, the title starts with the software offset, shown to three
                    ' decimals.
                    Assert.StartsWith("－補正データ－　ｿﾌﾄｳｪｱ水位ｵﾌｾｯﾄ=0.500mH2O", s.Form.chtC.Titles(0).Text)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub CombineWritesOneMinuteTableOfSelectedFiles()
        Run(Sub()
                Using s As New Session()
                    Dim lists As ListBox() = {s.Form.lstW, s.Form.lstA, s.Form.lstC}
                    For Each kind As String In {"Water", "Air", "Cal"}
                        Directory.CreateDirectory(Storage(kind))
                        ' Each kind gets three files. The i-th starts i minutes after Start, with
                        ' pressures 100 + i and 110 + i and temperatures 5 + i and 6 + i; only the
                        ' corrected ones carry barometric values.
                        For i As Integer = 0 To 2
                            File.Copy(WriteLogger("f.csv", "S" & i, "site" & i, Start.AddMinutes(i), {100.0 + i, 110.0 + i}, {5.0 + i, 6.0 + i},
                                                  airPressures:=If(kind = "Cal", {100.0, 100.0}, Nothing)), Path.Combine(Storage(kind), "f" & i & ".csv"), True)
                        Next
                    Next
                    For Each list As ListBox In lists
                        ' List names match the stored files without extension, and all three items
                        ' are selected together.
                        list.Items.AddRange({"f0", "f1", "f2"})
                        For i As Integer = 0 To 2
                            ClickItem(list, i, addToSelection:=True)
                        Next
                    Next
                    Assert.True(s.Form.btnPutTogetherW.Visible)
                    Dim target As String = Path.Combine(Folder, "w.csv")
                    ' The proposed name joins the kind, the chosen value and the serials of the
                    ' selected files.
                    Assert.Equal({"水圧データ(水圧)_ser_S0,S1,S2.csv"}, Answer(Sub() s.Form.btnPutTogetherW.PerformClick(), target))
                    ' There is one row per minute from the earliest reading to the latest and one
                    ' column per file in list order. A file with no reading at a minute leaves its
                    ' cell empty, and every row ends with a comma.
                    Assert.Equal({"測定日時,f0,f1,f2,",
                                  "2026/01/01 10:00:00,100,,,",
                                  "2026/01/01 10:01:00,110,101,,",
                                  "2026/01/01 10:02:00,,111,102,",
                                  "2026/01/01 10:03:00,,,112,"}, File.ReadAllLines(target, Text.Encoding.GetEncoding(932)))
                    ' With this option checked the air table holds temperatures, as its proposed
                    ' name shows: one minute after Start, f0 read 6 and f1 read its first value,
                    ' 6.
                    s.Form.rdbTogetherOA.Checked = True
                    Assert.Equal({"大気圧データ(温度)_ser_S0,S1,S2.csv"}, Answer(Sub() s.Form.btnPutTogetherA.PerformClick(), target & "a"))
                    Assert.Equal("2026/01/01 10:01:00,6,6,,", File.ReadAllLines(target & "a")(2))
                    Answer(Sub() s.Form.btnPutTogetherC.PerformClick(), target & "c")
                    ' Corrected values are levels: one minute after Start, f0 gives (110 - 100) *
                    ' 0.10197 and f1 gives (101 - 100) * 0.10197, formatted by CStr.
                    Assert.Equal("2026/01/01 10:01:00," & CStr(10 * 0.10197) & "," & CStr(1 * 0.10197) & ",,", File.ReadAllLines(target & "c")(2))
                    ' A read-only target is refused with a message, and the button can be pressed again.
                    Dim locked As String = Path.Combine(Folder, "locked.csv")
                    File.WriteAllText(locked, "")
                    Lock(locked)
                    For Each button As Button In {s.Form.btnPutTogetherW, s.Form.btnPutTogetherA, s.Form.btnPutTogetherC}
                        Assert.Contains("ファイルが開かれているか、読取専用になっている為、保存できません。", Answer(Sub() button.PerformClick(), locked, DialogResult.OK, DialogResult.OK))
                        Assert.True(button.Enabled)
                    Next
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub ClosingAsksFirst()
        Run(Sub()
                Using s As New Session()
                    ' Answering No to the quit prompt must leave the form open and shown.
                    Assert.Equal({"終了しますか？"}, Answer(Sub() s.Form.Close(), DialogResult.No))
                    Assert.False(s.Form.IsDisposed)
                    Assert.True(s.Form.Visible)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub DialogFoldersAreRememberedAcrossStarts()
        Run(Sub()
                Dim saves As String = Path.Combine(Folder, "saves")
                Using s As Session = WithStoredFiles()
                    Directory.CreateDirectory(saves)
                    ClickItem(s.Form.lstW, 0)
                    ' The first session saves into a new folder, which the program is expected to
                    ' remember.
                    Answer(Sub() s.Form.btnCsvSaveW.PerformClick(), Path.Combine(saves, "first.csv"))
                End Using
                Using s As New Session(fresh:=False)
                    ClickItem(s.Form.lstW, 0)
                    ' After the restart only a bare file name is given. The file must land in the
                    ' folder used before, so the save dialog's folder has to survive the restart.
                    Answer(Sub() s.Form.btnCsvSaveW.PerformClick(), "second.csv")
                    Assert.True(File.Exists(Path.Combine(saves, "second.csv")))
                End Using
            End Sub)
    End Sub

End Class
