' Sets up the main form for three data groups (water pressure, air pressure and corrected data).
' Each group has a list box, a chart and a row of buttons, and two directory settings are kept in
' an INI file. On load, the form resets the shared per-group flags and creates the data folders
' under the common application data path. It then reads or seeds the INI settings through IniRead
' and IniWrite, fills each list with the .csv names found under its folder, and leaves only the
' Add buttons enabled. Afterwards, P and L key presses switch charts between point and line
' drawing, and closing asks for confirmation.
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.IO
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes Value under Section and Key in setting.ini in the common application data folder
    ''' through WritePrivateProfileString and returns that call's result unchanged. The startup code
    ''' here ignores the result.
    ''' </summary>
    Private Function IniWrite(ByVal Section As String, ByVal Key As String, ByVal Value As String) As Integer
        Dim ret As Integer
        Dim sKey As String = Application.CommonAppDataPath & "\setting.ini"
        ret = WritePrivateProfileString(Section, Key, Value, sKey)
        IniWrite = ret
    End Function
    ''' <summary>
    ''' Reads into a 1024-character space-padded buffer, then returns the text through the ByRef
    ''' Value and the API's result as the function value. Because the default is an empty string, a
    ''' missing key gives an empty Value, which the load code replaces with C:\.
    ''' </summary>
    Private Function IniRead(ByVal Section As String, ByVal Key As String, ByRef Value As String) As Integer
        Dim ret As Integer
        Dim sBuf As String
        Dim sDefault As String = ""
        Dim nBufSize As Integer
        Dim sKey As String
        sBuf = LSet("", 1024)
        nBufSize = Len(sBuf)
        sKey = Application.CommonAppDataPath & "\setting.ini"
        ret = GetPrivateProfileString(Section, Key, sDefault, sBuf, nBufSize, sKey)
        ' Keeps only the text before the first null character. A stored "D:\data" therefore comes
        ' back as those 7 characters rather than the padded buffer.
        Value = sBuf.Substring(0, sBuf.IndexOf(Chr(0)))
        IniRead = ret
    End Function
    ''' <summary>
    ''' No is the default button, so pressing Enter at the prompt keeps the form open. Only an
    ''' explicit Yes lets the close go ahead.
    ''' </summary>
    Private Sub frmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dim dlg As DialogResult
        dlg = MessageBox.Show("終了しますか？", "確認",
                             MessageBoxButtons.YesNo,
                             MessageBoxIcon.Exclamation,
                             MessageBoxDefaultButton.Button2)
        If dlg = DialogResult.No Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' KeyPreview, set in Load, lets the form see these keys even while a list or chart has focus.
    ''' The three checks are independent, so a single key changes every chart whose list has a
    ''' selection. GRAPH_LP records the last mode chosen (True for lines). Keys other than P and L
    ''' change nothing.
    ''' </summary>
    Private Sub frmMain_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        If lstW.SelectedIndex <> -1 Then
            If (CStr(e.KeyChar) = "P" Or CStr(e.KeyChar) = "p") Then
                chtW.Series("水圧(kPa　abs)").ChartType = DataVisualization.Charting.SeriesChartType.FastPoint
                chtW.Series("水温(℃)").ChartType = DataVisualization.Charting.SeriesChartType.FastPoint
                GRAPH_LP = False
            ElseIf (CStr(e.KeyChar) = "L" Or CStr(e.KeyChar) = "l") Then
                chtW.Series("水圧(kPa　abs)").ChartType = DataVisualization.Charting.SeriesChartType.FastLine
                chtW.Series("水温(℃)").ChartType = DataVisualization.Charting.SeriesChartType.FastLine
                GRAPH_LP = True
            End If
        End If
        If lstA.SelectedIndex <> -1 Then
            If (CStr(e.KeyChar) = "P" Or CStr(e.KeyChar) = "p") Then
                chtA.Series("大気圧(kPa　abs)").ChartType = DataVisualization.Charting.SeriesChartType.FastPoint
                chtA.Series("気温(℃)").ChartType = DataVisualization.Charting.SeriesChartType.FastPoint
                GRAPH_LP = False
            ElseIf (CStr(e.KeyChar) = "L" Or CStr(e.KeyChar) = "l") Then
                chtA.Series("大気圧(kPa　abs)").ChartType = DataVisualization.Charting.SeriesChartType.FastLine
                chtA.Series("気温(℃)").ChartType = DataVisualization.Charting.SeriesChartType.FastLine
                GRAPH_LP = True
            End If
        End If
        If lstC.SelectedIndex <> -1 Then
            If (CStr(e.KeyChar) = "P" Or CStr(e.KeyChar) = "p") Then
                chtC.Series("補正後水位(mH2O)").ChartType = DataVisualization.Charting.SeriesChartType.FastPoint
                chtC.Series("水温(℃)").ChartType = DataVisualization.Charting.SeriesChartType.FastPoint
                GRAPH_LP = False
            ElseIf (CStr(e.KeyChar) = "L" Or CStr(e.KeyChar) = "l") Then
                chtC.Series("補正後水位(mH2O)").ChartType = DataVisualization.Charting.SeriesChartType.FastLine
                chtC.Series("水温(℃)").ChartType = DataVisualization.Charting.SeriesChartType.FastLine
                GRAPH_LP = True
            End If
        End If
    End Sub

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = "RALVONIA-GRH02 ■ｸﾞﾗﾌ操作 ﾀﾞﾌﾞﾙｸﾘｯｸ→最大化 P→ﾎﾟｲﾝﾄ表示 L→ﾗｲﾝ表示"
        ' The fixed border and the disabled maximize box keep the window at its designed size.
        FormBorderStyle = FormBorderStyle.FixedSingle

        Me.btnC.Enabled = False
        Me.KeyPreview = True

        ' Line drawing is the starting mode, which matches the FastLine choice the L key makes.
        GRAPH_LP = True
        W_MAX_FG = False
        A_MAX_FG = False
        C_MAX_FG = False

        W_SEL_FG = False
        A_SEL_FG = False
        C_SEL_FG = False

        W_MIGI_CLICK_FG = False
        A_MIGI_CLICK_FG = False
        C_MIGI_CLICK_FG = False

        W_SIZE_CHANGE = False
        A_SIZE_CHANGE = False
        C_SIZE_CHANGE = False

        W_DIREC = False
        A_DIREC = False
        C_DIREC = False

        MaximizeBox = False

        W_BEFORE_INDEX = 100000
        A_BEFORE_INDEX = 100000
        C_BEFORE_INDEX = 100000
        Dim rtn As Integer
        Dim INI_WORK As String
        Dim Files_W As FileInfo()
        Dim Files_A As FileInfo()
        Dim Files_C As FileInfo()
        ' Creates the application data folder and its three subfolders when they are missing.
        ' Without them, the GetFiles calls further down would throw instead of returning an empty
        ' list.
        If Directory.Exists(Application.CommonAppDataPath) = False Then
            Dim di As DirectoryInfo = Directory.CreateDirectory(Application.CommonAppDataPath)
        End If
        If Directory.Exists(Application.CommonAppDataPath & "\Grh_DataWater") = False Then
            Dim di As DirectoryInfo = Directory.CreateDirectory(Application.CommonAppDataPath & "\Grh_DataWater")
        End If
        If Directory.Exists(Application.CommonAppDataPath & "\Grh_DataAir") = False Then
            Dim di As DirectoryInfo = Directory.CreateDirectory(Application.CommonAppDataPath & "\Grh_DataAir")
        End If
        If Directory.Exists(Application.CommonAppDataPath & "\Grh_DataCal") = False Then
            Dim di As DirectoryInfo = Directory.CreateDirectory(Application.CommonAppDataPath & "\Grh_DataCal")
        End If
        W_PATH = Application.CommonAppDataPath & "\Grh_DataWater"
        A_PATH = Application.CommonAppDataPath & "\Grh_DataAir"
        C_PATH = Application.CommonAppDataPath & "\Grh_DataCal"
        INI_WORK = ""
        ' On first run, the INI file is created with both directories set to C:\. Otherwise each
        ' key is read, and a blank or missing value falls back to C:\ before trimming. INI_WORK is
        ' reused, and the second read overwrites it.
        If File.Exists(Application.CommonAppDataPath & "\setting.ini") = False Then
            IniWrite("Setting", "IniDirectoryRead", "C:\")
            IniWrite("Setting", "IniDirectorySave", "C:\")
            INI_DIRECTORY_SAVE = "C:\"
            INI_DIRECTORY_READ = "C:\"
        Else
            rtn = IniRead("Setting", "IniDirectorySave", INI_WORK)
            If INI_WORK = "" Then
                INI_WORK = "C:\"
            End If
            INI_DIRECTORY_SAVE = Trim(INI_WORK)
            rtn = IniRead("Setting", "IniDirectoryRead", INI_WORK)
            If INI_WORK = "" Then
                INI_WORK = "C:\"
            End If
            INI_DIRECTORY_READ = Trim(INI_WORK)

        End If

        ' Each list shows the .csv files found anywhere below its folder, subfolders included,
        ' with ".csv" removed: "site1.csv" appears as "site1". Replace removes every occurrence,
        ' so "a.csv.csv" also shows as "a". Equal names in different subfolders appear twice.
        lstA.Items.Clear()
        lstW.Items.Clear()
        lstC.Items.Clear()
        pgbW.Visible = False
        pgbA.Visible = False
        pgbC.Visible = False
        Dim str As String
        Dim DI_W As New DirectoryInfo(W_PATH)
        Files_W = DI_W.GetFiles("*.csv", SearchOption.AllDirectories)
        For Each foo As FileInfo In Files_W
            str = foo.Name
            lstW.Items.Add(str.Replace(".csv", ""))
        Next foo
        Dim DI_A As New DirectoryInfo(A_PATH)
        Files_A = DI_A.GetFiles("*.csv", SearchOption.AllDirectories)
        For Each foo As FileInfo In Files_A
            str = foo.Name
            lstA.Items.Add(str.Replace(".csv", ""))
        Next foo
        Dim DI_C As New DirectoryInfo(C_PATH)
        Files_C = DI_C.GetFiles("*.csv", SearchOption.AllDirectories)
        For Each foo As FileInfo In Files_C
            str = foo.Name
            lstC.Items.Add(str.Replace(".csv", ""))
        Next foo
        ' Each chart starts empty with a prompt to click a list entry.
        ChartClear(chtW, "水圧データ" & vbNewLine & "リストをクリックしてグラフ表示")
        ChartClear(chtA, "大気圧データ" & vbNewLine & "リストをクリックしてグラフ表示")
        ChartClear(chtC, "補正後データ" & vbNewLine & "リストをクリックしてグラフ表示")

        lblWSer.BackColor = Color.Yellow
        lblASer.BackColor = Color.Yellow
        lblCSer.BackColor = Color.Yellow

        ' Only the Add buttons start enabled. Delete, CSV save, PNG save and Print stay off for
        ' every group, as do btnCofs and btnC.
        btnAddW.Enabled = True
        btnDelW.Enabled = False
        btnCsvSaveW.Enabled = False
        btnPngSaveW.Enabled = False
        btnPrintW.Enabled = False
        btnAddA.Enabled = True
        btnDelA.Enabled = False
        btnCsvSaveA.Enabled = False
        btnPngSaveA.Enabled = False
        btnPrintA.Enabled = False

        btnAddC.Enabled = True
        btnDelC.Enabled = False
        btnCsvSaveC.Enabled = False
        btnPngSaveC.Enabled = False
        btnPrintC.Enabled = False

        btnCofs.Enabled = False

    End Sub

End Class
