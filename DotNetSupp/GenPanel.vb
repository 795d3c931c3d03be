Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Globalization
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms

Namespace DotNetSupp

    ''' <summary>A plain panel used as a small map view: background vectors loaded from a file, overlays
    ''' added as commands, drawn in a world window that keeps its aspect.
    ''' Overlay commands (fields split by "|", numbers in world units unless said):
    '''   S|a|r|g|b|w        pen colour (alpha, red, green, blue) and width in pixels (0 = 1) for what follows
    '''   L|x1|y1|x2|y2      line
    '''   P|x,y|x,y|...      polyline
    '''   C|x|y|r            circle of r pixels round the point
    '''   A|x|y|h|text       text of h points at the point
    '''   R|x1|y1|x2|y2|a,r,g,b|a,r,g,b   rectangle with outline and fill colours
    ''' A vector file holds one polyline a line, as x,y pairs split by blanks or "|"; lines that hold no pair are skipped.</summary>
    Public Module GenPanel

        ''' <summary>
        ''' Per-panel drawing state. Vectors hold world coordinates, and the overlay strings are
        ''' parsed again on every paint. The four bounds mean something only once HasWindow is True;
        ''' until then PanelPaint draws nothing.
        ''' </summary>
        Private Class PanelState
            Public Vectors As New List(Of PointF())
            Public Overlays As New List(Of String)
            Public HasWindow As Boolean
            Public MinX, MinY, MaxX, MaxY As Double
        End Class

        ''' <summary>
        ''' Keyed weakly by the control, so a panel's state goes away with the panel and does not
        ''' keep it alive. No explicit removal is needed.
        ''' </summary>
        Private ReadOnly States As New ConditionalWeakTable(Of Control, PanelState)

        ''' <summary>
        ''' Creates the state on first use and hooks Paint and Resize only at that moment. Each
        ''' panel therefore gets its handlers exactly once, whichever public method touches it
        ''' first.
        ''' </summary>
        Private Function StateOf(ByVal Pan As Control) As PanelState
            Dim Sta As PanelState = Nothing
            If States.TryGetValue(Pan, Sta) Then Return Sta
            Sta = New PanelState
            States.Add(Pan, Sta)
            AddHandler Pan.Paint, AddressOf PanelPaint
            AddHandler Pan.Resize, AddressOf PanelResize
            Return Sta
        End Function

        ''' <summary>
        ''' Paint derives its scale from the current client size, so invalidating is all a resize
        ''' needs.
        ''' </summary>
        Private Sub PanelResize(ByVal sender As Object, ByVal e As EventArgs)
            DirectCast(sender, Control).Invalidate()
        End Sub

        ''' <summary>Removes the vectors, the overlays and the window.</summary>
        Public Sub ClearAll(ByVal Pan As Control)
            Dim Sta As PanelState = StateOf(Pan)
            ' With HasWindow cleared, nothing is drawn until SetWindow is called or LoadVectors
            ' fits the window to new data.
            Sta.Vectors.Clear() : Sta.Overlays.Clear() : Sta.HasWindow = False
            Pan.Invalidate()
        End Sub

        ''' <summary>Removes the overlays only.</summary>
        Public Sub ClearOverlays(ByVal Pan As Control)
            StateOf(Pan).Overlays.Clear()
            Pan.Invalidate()
        End Sub

        ''' <summary>Adds an overlay command (see the module's summary).</summary>
        Public Sub AddOverlay(ByVal Pan As Control, ByVal Command As String)
            ' The command is only stored and no redraw is asked for. It shows at the next paint,
            ' so call RedrawAll after adding a batch.
            If String.IsNullOrEmpty(Command) Then Exit Sub
            StateOf(Pan).Overlays.Add(Command)
        End Sub

        ''' <summary>Loads the background vectors from the file (nothing when it is missing).</summary>
        Public Sub LoadVectors(ByVal Pan As Control, ByVal FilNam As String)
            ' Fetched before the file check, so the handlers are hooked even when the file is
            ' missing.
            Dim Sta As PanelState = StateOf(Pan)
            If String.IsNullOrEmpty(FilNam) OrElse Not File.Exists(FilNam) Then Exit Sub
            ' Vectors are appended to those already loaded. The token "3,4" gives the point (3,
            ' 4), and "3,4,5" also gives (3, 4) because extra parts are ignored. A line with fewer
            ' than two valid points is dropped, since DrawLines needs at least two.
            For Each Lin As String In File.ReadLines(FilNam)
                Dim Pts As New List(Of PointF)
                For Each Tok As String In Lin.Split(New Char() {" "c, "|"c, vbTab(0)}, StringSplitOptions.RemoveEmptyEntries)
                    Dim Xy() As String = Tok.Split(","c)
                    Dim X, Y As Double
                    If Xy.Length >= 2 AndAlso Double.TryParse(Xy(0), NumberStyles.Float, CultureInfo.InvariantCulture, X) AndAlso
                       Double.TryParse(Xy(1), NumberStyles.Float, CultureInfo.InvariantCulture, Y) Then Pts.Add(New PointF(CSng(X), CSng(Y)))
                Next
                If Pts.Count > 1 Then Sta.Vectors.Add(Pts.ToArray)
            Next
            ' The window is fitted to the extent of all vectors, earlier loads included, but only
            ' when none is set. A window set before loading is kept.
            If Not Sta.HasWindow AndAlso Sta.Vectors.Count > 0 Then
                Dim All = Sta.Vectors.SelectMany(Function(V) V)
                SetWindow(Pan, All.Min(Function(P) P.X), All.Min(Function(P) P.Y), All.Max(Function(P) P.X), All.Max(Function(P) P.Y))
            End If
        End Sub

        ''' <summary>Sets the world window shown (the panel shows at least this area, centred).</summary>
        Public Sub SetWindow(ByVal Pan As Control, ByVal MinX As Double, ByVal MinY As Double, ByVal MaxX As Double, ByVal MaxY As Double)
            Dim Sta As PanelState = StateOf(Pan)
            ' The limits are sorted, so the corners may be given in either order.
            Sta.MinX = Math.Min(MinX, MaxX) : Sta.MaxX = Math.Max(MinX, MaxX)
            Sta.MinY = Math.Min(MinY, MaxY) : Sta.MaxY = Math.Max(MinY, MaxY)
            Sta.HasWindow = True
            Pan.Invalidate()
        End Sub

        ''' <summary>Draws the panel again now.</summary>
        Public Sub RedrawAll(ByVal Pan As Control)
            ' Makes sure the Paint handler is hooked before forcing a paint.
            StateOf(Pan)
            ' A redraw asked for from the panel's own Paint handlers is the paint under way.
            If Not Redrawing.Add(Pan) Then Exit Sub
            Try
                ' Update paints synchronously at once, instead of leaving the invalidated area to
                ' the message queue.
                Pan.Invalidate()
                Pan.Update()
            Finally
                Redrawing.Remove(Pan)
            End Try
        End Sub

        ''' <summary>
        ''' Shared by all panels; it holds the panels whose RedrawAll is in progress.
        ''' </summary>
        Private ReadOnly Redrawing As New HashSet(Of Control)

        ''' <summary>Fits the drawing to the panel's new size and draws it again.</summary>
        Public Sub ResizeAll(ByVal Pan As Control)
            RedrawAll(Pan)
        End Sub

        ''' <summary>
        ''' Invariant culture is tried first, so "1.5" reads the same on every machine; the current
        ''' culture is the fallback. Text that neither accepts gives 0, so a bad coordinate lands at
        ''' world 0 rather than failing.
        ''' </summary>
        Private Function Num(ByVal Txt As String) As Double
            Dim Res As Double
            If Double.TryParse(Txt.Trim, NumberStyles.Float, CultureInfo.InvariantCulture, Res) Then Return Res
            If Double.TryParse(Txt.Trim, NumberStyles.Float, CultureInfo.CurrentCulture, Res) Then Return Res
            Return 0
        End Function

        ''' <summary>
        ''' Takes "a,r,g,b". Fewer than four parts gives black, and extra parts are ignored.
        ''' </summary>
        Private Function ColorOf(ByVal Txt As String) As Color
            Dim Prt() As String = Txt.Split(","c)
            If Prt.Length < 4 Then Return Color.Black
            Return Color.FromArgb(Clamp(Num(Prt(0))), Clamp(Num(Prt(1))), Clamp(Num(Prt(2))), Clamp(Num(Prt(3))))
        End Function

        ''' <summary>
        ''' Limits to the 0 to 255 range a colour channel accepts: 300 gives 255 and -5 gives 0.
        ''' </summary>
        Private Function Clamp(ByVal Val As Double) As Integer
            Return CInt(Math.Max(0, Math.Min(255, Val)))
        End Function

        Private Sub PanelPaint(ByVal sender As Object, ByVal e As PaintEventArgs)
            Dim Pan As Control = DirectCast(sender, Control)
            Dim Sta As PanelState = Nothing
            ' Looks the state up without creating it. A panel without a window stays blank.
            If Not States.TryGetValue(Pan, Sta) OrElse Not Sta.HasWindow Then Exit Sub
            ' Kept at least 1 so a minimised panel does not yield zero sizes.
            Dim Wid As Double = Math.Max(1, Pan.ClientSize.Width), Hgt As Double = Math.Max(1, Pan.ClientSize.Height)
            ' A zero-width window, such as a single point, still gives a finite scale.
            Dim Dx As Double = Math.Max(Sta.MaxX - Sta.MinX, 0.000000001), Dy As Double = Math.Max(Sta.MaxY - Sta.MinY, 0.000000001)
            ' The smaller ratio keeps one scale on both axes and fits the whole window. A 100 by
            ' 50 world window on a 400 by 400 panel gives min(4, 8) = 4: 400 pixels wide and 200
            ' tall, with the extra space above and below.
            Dim Scl As Double = Math.Min(Wid / Dx, Hgt / Dy)
            Dim CenX As Double = (Sta.MinX + Sta.MaxX) / 2, CenY As Double = (Sta.MinY + Sta.MaxY) / 2
            ' The window centre maps to the panel centre. Y is negated because screen y grows
            ' downward.
            Dim ToScr As Func(Of Double, Double, PointF) =
                Function(X As Double, Y As Double) New PointF(CSng(Wid / 2 + (X - CenX) * Scl), CSng(Hgt / 2 - (Y - CenY) * Scl))
            Dim G As Graphics = e.Graphics
            G.SmoothingMode = SmoothingMode.AntiAlias
            ' Background vectors are drawn first in grey, then the overlays on top in the order
            ' they were added.
            Using VecPen As New Pen(Color.Gray, 1)
                For Each Vec As PointF() In Sta.Vectors
                    G.DrawLines(VecPen, Vec.Select(Function(P) ToScr(P.X, P.Y)).ToArray)
                Next
            End Using
            ' An S command changes the pen for every later command in this paint. Each paint
            ' starts again from black, width 1.
            Dim PenCol As Color = Color.Black, PenWid As Single = 1
            For Each Cmd As String In Sta.Overlays
                Dim F() As String = Cmd.Split("|"c)
                Try
                    ' Unknown command letters draw nothing.
                    Select Case F(0).Trim.ToUpperInvariant
                        Case "S"
                            ' With too few fields the index fails before the assignment, so the
                            ' pen keeps its earlier colour.
                            PenCol = Color.FromArgb(Clamp(Num(F(1))), Clamp(Num(F(2))), Clamp(Num(F(3))), Clamp(Num(F(4))))
                            ' Widths below 1, including 0, become 1.
                            PenWid = If(F.Length > 5, CSng(Math.Max(1, Num(F(5)))), 1)
                        Case "L"
                            Using P As New Pen(PenCol, PenWid)
                                G.DrawLine(P, ToScr(Num(F(1)), Num(F(2))), ToScr(Num(F(3)), Num(F(4))))
                            End Using
                        Case "P"
                            Dim Pts As New List(Of PointF)
                            For I As Integer = 1 To F.Length - 1
                                Dim Xy() As String = F(I).Split(","c)
                                If Xy.Length >= 2 Then Pts.Add(ToScr(Num(Xy(0)), Num(Xy(1))))
                            Next
                            If Pts.Count > 1 Then
                                Using P As New Pen(PenCol, PenWid)
                                    G.DrawLines(P, Pts.ToArray)
                                End Using
                            End If
                        Case "C"
                            Dim C As PointF = ToScr(Num(F(1)), Num(F(2)))
                            ' The radius is in pixels and does not scale with the window; it
                            ' defaults to 2.
                            Dim R As Single = CSng(If(F.Length > 3, Num(F(3)), 2))
                            Using P As New Pen(PenCol, PenWid)
                                G.DrawEllipse(P, C.X - R, C.Y - R, 2 * R, 2 * R)
                            End Using
                        Case "A"
                            Dim C As PointF = ToScr(Num(F(1)), Num(F(2)))
                            ' Defaults to 8 points and is never below 1. The text's top-left
                            ' corner sits at the point.
                            Dim Siz As Single = CSng(Math.Max(1, If(F.Length > 3, Num(F(3)), 8)))
                            Using Fnt As New Font(Pan.Font.FontFamily, Siz), Brs As New SolidBrush(PenCol)
                                G.DrawString(If(F.Length > 4, F(4), ""), Fnt, Brs, C)
                            End Using
                        Case "R"
                            Dim P1 As PointF = ToScr(Num(F(1)), Num(F(2))), P2 As PointF = ToScr(Num(F(3)), Num(F(4)))
                            ' After the y flip the corners may come in any order, so the rectangle
                            ' is rebuilt from the minimum and the absolute size.
                            Dim Rct As New RectangleF(Math.Min(P1.X, P2.X), Math.Min(P1.Y, P2.Y), Math.Abs(P2.X - P1.X), Math.Abs(P2.Y - P1.Y))
                            ' The fill comes before the outline so the outline stays visible.
                            If F.Length > 6 Then
                                Using Brs As New SolidBrush(ColorOf(F(6)))
                                    G.FillRectangle(Brs, Rct)
                                End Using
                            End If
                            ' The outline uses field 5's colour when given, otherwise the current
                            ' pen colour.
                            Using P As New Pen(If(F.Length > 5, ColorOf(F(5)), PenCol), PenWid)
                                G.DrawRectangle(P, Rct.X, Rct.Y, Rct.Width, Rct.Height)
                            End Using
                    End Select
                Catch ex As IndexOutOfRangeException
                    ' A command with too few fields draws nothing.
                End Try
            Next
        End Sub

    End Module

End Namespace
