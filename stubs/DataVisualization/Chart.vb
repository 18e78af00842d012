' Stands in for the framework's chart control (System.Windows.Forms.DataVisualization.Charting),
' whose Mono assembly is an empty shell. Only the members the program calls are here. The chart
' binds its series to the first table of its DataSource and draws them itself in OnPaint, which
' also serves DrawToBitmap.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Data
Imports System.Globalization
Imports System.Linq

Namespace System.Windows.Forms.DataVisualization.Charting

    Public Enum SeriesChartType
        FastPoint = 1
        Line = 3
        FastLine = 6
    End Enum

    Public Enum GradientStyle
        None = 0
    End Enum

    Public Enum BorderSkinStyle
        None = 0
    End Enum

    Public Enum AxisType
        Primary = 0
        Secondary = 1
    End Enum

    ''' <summary>A part of a chart; any change to it redraws the chart that holds it.</summary>
    Public MustInherit Class ChartElement
        Friend Owner As Chart

        Public Property Name As String = ""

        Protected Sub Changed()
            If Owner IsNot Nothing Then Owner.Invalidate()
        End Sub
    End Class

    ''' <summary>Elements looked up by index or by name; Add(name) makes a new one.</summary>
    Public Class ChartElementCollection(Of T As {ChartElement, New})
        Inherits Collection(Of T)

        Private ReadOnly Owner As Chart

        Friend Sub New(owner As Chart)
            Me.Owner = owner
        End Sub

        Default Public Overloads ReadOnly Property Item(name As String) As T
            Get
                For Each element As T In Me
                    If element.Name = name Then Return element
                Next
                Throw New ArgumentException("No element named " & name)
            End Get
        End Property

        Public Overloads Overridable Function Add(name As String) As T
            Dim element As New T With {.Name = name}
            Add(element)
            Return element
        End Function

        Protected Overrides Sub InsertItem(index As Integer, item As T)
            item.Owner = Owner
            MyBase.InsertItem(index, item)
            Owner.Invalidate()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            Owner.Invalidate()
        End Sub
    End Class

    Public Class TitleCollection
        Inherits ChartElementCollection(Of Title)

        Friend Sub New(owner As Chart)
            MyBase.New(owner)
        End Sub

        ''' <summary>The new title shows the given text.</summary>
        Public Overrides Function Add(name As String) As Title
            Dim title As New Title With {.Name = name, .Text = name}
            Add(title)
            Return title
        End Function
    End Class

    Public Class Title
        Inherits ChartElement

        Private textValue As String = ""

        Public Property Text As String
            Get
                Return textValue
            End Get
            Set(value As String)
                textValue = value
                Changed()
            End Set
        End Property
    End Class

    Public Class Legend
        Inherits ChartElement
    End Class

    Public Class BorderSkin
        Public Property SkinStyle As BorderSkinStyle
    End Class

    Public Class LabelStyle
        Public Property Format As String = ""
    End Class

    Public Class Grid
        Public Property Enabled As Boolean = True
    End Class

    Public Class ChartArea
        Inherits ChartElement

        Public ReadOnly Property AxisX As New Axis(Me)
        Public ReadOnly Property AxisY As New Axis(Me)
        Public ReadOnly Property AxisY2 As New Axis(Me)

        Friend Sub Redraw()
            Changed()
        End Sub
    End Class

    Public Class Axis
        Private ReadOnly Area As ChartArea
        Private minimumValue As Double = Double.NaN
        Private maximumValue As Double = Double.NaN
        Private lineColorValue As Color = Color.Black
        ' Where the axis was last drawn: its pixel span and the values at its two ends.
        Friend DrawnStart, DrawnEnd, DrawnMinimum, DrawnMaximum As Double

        Friend Sub New(area As ChartArea)
            Me.Area = area
        End Sub

        Public ReadOnly Property LabelStyle As New LabelStyle
        Public ReadOnly Property MajorGrid As New Grid
        ''' <summary>
        ''' Both grids start enabled here, and OnPaint never draws either one. In the library the
        ''' minor grid is off by default, and an enabled major grid draws lines across the plot.
        ''' </summary>
        Public ReadOnly Property MinorGrid As New Grid

        ''' <summary>NaN until set; the chart then takes the range from its data.</summary>
        Public Property Minimum As Double
            Get
                Return minimumValue
            End Get
            Set(value As Double)
                minimumValue = value
                Area.Redraw()
            End Set
        End Property

        Public Property Maximum As Double
            Get
                Return maximumValue
            End Get
            Set(value As Double)
                maximumValue = value
                Area.Redraw()
            End Set
        End Property

        Public Property LineColor As Color
            Get
                Return lineColorValue
            End Get
            Set(value As Color)
                lineColorValue = value
                Area.Redraw()
            End Set
        End Property

        ''' <summary>The value under a pixel of the plot area as last drawn.</summary>
        Public Function PixelPositionToValue(position As Double) As Double
            If DrawnEnd = DrawnStart Then Area.Owner.PlaceAxes(Area)
            Return DrawnMinimum + (position - DrawnStart) / (DrawnEnd - DrawnStart) * (DrawnMaximum - DrawnMinimum)
        End Function

        Friend Function ValueToPixel(value As Double) As Single
            Return CSng(DrawnStart + (value - DrawnMinimum) / (DrawnMaximum - DrawnMinimum) * (DrawnEnd - DrawnStart))
        End Function

        Friend Sub Place(start As Double, [end] As Double, dataMinimum As Double, dataMaximum As Double)
            DrawnStart = start
            DrawnEnd = [end]
            DrawnMinimum = If(Double.IsNaN(minimumValue), dataMinimum, minimumValue)
            DrawnMaximum = If(Double.IsNaN(maximumValue), dataMaximum, maximumValue)
            If DrawnMaximum = DrawnMinimum Then DrawnMaximum = DrawnMinimum + 1
        End Sub

        Friend Function Label(value As Double) As String
            Return value.ToString(If(LabelStyle.Format = "", "G", LabelStyle.Format), CultureInfo.CurrentCulture)
        End Function
    End Class

    Public Class DataPoint
        Public Property XValue As Double
        Public Property YValues As Double() = {0}
        Public Property AxisLabel As String = ""
    End Class

    Public Class Series
        Inherits ChartElement

        ''' <summary>
        ''' A new series starts as a line here. In the library the default chart type is Column.
        ''' </summary>
        Private chartTypeValue As SeriesChartType = SeriesChartType.Line
        ''' <summary>
        ''' Every series starts SteelBlue here. In the library a series color is empty until the
        ''' chart picks one from its palette when drawing.
        ''' </summary>
        Private colorValue As Color = Color.SteelBlue

        Public Property ChartArea As String = ""
        Public Property Legend As String = ""
        Public Property XValueMember As String = ""
        Public Property YValueMembers As String = ""
        Public Property YAxisType As AxisType = AxisType.Primary
        Public ReadOnly Property Points As New List(Of DataPoint)

        Public Property ChartType As SeriesChartType
            Get
                Return chartTypeValue
            End Get
            Set(value As SeriesChartType)
                chartTypeValue = value
                Changed()
            End Set
        End Property

        Public Property Color As Color
            Get
                Return colorValue
            End Get
            Set(value As Color)
                colorValue = value
                Changed()
            End Set
        End Property
    End Class

    Public Class Chart
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly Gap As Integer = 8

        Public Sub New()
            ChartAreas = New ChartElementCollection(Of ChartArea)(Me)
            Legends = New ChartElementCollection(Of Legend)(Me)
            Series = New ChartElementCollection(Of Series)(Me)
            Titles = New TitleCollection(Me)
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or
                     ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            BackColor = Color.White
        End Sub

        Public ReadOnly Property ChartAreas As ChartElementCollection(Of ChartArea)
        Public ReadOnly Property Legends As ChartElementCollection(Of Legend)
        Public ReadOnly Property Series As ChartElementCollection(Of Series)
        Public ReadOnly Property Titles As TitleCollection
        ''' <summary>
        ''' Annotations added here are kept but never drawn, unlike the library, which draws them
        ''' over the chart.
        ''' </summary>
        Public ReadOnly Property Annotations As New Collection(Of Object)
        Public ReadOnly Property BorderSkin As New BorderSkin
        Public Property DataSource As Object
        Public Property BackGradientStyle As GradientStyle
        Public Property BorderColor As Color

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ''' <summary>
        ''' One point a row of the DataSource's first table: X is the row number from 1, the axis
        ''' label the XValueMember column and the Y value the YValueMembers column as a number.
        ''' </summary>
        Public Sub DataBind()
            ' When the XValueMember column holds numbers or dates, the library uses them as X
            ' values. This stub uses the row number in every case and takes only the axis label
            ' from that column.
            Dim table As DataTable = If(TypeOf DataSource Is DataSet, DirectCast(DataSource, DataSet).Tables(0), DirectCast(DataSource, DataTable))
            For Each s As Series In Series
                s.Points.Clear()
                For i As Integer = 0 To table.Rows.Count - 1
                    Dim row As DataRow = table.Rows(i)
                    s.Points.Add(New DataPoint With {
                        .XValue = i + 1,
                        .AxisLabel = If(s.XValueMember = "", "", row(s.XValueMember).ToString()),
                        .YValues = {Convert.ToDouble(row(s.YValueMembers), CultureInfo.CurrentCulture)}})
                Next
            Next
            Invalidate()
        End Sub

        Private Function TitleLines() As String()
            Dim lines As New List(Of String)
            For Each t As Title In Titles
                lines.AddRange(t.Text.Replace(vbCrLf, vbLf).Split(CChar(vbLf)))
            Next
            Return lines.ToArray()
        End Function

        Private Function LegendWidth(g As Graphics) As Integer
            Dim widest As Single = 0
            For Each s As Series In Series
                widest = Math.Max(widest, g.MeasureString(s.Name, Font).Width)
            Next
            Return If(Series.Count = 0, 0, CInt(widest) + 30)
        End Function

        ''' <summary>Places the axes of the area on the plot rectangle for the chart's present size.</summary>
        Friend Sub PlaceAxes(area As ChartArea)
            Using bm As New Bitmap(1, 1), g As Graphics = Graphics.FromImage(bm)
                PlaceAxes(area, g)
            End Using
        End Sub

        Private Function PlaceAxes(area As ChartArea, g As Graphics) As RectangleF
            Dim lineHeight As Integer = Font.Height
            Dim top As Integer = Gap + TitleLines().Length * lineHeight + Gap
            Dim plot As New RectangleF(Gap + 60, top, Width - 2 * Gap - 120 - LegendWidth(g), Height - top - 2 * lineHeight - 2 * Gap)
            If plot.Width < 1 Then plot.Width = 1
            If plot.Height < 1 Then plot.Height = 1
            Dim count As Integer = If(Series.Count = 0, 0, Series(0).Points.Count)
            area.AxisX.Place(plot.Left, plot.Right, 1, Math.Max(count, 1))
            area.AxisY.Place(plot.Bottom, plot.Top, DataRange(AxisType.Primary, True), DataRange(AxisType.Primary, False))
            area.AxisY2.Place(plot.Bottom, plot.Top, DataRange(AxisType.Secondary, True), DataRange(AxisType.Secondary, False))
            Return plot
        End Function

        Private Function DataRange(axis As AxisType, lowest As Boolean) As Double
            Dim found As Double = If(lowest, Double.MaxValue, Double.MinValue)
            For Each s As Series In Series
                If s.YAxisType = axis Then
                    For Each p As DataPoint In s.Points
                        found = If(lowest, Math.Min(found, p.YValues(0)), Math.Max(found, p.YValues(0)))
                    Next
                End If
            Next
            Return If(Math.Abs(found) = Double.MaxValue, If(lowest, 0, 1), found)
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            g.Clear(BackColor)
            Dim y As Single = Gap
            For Each line As String In TitleLines()
                Dim size As SizeF = g.MeasureString(line, Font)
                g.DrawString(line, Font, Brushes.Black, (Width - size.Width) / 2, y)
                y += Font.Height
            Next
            If ChartAreas.Count = 0 Then Return
            ' Only the first chart area is drawn, and each series' ChartArea name is ignored. The
            ' library draws each series in the area it names.
            Dim area As ChartArea = ChartAreas(0)
            Dim plot As RectangleF = PlaceAxes(area, g)

            ' A legend entry is drawn for every series even when the Legends collection is empty.
            ' In that case the library draws no legend.
            Dim legendLeft As Single = Width - Gap - LegendWidth(g)
            For i As Integer = 0 To Series.Count - 1
                Using brush As New SolidBrush(Series(i).Color)
                    g.FillRectangle(brush, legendLeft, plot.Top + i * Font.Height + 3, 20, Font.Height - 6)
                    g.DrawString(Series(i).Name, Font, brush, legendLeft + 24, plot.Top + i * Font.Height)
                End Using
            Next

            g.DrawRectangle(Pens.Gray, plot.X, plot.Y, plot.Width, plot.Height)
            DrawXAxis(g, area.AxisX, plot)
            DrawYAxis(g, area.AxisY, plot, plot.Left, True)
            If Series.Any(Function(s) s.YAxisType = AxisType.Secondary) Then
                DrawYAxis(g, area.AxisY2, plot, plot.Right, False)
            End If

            Dim unclipped As Drawing2D.GraphicsState = g.Save()
            g.SetClip(plot, Drawing2D.CombineMode.Intersect)
            For Each s As Series In Series
                Dim yAxis As Axis = If(s.YAxisType = AxisType.Secondary, area.AxisY2, area.AxisY)
                Dim shown As New List(Of PointF)
                For Each p As DataPoint In s.Points
                    If p.XValue >= area.AxisX.DrawnMinimum AndAlso p.XValue <= area.AxisX.DrawnMaximum Then
                        shown.Add(New PointF(area.AxisX.ValueToPixel(p.XValue), yAxis.ValueToPixel(p.YValues(0))))
                    End If
                Next
                Using pen As New Pen(s.Color), brush As New SolidBrush(s.Color)
                    If s.ChartType = SeriesChartType.FastPoint Then
                        For Each pt As PointF In shown
                            g.FillRectangle(brush, pt.X - 2, pt.Y - 2, 4, 4)
                        Next
                    ElseIf shown.Count > 1 Then
                        g.DrawLines(pen, shown.ToArray())
                    End If
                End Using
            Next
            g.Restore(unclipped)
        End Sub

        Private Sub DrawXAxis(g As Graphics, axis As Axis, plot As RectangleF)
            Using pen As New Pen(axis.LineColor)
                g.DrawLine(pen, plot.Left, plot.Bottom, plot.Right, plot.Bottom)
            End Using
            If Series.Count = 0 Then Return
            Dim first As Integer = CInt(Math.Ceiling(axis.DrawnMinimum))
            Dim last As Integer = CInt(Math.Floor(axis.DrawnMaximum))
            Dim labelsRoom As Integer = Math.Max(1, CInt(plot.Width / 70))
            Dim stepSize As Integer = Math.Max(1, CInt(Math.Ceiling((last - first + 1) / labelsRoom)))
            For x As Integer = first To last Step stepSize
                If x < 1 OrElse x > Series(0).Points.Count Then Continue For
                Dim label As String = Series(0).Points(x - 1).AxisLabel
                Dim px As Single = axis.ValueToPixel(x)
                Dim size As SizeF = g.MeasureString(label, Font)
                g.DrawLine(Pens.Gray, px, plot.Bottom, px, plot.Bottom + 4)
                g.DrawString(label, Font, Brushes.Black, px - size.Width / 2, plot.Bottom + 5)
            Next
        End Sub

        Private Sub DrawYAxis(g As Graphics, axis As Axis, plot As RectangleF, x As Single, left As Boolean)
            Using pen As New Pen(axis.LineColor, 2), brush As New SolidBrush(axis.LineColor)
                g.DrawLine(pen, x, plot.Top, x, plot.Bottom)
                For i As Integer = 0 To 4
                    Dim value As Double = axis.DrawnMinimum + (axis.DrawnMaximum - axis.DrawnMinimum) * i / 4
                    Dim py As Single = axis.ValueToPixel(value)
                    Dim label As String = axis.Label(value)
                    Dim size As SizeF = g.MeasureString(label, Font)
                    g.DrawLine(pen, x - 3, py, x + 3, py)
                    g.DrawString(label, Font, brush, If(left, x - size.Width - 4, x + 4), py - size.Height / 2)
                Next
            End Using
        End Sub
    End Class

End Namespace
