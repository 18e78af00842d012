Imports System.Windows.Forms.DataVisualization.Charting
Imports QUALEDOR.Tests.Session

''' <summary>One test a job, driven through frmMain as a user drives it.</summary>
<Collection("UI")>
Public Class JobTests

    Private Shared ReadOnly Start As New Date(2026, 1, 1, 10, 0, 0)
    Private Const WaterName As String = "W001┃10m┃川┃2026／01／01 10：00～2026／01／01 10：04"
    Private Const AirName As String = "AIR1┃10m┃屋上┃2026／01／01 09：58～2026／01／01 10：08"

    ''' <summary>Starts the program with one water file and one barometric file stored.</summary>
    Private Shared Function WithStoredFiles() As Session
        Dim s As New Session()
        Directory.CreateDirectory(Storage("Water"))
        Directory.CreateDirectory(Storage("Air"))
        File.Copy(WriteLogger("w.csv", "W001", "川", Start, {100.0, 102.0, 104.0, 103.0, 101.0}, {10.0, 11.0, 12.0, 13.0, 14.0}),
                  Path.Combine(Storage("Water"), WaterName & ".csv"))
        File.Copy(WriteLogger("a.csv", "AIR1", "屋上", Start.AddMinutes(-2), {100.0, 100.5, 101.0, 101.5, 102.0, 102.5}, interval:=2),
                  Path.Combine(Storage("Air"), AirName & ".csv"))
        s.Dispose()
        Return New Session(fresh:=False)
    End Function

    <Fact>
    Public Sub StartFillsListsAndKeepsSettings()
        Run(Sub()
                Using s As New Session()
                    Assert.Empty(s.Form.lstW.Items)
                    Assert.Equal("水圧データ" & vbNewLine & "リストをクリックしてグラフ表示", s.Form.chtW.Titles(0).Text)
                    Assert.Equal("補正後データ" & vbNewLine & "リストをクリックしてグラフ表示", s.Form.chtC.Titles(0).Text)
                End Using
                Dim ini As String = Path.Combine(Application.CommonAppDataPath, "setting.ini")
                Assert.Contains("IniDirectoryRead=C:\", File.ReadAllText(ini))
                File.WriteAllText(ini, "[Setting]" & vbCrLf & "IniDirectoryRead=/data/read/" & vbCrLf & "IniDirectorySave=/data/save/" & vbCrLf)
                Using s As Session = WithStoredFiles()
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
                    Dim corrected As String = WriteLogger("c.csv", "W001", "川", Start, {110.0, 111.0}, airPressures:={100.0, 100.0})
                    Answer(Sub() s.Form.btnAddW.PerformClick(), water)
                    ' The barometric model check asks before taking a file of another model.
                    Dim asked As List(Of String) = Answer(Sub() s.Form.btnAddA.PerformClick(), air, DialogResult.Yes)
                    Assert.Equal("大気圧データでは無いですが、読み込みますか？", asked(1))
                    Answer(Sub() s.Form.btnAddC.PerformClick(), corrected)
                    Dim stored As String = "W001┃10m┃川┃2026／01／01 10：00～2026／01／01 10：01"
                    Assert.Equal({stored}, s.Form.lstW.Items.Cast(Of String)())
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
                    Assert.Equal({"水圧(kPa　abs)", "水温(℃)"}, chart.Series.Select(Function(x) x.Name))
                    Assert.Equal({100.0, 102.0, 104.0, 103.0, 101.0}, chart.Series(0).Points.Select(Function(p) p.YValues(0)))
                    Assert.Equal("01/01" & vbCrLf & "10:00", chart.Series(0).Points(0).AxisLabel)
                    Assert.Equal(AxisType.Secondary, chart.Series(1).YAxisType)
                    ' A tenth of the data range pads each Y axis.
                    Assert.Equal(104.4, chart.ChartAreas(0).AxisY.Maximum, 3)
                    Assert.Equal(99.6, chart.ChartAreas(0).AxisY.Minimum, 3)
                    Assert.Equal(14.4, chart.ChartAreas(0).AxisY2.Maximum, 3)
                    Assert.Equal(1.0, chart.ChartAreas(0).AxisX.Minimum)
                    Assert.Equal(5.0, chart.ChartAreas(0).AxisX.Maximum)
                    Assert.Equal("－水圧データ－　■水位計　製番=W001┃水位レンジ=10m┃地点1=川", chart.Titles(0).Text)
                    Assert.True(s.Form.btnPngSaveW.Enabled)
                End Using
            End Sub)
    End Sub

End Class
