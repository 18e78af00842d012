' Holds the state for three parallel data groups, W, A and C, each tied to its own folder path.
' Each group has fixed-size Single and DateTime sample arrays, min/max values, header strings, a
' DataSet/DataTable pair and a selection count with an index array. Win32 INI-file functions are
' declared for reading and writing settings. The constructor runs InitializeComponent, and Dispose
' releases the component container before the base form.
Imports System
Imports System.Drawing.Printing
Imports System.Drawing.Icon
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Kept as a String so that a leading zero such as the one in "02" is preserved, which a
    ''' numeric type would drop.
    ''' </summary>
    Private Const PG_VER As String = "02"             ''プログラムVer

    ''' <summary>
    ''' Container for designer components. Dispose releases it only when it is not Nothing.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents means handlers declared with a Handles clause on these fields attach when a
    ''' control is assigned to the field and detach from the old control when the field is
    ''' reassigned.
    ''' </summary>
    Friend WithEvents rdbTogetherWC As System.Windows.Forms.RadioButton
    Friend WithEvents rdbTogetherOA As System.Windows.Forms.RadioButton
    Friend WithEvents rdbTogetherWA As System.Windows.Forms.RadioButton
    Friend WithEvents btnPutTogetherA As System.Windows.Forms.Button
    Friend WithEvents rdbTogetherOW As System.Windows.Forms.RadioButton
    Friend WithEvents rdbTogetherWW As System.Windows.Forms.RadioButton
    Friend WithEvents btnPutTogetherW As System.Windows.Forms.Button

    ''' <summary>
    ''' These are instance fields rather than constants, so each absolute folder path can be
    ''' reassigned at runtime before it is used.
    ''' </summary>
    Private W_PATH As String = "C:\ProgramData\altenia Inc\RALVONIA_GRH\0.0.0.0\Grh_DataWater"  '''waterのパスを設定
    Private A_PATH As String = "C:\ProgramData\altenia Inc\RALVONIA_GRH\0.0.0.0\Grh_DataAir"
    Private C_PATH As String = "C:\ProgramData\altenia Inc\RALVONIA_GRH\0.0.0.0\Grh_DataCal"

    Private TP As String
    Private MDX As Long
    Private MUX As Long

    Private GRAPH_LP As Boolean

    ''W
    Private W_SIZE_CHANGE As Boolean
    Private W_SEL_FG As Boolean
    Private W_MAX_FG As Boolean
    Private W_BEFORE_INDEX As Long
    Private W_MIGI_CLICK_FG As Boolean
    ''' <summary>
    ''' An upper bound of 40000 gives 40001 elements, indices 0 through 40000. Writing index 40001
    ''' throws IndexOutOfRangeException, so any reading loop must stop at 40000.
    ''' </summary>
    Private W_ONDO(40000) As Single
    Private W_KPA(40000) As Single
    Private W_NITIJI(40000) As DateTime
    Private W_K_MAX As Single
    Private W_K_MIN As Single
    Private W_O_MAX As Single
    Private W_O_MIN As Single
    Private W_K_MAX_V As Single
    Private W_K_MIN_V As Single
    Private W_O_MAX_V As Single
    Private W_O_MIN_V As Single

    Private W_KATABAN As String
    Private W_STA As String
    Private W_STA_V As String
    Private W_STO As String
    Private W_STO_V As String
    Private W_SER As String
    Private W_RANGE As String
    Private W_TITEN1 As String
    Private W_TITEN2 As String
    Private W_PRESS_LO As String
    Private W_PRESS_HI As String
    Private W_CT As String
    Private W_TEISHI As String
    Private W_INTERVAL As String

    Private W_G_TITLE_S As String
    Private W_G_TITLE_L As String
    Private W_BEFORE_TOOL_T As String

    Private W_DIREC As Boolean

    ''A
    Private A_SIZE_CHANGE As Boolean
    Private A_SEL_FG As Boolean
    Private A_MAX_FG As Boolean
    Private A_BEFORE_INDEX As Long
    Private A_MIGI_CLICK_FG As Boolean
    Private A_ONDO(40000) As Single
    Private A_KPA(40000) As Single
    Private A_NITIJI(40000) As DateTime
    Private A_K_MAX As Single
    Private A_K_MIN As Single
    Private A_O_MAX As Single
    Private A_O_MIN As Single
    Private A_K_MAX_V As Single
    Private A_K_MIN_V As Single
    Private A_O_MAX_V As Single
    Private A_O_MIN_V As Single

    Private A_KATABAN As String
    Private A_STA As String
    Private A_STA_V As String
    Private A_STO As String
    Private A_STO_V As String
    Private A_SER As String
    Private A_RANGE As String
    Private A_TITEN1 As String
    Private A_TITEN2 As String
    Private A_PRESS_LO As String
    Private A_PRESS_HI As String
    Private A_CT As String
    Private A_TEISHI As String
    Private A_INTERVAL As String

    Private A_G_TITLE_S As String
    Private A_G_TITLE_L As String
    Private A_BEFORE_TOOL_T As String

    Private A_DIREC As Boolean

    ''C
    Private C_SIZE_CHANGE As Boolean
    Private C_SEL_FG As Boolean
    Private C_MAX_FG As Boolean
    Private C_BEFORE_INDEX As Long
    Private C_MIGI_CLICK_FG As Boolean
    Private C_ONDO(40000) As Single
    ''' <summary>
    ''' The C group keeps five Single arrays and one DateTime array, all with 40001 elements. A
    ''' single index therefore fits every one of them.
    ''' </summary>
    Private C_KPA_W(40000) As Single
    Private C_KPA_A(40000) As Single
    Private C_SUII(40000) As Single
    Private C_SUII_OFS(40000) As Single
    Private C_NITIJI_W(40000) As DateTime
    Private C_K_MAX As Single
    Private C_K_MIN As Single
    Private C_O_MAX As Single
    Private C_O_MIN As Single
    Private C_K_MAX_V As Single
    Private C_K_MIN_V As Single
    Private C_O_MAX_V As Single
    Private C_O_MIN_V As Single

    Private C_KATABAN As String
    Private C_STA As String
    Private C_STA_V As String
    Private C_STA_G As String
    Private C_STO As String
    Private C_STO_V As String
    Private C_STO_G As String
    Private C_SER As String
    Private C_RANGE As String
    Private C_TITEN1 As String
    Private C_TITEN2 As String
    Private C_PRESS_LO As String
    Private C_PRESS_HI As String
    Private C_CT As String
    Private C_TEISHI As String
    Private C_INTERVAL As String

    ''' <summary>
    ''' A second set of header strings with the _2 suffix, parallel field for field to the first C
    ''' set above.
    ''' </summary>
    Private C_KATABAN_2 As String
    Private C_STA_2 As String
    Private C_STA_V_2 As String
    Private C_STA_G_2 As String
    Private C_STO_2 As String
    Private C_STO_V_2 As String
    Private C_STO_G_2 As String
    Private C_SER_2 As String
    Private C_RANGE_2 As String
    Private C_TITEN1_2 As String
    Private C_TITEN2_2 As String
    Private C_PRESS_LO_2 As String
    Private C_PRESS_HI_2 As String
    Private C_CT_2 As String
    Private C_TEISHI_2 As String
    Private C_INTERVAL_2 As String
    Private C_AIR_LAST_SMPL_TIME As String

    Private C_WATER_OFS As String
    Private C_WATER_OFS_FG As Boolean

    Private C_G_TITLE_S As String
    Private C_G_TITLE_L As String
    Private C_BEFORE_TOOL_T As String

    Private C_DIREC As Boolean
    ''データ格納テーブル
    Private W_DS As New DataSet
    ''' <summary>
    ''' Created by New at field initialization, so these objects exist before the constructor body
    ''' runs. The DTROW fields stay Nothing until a row is assigned.
    ''' </summary>
    Private W_DT As New DataTable
    Private W_DTROW As DataRow
    Private A_DS As New DataSet
    Private A_DT As New DataTable
    Private A_DTROW As DataRow
    Private C_DS As New DataSet
    Private C_DT As New DataTable
    Private C_DTROW As DataRow

    ''' <summary>
    ''' Long is 64-bit in VB.NET, so these current X bounds cannot overflow where a 32-bit Integer
    ''' would.
    ''' </summary>
    Private W_X_MIN_NOW As Long
    Private W_X_MAX_NOW As Long
    Private A_X_MIN_NOW As Long
    Private A_X_MAX_NOW As Long
    Private C_X_MIN_NOW As Long
    Private C_X_MAX_NOW As Long

    Private C_XJIKU_FLAG As Boolean

    Private INI_DIRECTORY_SAVE As String
    Private INI_DIRECTORY_READ As String

    Private CAL_SELECT_CT As Long
    ''' <summary>
    ''' Declared without a size, so the array is Nothing until ReDim gives it bounds. The matching
    ''' count field starts at 0.
    ''' </summary>
    Private CAL_SELECT_ARY() As Long

    Private WATER_SELECT_CT As Long
    Private WATER_SELECT_ARY() As Long

    Private AIR_SELECT_CT As Long
    Private AIR_SELECT_ARY() As Long

    ''API
    Private Declare Function GetPrivateProfileString Lib "kernel32" _
    Alias "GetPrivateProfileStringA" ( _
    ByVal lpAppName As String, _
    ByVal lpKeyName As String, _
    ByVal lpDefault As String, _
    ByVal lpReturnedString As String, _
    ByVal nSize As Int32, _
    ByVal lpFileName As String) As Int32


    ''' <summary>
    ''' Returns nDefault when the section or key is absent. A value such as "12abc" reads as 12,
    ''' because parsing stops at the first non-digit.
    ''' </summary>
    Private Declare Function GetPrivateProfileInt Lib "kernel32" _
    Alias "GetPrivateProfileIntA" ( _
    ByVal lpAppName As String, _
    ByVal lpKeyName As String, _
    ByVal nDefault As Int32, _
    ByVal lpFileName As String) As Int32

    ''' <summary>
    ''' Returns nonzero on success and 0 on failure. The ini file is created if it does not exist
    ''' yet.
    ''' </summary>
    Private Declare Function WritePrivateProfileString Lib "kernel32" _
    Alias "WritePrivateProfileStringA" ( _
    ByVal lpAppName As String, _
    ByVal lpKeyName As String, _
    ByVal lpString As String, _
    ByVal lpFileName As String) As Int32

    ''' <summary>
    ''' Controls are built by InitializeComponent, so every WithEvents field above is Nothing until
    ''' this call completes.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally guarantees that MyBase.Dispose runs even if disposing the components throws.
        Try
            ' disposing is False when this is called from the finalizer, and then the managed
            ' component container is left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    End Class
