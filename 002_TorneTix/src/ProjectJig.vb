Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Drags a projection line off a base figure onto a surface: the line starts on the base curve at
''' the point nearest the cursor (PrjRefPnt, with the curve's elevation), runs toward the cursor at
''' the grade PrjUseSlp (percent; down where the surface lies below the start, up where it lies
''' above) and ends where it meets surface PrjSurNam (PrjUsePnt). Without a meeting within the
''' search reach it ends at the cursor.
''' </summary>
Public Class ProjectJig
    Inherits EntityJig

    Public Property PrjCrvObj As Curve
    Public Property PrjCrvFlt As Curve
    Public Property PrjSurNam As String = ""
    Public Property PrjUseSlp As Double
    Public Property PrjRefPnt As Point3d
    Public Property PrjUsePnt As Point3d

    Private JigLin As Line
    Private JigCur As Point3d
    Private JigFst As Boolean = True

    Public Sub New(ByVal UseLin As Line)
        MyBase.New(UseLin)
        JigLin = UseLin
    End Sub

    ''' <summary>
    ''' Runs the drag; OK when a direction was picked.
    ''' </summary>
    Public Function Run() As PromptStatus
        Return SupExtEditor.ActEdt.Drag(Me).Status
    End Function

    Protected Overrides Function Sampler(ByVal JigPmt As JigPrompts) As SamplerStatus
        Dim PntOpt As New JigPromptPointOptions(vbLf & "DS> Projection Direction:")
        Dim PntRes As PromptPointResult = JigPmt.AcquirePoint(PntOpt)
        If PntRes.Status <> PromptStatus.OK Then Return SamplerStatus.Cancel
        If Not JigFst AndAlso PntRes.Value.IsEqualTo(JigCur) Then Return SamplerStatus.NoChange
        JigFst = False
        JigCur = PntRes.Value
        Return SamplerStatus.OK
    End Function

    Protected Overrides Function Update() As Boolean
        If PrjCrvObj Is Nothing OrElse PrjCrvFlt Is Nothing Then Return False
        ' The nearest point in plan, with the elevation the base curve has there.
        Dim FltPnt As Point3d = PrjCrvFlt.GetClosestPointTo(New Point3d(JigCur.X, JigCur.Y, PrjCrvFlt.StartPoint.Z), False)
        Dim RefPnt As Point3d = PrjCrvObj.GetPointAtParameter(PrjCrvFlt.GetParameterAtPoint(FltPnt))
        PrjRefPnt = RefPnt
        Dim DirX As Double = JigCur.X - RefPnt.X, DirY As Double = JigCur.Y - RefPnt.Y
        Dim CurLen As Double = Math.Sqrt(DirX * DirX + DirY * DirY)
        If CurLen = 0 Then
            PrjUsePnt = RefPnt
        Else
            DirX /= CurLen : DirY /= CurLen
            Dim GrdVal As Double = Math.Abs(PrjUseSlp) / 100.0
            Dim SurRef As Double = Surfaces.ElevAtPoint(RefPnt, PrjSurNam)
            Dim GrdSgn As Double = If(SurRef > -32767 AndAlso SurRef > RefPnt.Z, 1.0, -1.0)
            ' Height of the line above the surface at plan distance DisVal; the meeting is where
            ' it changes sign.
            Dim GapAt = Function(DisVal As Double) As Double
                            Dim TstPnt As New Point3d(RefPnt.X + DirX * DisVal, RefPnt.Y + DirY * DisVal, 0)
                            Dim SurElv As Double = Surfaces.ElevAtPoint(TstPnt, PrjSurNam)
                            If SurElv <= -32767 Then Return Double.NaN
                            Return RefPnt.Z + GrdSgn * GrdVal * DisVal - SurElv
                        End Function
            Dim MaxLen As Double = Math.Max(CurLen * 4.0, 1.0)
            Dim StpLen As Double = MaxLen / 400.0
            Dim PrvDis As Double = 0.0, PrvGap As Double = GapAt(0.0)
            Dim HitDis As Double = -1.0
            Dim CurDis As Double = StpLen
            While CurDis <= MaxLen
                Dim CurGap As Double = GapAt(CurDis)
                If Not Double.IsNaN(CurGap) AndAlso Not Double.IsNaN(PrvGap) AndAlso Math.Sign(CurGap) <> Math.Sign(PrvGap) Then
                    ' Halving between the two samples that straddle the surface.
                    Dim LowDis As Double = PrvDis, HigDis As Double = CurDis, LowGap As Double = PrvGap
                    For HlfItr As Integer = 1 To 40
                        Dim MidDis As Double = (LowDis + HigDis) / 2.0
                        Dim MidGap As Double = GapAt(MidDis)
                        If Double.IsNaN(MidGap) OrElse Math.Sign(MidGap) = Math.Sign(LowGap) Then
                            LowDis = MidDis : LowGap = If(Double.IsNaN(MidGap), LowGap, MidGap)
                        Else
                            HigDis = MidDis
                        End If
                    Next
                    HitDis = (LowDis + HigDis) / 2.0
                    Exit While
                End If
                PrvDis = CurDis : PrvGap = CurGap
                CurDis += StpLen
            End While
            If HitDis < 0 Then HitDis = CurLen
            PrjUsePnt = New Point3d(RefPnt.X + DirX * HitDis, RefPnt.Y + DirY * HitDis, RefPnt.Z + GrdSgn * GrdVal * HitDis)
        End If
        JigLin.StartPoint = PrjRefPnt
        JigLin.EndPoint = PrjUsePnt
        Return True
    End Function

End Class
