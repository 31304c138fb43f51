' Stand-in for ComponentOne's C1Chart: keeps the titles, axes, two chart groups and their series that
' the callers set, and hands them to a ZedGraph pane when painting or saving an image.
Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports Z = ZedGraph

Namespace C1.Win.C1Chart
    ''' <summary>
    ''' C1Chart's enumeration has further chart types, such as Area and Step; this stub knows only
    ''' these three.
    ''' </summary>
    Public Enum Chart2DTypeEnum
        XYPlot
        Bar
        Pie
    End Enum
    Public Enum LegendOrientationEnum
        Auto
        Horizontal
        Vertical
    End Enum

    Public Class Title
        Public Property Text As String = ""
        Public Property Visible As Boolean
    End Class

    Public Class Legend
        Public Property Text As String = ""
        Public Property Visible As Boolean
        Public Property Orientation As LegendOrientationEnum
    End Class

    Public Class ChartGridStyle
        Public Property Visible As Boolean = True
    End Class

    Public Class Axis
        Public Property Text As String = ""
        Public ReadOnly Property GridMajor As New ChartGridStyle
    End Class

    Public Class Area
        Public ReadOnly Property AxisX As New Axis
        Public ReadOnly Property AxisY As New Axis
        Public ReadOnly Property AxisY2 As New Axis
    End Class

    Public Class ChartDataArray
        Friend V As Object() = {}
        ' Takes a copy of any array (String, Decimal, Integer...).
        Public Sub CopyDataIn(ByVal data As Object)
            Dim a As Array = data
            ReDim V(a.Length - 1)
            a.CopyTo(V, 0)
        End Sub
        Default Public Property Item(ByVal i As Integer) As Object
            Get
                Return V(i)
            End Get
            Set(ByVal value As Object)
                V(i) = value
            End Set
        End Property
        Public Property Length As Integer
            Get
                Return V.Length
            End Get
            Set(ByVal value As Integer)
                ReDim Preserve V(value - 1)
            End Set
        End Property
    End Class

    ' Setting Length sizes both X and Y of the series.
    Public Class ChartPointData
        Private ReadOnly mS As ChartDataSeries
        Friend Sub New(ByVal s As ChartDataSeries)
            mS = s
        End Sub
        Public Property Length As Integer
            Get
                Return mS.Y.Length
            End Get
            Set(ByVal value As Integer)
                mS.X.Length = value
                mS.Y.Length = value
            End Set
        End Property
    End Class

    Public Class ChartLineStyle
        Public Property Color As Color
    End Class

    Public Class ChartDataSeries
        Public Property Label As String = ""
        Public ReadOnly Property X As New ChartDataArray
        Public ReadOnly Property Y As New ChartDataArray
        Public ReadOnly Property LineStyle As New ChartLineStyle
        Public ReadOnly Property PointData As ChartPointData
            Get
                Return New ChartPointData(Me)
            End Get
        End Property
    End Class

    Public Class ChartDataSeriesCollection
        Inherits List(Of ChartDataSeries)
        Public Function AddNewSeries() As ChartDataSeries
            Dim s As New ChartDataSeries
            Add(s)
            Return s
        End Function
    End Class

    Public Class ChartData
        Public ReadOnly Property SeriesList As New ChartDataSeriesCollection
    End Class

    Public Class ChartGroup
        Public Property ChartType As Chart2DTypeEnum
        Public ReadOnly Property ChartData As New ChartData
    End Class

    Public Class C1Chart
        Inherits Control
        Implements ISupportInitialize

        Private Shared ReadOnly Palette As Color() = {Color.Blue, Color.Red, Color.Green, Color.Orange, Color.Purple, Color.Brown}

        Public ReadOnly Property Footer As New Title
        Public ReadOnly Property Legend As New Legend
        Public ReadOnly Property ChartArea As New Area
        ' Group 0 is drawn against AxisY, group 1 against AxisY2.
        Public ReadOnly Property ChartGroups As ChartGroup() = {New ChartGroup, New ChartGroup}
        ''' <summary>
        ''' Only stored here, whereas C1Chart applies the chart layout serialized in PropBag when it
        ''' is set.
        ''' </summary>
        Public Property PropBag As String

        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint, True)
            BackColor = Color.White
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            e.Graphics.Clear(BackColor)
            MakePane(e.Graphics, ClientSize).Draw(e.Graphics)
        End Sub

        ' Draws the chart at the control's size (640x480 when it has none) and saves it in the given format.
        Public Sub SaveImage(ByVal fileName As String, ByVal format As ImageFormat)
            Dim sz = If(Width < 1 OrElse Height < 1, New Size(640, 480), Size)
            ' Saved through a managed stream: libgdiplus would take a path with \ as one file name,
            ' while Mono's file classes map it (MONO_IOMAP=all).
            Using bmp As New Bitmap(sz.Width, sz.Height), g = Graphics.FromImage(bmp), fs As New IO.FileStream(fileName, IO.FileMode.Create)
                g.Clear(Color.White)
                MakePane(g, sz).Draw(g)
                bmp.Save(fs, format)
            End Using
        End Sub

        Private Function MakePane(ByVal g As Graphics, ByVal sz As Size) As Z.GraphPane
            Dim a = ChartArea
            Dim p As New Z.GraphPane(New RectangleF(0, 0, Math.Max(sz.Width, 1), Math.Max(sz.Height, 1)),
                                     If(Footer.Visible AndAlso Footer.Text <> "", Footer.Text, Legend.Text), a.AxisX.Text, a.AxisY.Text)
            p.Y2Axis.Title.Text = a.AxisY2.Text
            p.XAxis.MajorGrid.IsVisible = a.AxisX.GridMajor.Visible
            p.YAxis.MajorGrid.IsVisible = a.AxisY.GridMajor.Visible
            p.Legend.IsVisible = Legend.Visible
            p.Legend.Position = If(Legend.Orientation = LegendOrientationEnum.Horizontal, Z.LegendPos.Top, Z.LegendPos.Right)
            Dim k = 0
            For gi = 0 To 1
                Dim t = ChartGroups(gi).ChartType
                For Each s In ChartGroups(gi).ChartData.SeriesList
                    Dim col = If(s.LineStyle.Color.IsEmpty, Palette(k Mod Palette.Length), s.LineStyle.Color)
                    k += 1
                    Dim y = s.Y.V.Select(Function(v) If(IsNumeric(v), CDbl(v), 0.0)).ToArray()
                    If t = Chart2DTypeEnum.Pie Then
                        p.AddPieSlice(If(y.Length > 0, y(0), 0.0), col, 0, s.Label)
                        p.XAxis.IsVisible = False
                        p.YAxis.IsVisible = False
                        Continue For
                    End If
                    ' Points are placed at 1..n, with the X values as the text labels of the X axis.
                    Dim x = Enumerable.Range(1, y.Length).Select(Function(i) CDbl(i)).ToArray()
                    If s.X.Length > 0 Then
                        p.XAxis.Type = Z.AxisType.Text
                        p.XAxis.Scale.TextLabels = s.X.V.Select(Function(v) Convert.ToString(v)).ToArray()
                    End If
                    Dim ci As Z.CurveItem = If(t = Chart2DTypeEnum.Bar, CType(p.AddBar(s.Label, x, y, col), Z.CurveItem), p.AddCurve(s.Label, x, y, col, Z.SymbolType.Circle))
                    ci.IsY2Axis = (gi = 1)
                    If gi = 1 Then p.Y2Axis.IsVisible = True
                Next
            Next
            p.AxisChange(g)
            Return p
        End Function
    End Class
End Namespace
