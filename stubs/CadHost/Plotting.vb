' Host stand-in: Autodesk.AutoCAD.PlottingServices - plotting a layout to a raster file. The engine
' draws the layout's entities inside the plot window onto an image of the media's pixel size.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.PlottingServices

    Public Enum ProcessPlotState
        NotPlotting = 0
        ForegroundPlotting = 1
        BackgroundPlotting = 2
    End Enum

    Public Enum MatchingPolicy
        MatchDisabled = 0
        MatchEnabled = 1
        MatchEnabledCustom = 2
        MatchEnabledTmpCustom = 3
    End Enum

    Public Enum PlotMessageIndex
        DialogTitle = 0
        CancelJobButtonMessage = 1
        CancelSheetButtonMessage = 2
        SheetSetProgressCaption = 3
        SheetProgressCaption = 4
        Status = 5
    End Enum

    ''' <summary>What to plot: a layout, and settings that override its own.</summary>
    Public Class PlotInfo
        Implements IDisposable
        Public Property Layout As ObjectId
        Public Property OverrideSettings As PlotSettings
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class PlotInfoValidator
        Implements IDisposable
        Public Property MediaMatchingPolicy As MatchingPolicy
        ''' <summary>Checks the plot has a layout to plot.</summary>
        Public Sub Validate(info As PlotInfo)
            ' Only a missing layout fails here, and MediaMatchingPolicy is never read; AutoCAD's
            ' validator also checks the device and media against the settings.
            If info.Layout.IsNull Then Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "eInvalidInput: no layout to plot")
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class PlotPageInfo
        Implements IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>The progress window of a plot; the stand-in reports to the command line.</summary>
    Public Class PlotProgressDialog
        Implements IDisposable
        Private ReadOnly Messages As New Dictionary(Of PlotMessageIndex, String)
        ''' <summary>
        ''' The arguments are ignored and no window is shown, unlike AutoCAD, where this is the
        ''' visible plot progress window.
        ''' </summary>
        Public Sub New(isPreview As Boolean, numberOfSheets As Integer, showCancelSheetButton As Boolean)
        End Sub
        Public Property PlotMsgString(index As PlotMessageIndex) As String
            Get
                Dim Text As String = Nothing
                Return If(Messages.TryGetValue(index, Text), Text, "")
            End Get
            Set(value As String)
                Messages(index) = value
            End Set
        End Property
        Public Property LowerPlotProgressRange As Integer
        Public Property UpperPlotProgressRange As Integer
        Public Property PlotProgressPos As Integer
        Public Property LowerSheetProgressRange As Integer
        Public Property UpperSheetProgressRange As Integer
        Public Property SheetProgressPos As Integer
        Public Property IsVisible As Boolean
        Public Sub OnBeginPlot()
        End Sub
        Public Sub OnEndPlot()
        End Sub
        Public Sub OnBeginSheet()
        End Sub
        Public Sub OnEndSheet()
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public NotInheritable Class PlotFactory
        Private Sub New()
        End Sub
        Friend Shared State As ProcessPlotState = ProcessPlotState.NotPlotting
        Public Shared ReadOnly Property ProcessPlotState As ProcessPlotState
            Get
                Return State
            End Get
        End Property
        Public Shared Function CreatePublishEngine() As PlotEngine
            Return New PlotEngine()
        End Function
    End Class

    ''' <summary>
    ''' Plots to a file: at the end of the document the layout's entities inside the plot window are
    ''' drawn (black on white) on an image of the media's size in pixels, "UserDefinedRaster (W x H...)".
    ''' </summary>
    Public Class PlotEngine
        Implements IDisposable

        Private Info As PlotInfo
        Private FileName As String

        Friend Sub New()
        End Sub

        Public Sub BeginPlot(progress As PlotProgressDialog, parameters As Object)
            PlotFactory.State = ProcessPlotState.ForegroundPlotting
        End Sub

        ''' <summary>
        ''' The copies argument is ignored, and when plotToFile is False nothing is output at all;
        ''' AutoCAD would send the plot to the device.
        ''' </summary>
        Public Sub BeginDocument(plotInfo As PlotInfo, documentName As String, parameters As Object, copies As Integer, plotToFile As Boolean, fileName As String)
            Info = plotInfo
            Me.FileName = If(plotToFile, fileName, Nothing)
        End Sub

        Public Sub BeginPage(pageInfo As PlotPageInfo, plotInfo As PlotInfo, lastPage As Boolean, parameters As Object)
        End Sub

        Public Sub BeginGenerateGraphics(parameters As Object)
        End Sub

        Public Sub EndGenerateGraphics(parameters As Object)
        End Sub

        Public Sub EndPage(parameters As Object)
        End Sub

        Public Sub EndDocument(parameters As Object)
            If FileName IsNot Nothing AndAlso Info IsNot Nothing Then WriteImage()
        End Sub

        Public Sub EndPlot(parameters As Object)
            PlotFactory.State = ProcessPlotState.NotPlotting
        End Sub

        Private Sub WriteImage()
            Dim Settings As PlotSettings = Info.OverrideSettings
            Dim Width As Integer = 800, Height As Integer = 600
            ' The pixel size comes from the numbers in the media name, or 800 x 600 without them;
            ' AutoCAD takes the media size from the plotter configuration.
            Dim Media As Match = Regex.Match(If(Settings Is Nothing, "", Settings.CanonicalMediaName), "([0-9.]+)\s*x\s*([0-9.]+)", RegexOptions.IgnoreCase)
            If Media.Success Then
                Width = Math.Max(1, CInt(Double.Parse(Media.Groups(1).Value, CultureInfo.InvariantCulture)))
                Height = Math.Max(1, CInt(Double.Parse(Media.Groups(2).Value, CultureInfo.InvariantCulture)))
            End If
            Dim Db As Database = Info.Layout.Database
            Dim Window As Extents2d = PlotWindow(Settings, Db)
            Dim SpanX As Double = Math.Max(Window.MaxPoint.X - Window.MinPoint.X, 0.000000001)
            Dim SpanY As Double = Math.Max(Window.MaxPoint.Y - Window.MinPoint.Y, 0.000000001)
            Dim ToPixel As Func(Of Point3d, PointF) = Function(p) New PointF(CSng((p.X - Window.MinPoint.X) / SpanX * Width), CSng(Height - (p.Y - Window.MinPoint.Y) / SpanY * Height))
            Using Img As New Bitmap(Width, Height)
                Using G As Graphics = Graphics.FromImage(Img)
                    G.Clear(Color.White)
                    Using Tr As Transaction = Db.TransactionManager.StartTransaction()
                        Dim Lyo As Layout = CType(Tr.GetObject(Info.Layout, OpenMode.ForRead), Layout)
                        Dim Space As BlockTableRecord = CType(Tr.GetObject(Lyo.BlockTableRecordId, OpenMode.ForRead), BlockTableRecord)
                        ' Every entity is drawn in black, with no layer visibility, colour or plot
                        ' style applied, unlike an AutoCAD plot.
                        For Each Id As ObjectId In Space
                            Dim Ent As Entity = TryCast(Tr.GetObject(Id, OpenMode.ForRead), Entity)
                            If Ent Is Nothing OrElse Ent.IsErased Then Continue For
                            If TypeOf Ent Is DBText Then
                                Dim Txt As DBText = CType(Ent, DBText)
                                Dim Size As Single = CSng(Math.Max(1, Txt.Height / SpanY * Height))
                                Using F As New Font(FontFamily.GenericSansSerif, Size, GraphicsUnit.Pixel)
                                    Dim At As PointF = ToPixel(Txt.Position)
                                    G.DrawString(Txt.TextString, F, Brushes.Black, At.X, At.Y - Size)
                                End Using
                                Continue For
                            End If
                            Dim Pts As List(Of Point3d) = EditorInput.Selection.SamplePoints(Ent)
                            If TypeOf Ent Is Curve AndAlso Pts.Count > 1 Then
                                ' The samples along the curve come first, in order (65 of them).
                                Dim Along As PointF() = Pts.Take(65).Select(ToPixel).ToArray()
                                G.DrawLines(Pens.Black, Along)
                            ElseIf Pts.Count > 0 Then
                                Dim P As PointF = ToPixel(Pts(0))
                                G.FillRectangle(Brushes.Black, P.X - 1, P.Y - 1, 3, 3)
                            End If
                        Next
                        Tr.Commit()
                    End Using
                End Using
                Dim Ext As String = Path.GetExtension(FileName).ToLowerInvariant()
                ' The image format follows the file's extension; in AutoCAD the output format is
                ' set by the plotter configuration.
                Dim Fmt As ImageFormat = If(Ext = ".jpg" OrElse Ext = ".jpeg", ImageFormat.Jpeg, If(Ext = ".bmp", ImageFormat.Bmp, If(Ext = ".tif" OrElse Ext = ".tiff", ImageFormat.Tiff, ImageFormat.Png)))
                Img.Save(FileName, Fmt)
            End Using
        End Sub

        ' The window set on the settings; without one, the extents of the drawing.
        Private Shared Function PlotWindow(settings As PlotSettings, db As Database) As Extents2d
            Try
                Dim Settled As Object = settings
                ' A window set on the settings is used whatever the plot type; AutoCAD plots that
                ' window only when the plot type is Window.
                Return CType(Settled.PlotWindowArea, Extents2d)
            Catch ex As System.Exception
            End Try
            Dim Ext As New Extents2d(New Point2d(0, 0), New Point2d(1, 1))
            Dim First As Boolean = True
            For Each Id As ObjectId In EditorInput.Selection.AllEntities(db)
                Using Tr As Transaction = db.TransactionManager.StartTransaction()
                    Try
                        Dim E As Extents3d = CType(Tr.GetObject(Id, OpenMode.ForRead), Entity).GeometricExtents
                        Dim Lo As New Point2d(E.MinPoint.X, E.MinPoint.Y), Hi As New Point2d(E.MaxPoint.X, E.MaxPoint.Y)
                        If First Then
                            Ext = New Extents2d(Lo, Hi)
                            First = False
                        Else
                            Ext = New Extents2d(New Point2d(Math.Min(Ext.MinPoint.X, Lo.X), Math.Min(Ext.MinPoint.Y, Lo.Y)),
                                                New Point2d(Math.Max(Ext.MaxPoint.X, Hi.X), Math.Max(Ext.MaxPoint.Y, Hi.Y)))
                        End If
                    Catch ex As System.Exception
                    End Try
                    Tr.Commit()
                End Using
            Next
            Return Ext
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            PlotFactory.State = ProcessPlotState.NotPlotting
        End Sub
    End Class

End Namespace
