' Stand-in for the Chart control of System.Web.DataVisualization, written for this project because
' Mono has none. It keeps only the members the project's graph classes call, and SaveImage draws the
' series it was given (one bar or column per point, with labels and titles) with System.Drawing.
Imports System.Drawing.Imaging
Imports System.Web.UI.WebControls

Namespace System.Web.UI.DataVisualization.Charting

    Public Enum RenderType
        ImageTag
        BinaryStreaming
        ImageMap
    End Enum
    Public Enum ChartImageType
        Bmp
        Jpeg
        Png
    End Enum
    Public Enum ChartImageFormat
        Jpeg
        Png
        Bmp
        Gif
    End Enum
    Public Enum AntiAliasingStyles
        None
        Text
        Graphics
        All
    End Enum
    Public Enum BorderSkinStyle
        None
        Emboss
    End Enum
    Public Enum GradientStyle
        None
        LeftRight
        TopBottom
    End Enum
    Public Enum ChartImageWrapMode
        Tile
        Scaled
    End Enum
    Public Enum ChartColorPalette
        None
        Bright
    End Enum
    Public Enum AreaAlignmentOrientations
        None
        Vertical
        Horizontal
        All
    End Enum
    Public Enum TextOrientation
        Auto
        Horizontal
        Rotated90
        Rotated270
        Stacked
    End Enum
    Public Enum IntervalAutoMode
        FixedCount
        VariableCount
    End Enum
    Public Enum SeriesChartType
        Point
        Line
        Bar
        Column
        Area
        Pie
    End Enum
    Public Enum ChartValueType
        Auto
        [Double]
        Int32
        [String]
        DateTime
    End Enum
    Public Enum PointSortOrder
        Ascending
        Descending
    End Enum

    Public Class BorderSkin
        Public Property SkinStyle As BorderSkinStyle
    End Class

    Public Class Chart
        Inherits WebControl

        Public Property AlternateText As String
        Public Property RenderType As RenderType
        Public Property ImageType As ChartImageType
        Public Property ImageLocation As String
        Public Property IsSoftShadows As Boolean
        Public Property AntiAliasing As AntiAliasingStyles
        Public Property BackSecondaryColor As Color
        Public Property BorderSkin As New BorderSkin
        Public Shadows Property BorderWidth As Integer
        Public Property BackGradientStyle As GradientStyle
        Public Property BackImageWrapMode As ChartImageWrapMode
        Public Property BackImageTransparentColor As Color
        Public Property Palette As ChartColorPalette
        Public ReadOnly Property ChartAreas As New NamedList(Of ChartArea)
        Public ReadOnly Property Series As New NamedList(Of Series)
        Public ReadOnly Property Titles As New NamedList(Of Title)

        ''' <summary>
        ''' Draws every point of every series as one bar (SeriesChartType.Bar: horizontal, others:
        ''' vertical) scaled to the largest value, then the titles, and saves the picture to path.
        ''' </summary>
        Public Sub SaveImage(path As String, format As ChartImageFormat)
            ' Unlike the real Chart, this stub's SaveImage tells chart types apart only as Bar or
            ' not, so Line, Pie, Point and Area also come out as columns. It also ignores axis
            ' labels, grids, palette, gradients, 3D styles, shadows and Axis.LineWidth.
            Dim w As Integer = If(Width.IsEmpty, 300, CInt(Width.Value))
            Dim h As Integer = If(Height.IsEmpty, 300, CInt(Height.Value))
            Dim points As New List(Of KeyValuePair(Of Series, DataPoint))
            For Each s As Series In Series
                For Each p As DataPoint In s.Points
                    points.Add(New KeyValuePair(Of Series, DataPoint)(s, p))
                Next
            Next
            Dim max As Double = 1
            For Each sp In points
                max = Math.Max(max, sp.Value.YValues(0))
            Next
            Dim palette() As Color = {Color.SteelBlue, Color.Orange, Color.SeaGreen, Color.Crimson, Color.MediumPurple, Color.Goldenrod}
            Using bmp As New Bitmap(w, h), g As Graphics = Graphics.FromImage(bmp), defaultFont As New Font("Arial", 10)
                If AntiAliasing <> AntiAliasingStyles.None Then g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                g.Clear(If(BackColor.IsEmpty, Color.White, BackColor))
                Dim area As New Rectangle(40, 20, w - 60, h - 70)
                Dim axisColor As Color = Color.Gray
                If ChartAreas.Count > 0 AndAlso Not ChartAreas(0).AxisX.LineColor.IsEmpty Then axisColor = ChartAreas(0).AxisX.LineColor
                Using axisPen As New Pen(axisColor, 2)
                    g.DrawLine(axisPen, area.Left, area.Bottom, area.Right, area.Bottom)
                    g.DrawLine(axisPen, area.Left, area.Top, area.Left, area.Bottom)
                End Using
                Dim n As Integer = Math.Max(points.Count, 1)
                For i As Integer = 0 To points.Count - 1
                    Dim s As Series = points(i).Key
                    Dim p As DataPoint = points(i).Value
                    Dim fill As Color = If(Not p.Color.IsEmpty, p.Color, If(Not s.Color.IsEmpty, s.Color, palette(i Mod palette.Length)))
                    Dim rect As RectangleF
                    If s.ChartType = SeriesChartType.Bar Then
                        Dim slot As Single = CSng(area.Height / n)
                        Dim len As Single = CSng(area.Width * p.YValues(0) / max)
                        rect = New RectangleF(area.Left, area.Top + slot * i + slot * 0.1F, len, slot * 0.8F)
                    Else
                        Dim slot As Single = CSng(area.Width / n)
                        Dim len As Single = CSng(area.Height * p.YValues(0) / max)
                        rect = New RectangleF(area.Left + slot * i + slot * 0.1F, area.Bottom - len, slot * 0.8F, len)
                    End If
                    Using b As New SolidBrush(fill)
                        g.FillRectangle(b, rect)
                    End Using
                    Dim text As String = If(s.IsValueShownAsLabel, p.YValues(0).ToString(), p.Label)
                    If Not String.IsNullOrEmpty(text) Then
                        ' The series' font belongs to the caller, who may share it, so it is not disposed here.
                        Using b As New SolidBrush(If(p.LabelForeColor.IsEmpty, Color.Black, p.LabelForeColor))
                            g.DrawString(text, If(s.Font, defaultFont), b, rect.Left, Math.Max(rect.Top - 14, 0))
                        End Using
                    End If
                Next
                ' Titles are stacked upward from near the bottom edge and Alignment is ignored,
                ' whereas the real Chart docks titles at the top by default.
                Dim y As Single = h - 40
                For Each t As Title In Titles
                    Using b As New SolidBrush(If(t.ForeColor.IsEmpty, Color.Black, t.ForeColor))
                        g.DrawString(t.Text, If(t.Font, defaultFont), b, 10, y)
                    End Using
                    y -= 20
                Next
                Dim fmt As ImageFormat = {ImageFormat.Jpeg, ImageFormat.Png, ImageFormat.Bmp, ImageFormat.Gif}(format)
                bmp.Save(path, fmt)
            End Using
        End Sub
    End Class

    ''' <summary>
    ''' A list whose items are also found by their Name, as Chart.Series("Series_1") does.
    ''' </summary>
    Public Class NamedList(Of T As INamed)
        Inherits List(Of T)

        Default Public Overloads ReadOnly Property Item(name As String) As T
            Get
                Dim found As T = Find(Function(x) x.Name = name)
                If found Is Nothing Then Throw New ArgumentException("No item named " & name)
                Return found
            End Get
        End Property

        Default Public Overloads ReadOnly Property Item(index As Integer) As T
            Get
                Return MyBase.Item(index)
            End Get
        End Property
    End Class

    Public Interface INamed
        Property Name As String
    End Interface

    Public Class ChartArea
        Implements INamed
        Public Sub New(name As String)
            Me.Name = name
        End Sub
        Public Property Name As String Implements INamed.Name
        Public Property AlignmentOrientation As AreaAlignmentOrientations
        Public Property Area3DStyle As New ChartArea3DStyle
        Public Property AxisX As New Axis
        Public Property AxisY As New Axis
        Public Property AxisX2 As New Axis
        Public Property AxisY2 As New Axis
        Public Property Position As New ElementPosition
        Public Property BackColor As Color
    End Class

    Public Class ChartArea3DStyle
        Public Property Enable3D As Boolean
    End Class

    Public Class ElementPosition
        Public Property Auto As Boolean = True
    End Class

    Public Class Axis
        Public Property TextOrientation As TextOrientation
        Public Property IntervalOffset As Double
        Public Property IntervalAutoMode As IntervalAutoMode
        Public Property LabelStyle As New LabelStyle
        Public Property LineColor As Color
        Public Property LineWidth As Integer
        Public Property MajorGrid As New Grid
        Public Property TitleForeColor As Color
        Public Property CustomLabels As New CustomLabelsCollection
    End Class

    Public Class LabelStyle
        Public Property IsEndLabelVisible As Boolean
        Public Property ForeColor As Color
    End Class

    Public Class Grid
        Public Property LineColor As Color
    End Class

    Public Class CustomLabelsCollection
        Inherits List(Of String)
        Public Overloads Sub Add(fromPosition As Double, toPosition As Double, text As String)
            ' The positions are dropped and only the text is kept, unlike the real custom label
            ' collection, which records the range each label covers.
            MyBase.Add(text)
        End Sub
    End Class

    Public Class Title
        Implements INamed
        Public Property Name As String Implements INamed.Name
        Public Property Alignment As ContentAlignment
        Public Property Text As String
        Public Property Font As Font
        Public Property ForeColor As Color
    End Class

    Public Class Series
        Implements INamed
        Private ReadOnly custom As New Dictionary(Of String, String)

        Public Sub New(name As String)
            Me.Name = name
        End Sub
        ''' <summary>
        ''' The yValues count is ignored here, while the real constructor sets how many Y values
        ''' each point carries. AddXY always stores exactly one.
        ''' </summary>
        Public Sub New(name As String, yValues As Integer)
            Me.Name = name
        End Sub
        Public Property Name As String Implements INamed.Name
        Public Property ChartType As SeriesChartType = SeriesChartType.Column
        Public Property ShadowColor As Color
        Public Property ShadowOffset As Integer
        Public Property ChartArea As String
        Public Property XValueType As ChartValueType
        Public Property YValueType As ChartValueType
        Public Property BackGradientStyle As GradientStyle
        Public Property Font As Font
        Public Property Color As Color
        Public Property IsValueShownAsLabel As Boolean
        Public Property IsXValueIndexed As Boolean
        Public ReadOnly Property Points As New DataPointCollection

        Default Public Property Item(name As String) As String
            Get
                Return If(custom.ContainsKey(name), custom(name), Nothing)
            End Get
            Set(value As String)
                custom(name) = value
            End Set
        End Property

        ''' <summary>
        ''' Orders the points by their AxisLabel (or by value for any other key).
        ''' </summary>
        Public Sub Sort(order As PointSortOrder, sortBy As String)
            Points.Sort(Function(a, b)
                            ' Any key other than "AxisLabel", including "X", sorts by the first Y
                            ' value in this stub, whereas the real Sort orders by the X value when
                            ' given "X".
                            Dim c As Integer = If(sortBy = "AxisLabel", String.Compare(a.AxisLabel, b.AxisLabel), a.YValues(0).CompareTo(b.YValues(0)))
                            Return If(order = PointSortOrder.Descending, -c, c)
                        End Function)
        End Sub
    End Class

    Public Class DataPointCollection
        Inherits List(Of DataPoint)
        Public Function AddXY(xValue As Object, yValue As Object) As Integer
            Add(New DataPoint With {.XValue = xValue, .YValues = {CDbl(yValue)}, .AxisLabel = CStr(xValue)})
            Return Count - 1
        End Function
    End Class

    Public Class DataPoint
        Public Property XValue As Object
        Public Property YValues As Double()
        Public Property Name As String
        Public Property Label As String
        Public Property LabelForeColor As Color
        Public Property AxisLabel As String
        Public Property Url As String
        Public Property Color As Color
        Public Property BorderColor As Color
        Public Property BorderWidth As Integer
    End Class
End Namespace
