Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface

Public Class SurPadDesJig : Inherits DrawJig

  ''' <summary>
  ''' Color index passed to SubEntityTraits.Color in WorldDraw.
  ''' </summary>
  Public DrwCol As Integer = 8
  Public JigPnt As Point3d
  Public CalVol As Boolean = False
  Public SurNam As String = ""

#Region "Private Class Level Fields"

  Private BldCls As PadBuilder  'Class object used to build point list
  ''' <summary>
  ''' Set while a recalculation runs, so a sample arriving meanwhile does not start another one.
  ''' </summary>
  Private PrcAct As Boolean = False
  Private MsgStr As String = ""
  Private LstPnt As Point3d = New Point3d

#End Region

#Region "DrawJig Members"

  ''' <summary>
  ''' The tooltip handler is attached only for the duration of this drag.
  ''' </summary>
  Public Function DragMe(ByRef BlkPnt As Point3d,
                         ByRef UseCls As PadBuilder) As PromptResult

    'Set local objects
    LstPnt = BlkPnt
    BldCls = UseCls

    'Add event handler
    AddHandler SupExtEditor.ActEdt().PointMonitor, AddressOf CallBack

    'Request jig action, again after each up or down keyword
    Dim JigRes As PromptResult = SupExtEditor.ActEdt().Drag(Me)
    Do While JigRes.Status = PromptStatus.Keyword
      JigRes = SupExtEditor.ActEdt().Drag(Me)
    Loop

    'Remove event handler
    RemoveHandler SupExtEditor.ActEdt().PointMonitor, AddressOf CallBack

    'Return result
    Return JigRes

  End Function
  Private Sub CallBack(ByVal sender As Object,
                       ByVal e As Autodesk.AutoCAD.EditorInput.PointMonitorEventArgs)

    'Update tooltip
    If DotNetSupp.GenStrings.IsValid(MsgStr) Then
      e.AppendToolTipText(MsgStr)
    End If

  End Sub
  Protected Overrides Function Sampler(JigPmt As JigPrompts) As SamplerStatus

    'Initialize
    Dim JigOpt As New JigPromptPointOptions

    'Add key workds
    With JigOpt
      .Keywords.Add("+")
      .Keywords.Add("-")
      .UserInputControls = UserInputControls.Accept3dCoordinates Or
                           UserInputControls.NullResponseAccepted

      'Set message
      .Message = "DS> Drop Point:"

    End With

    'Request point value
    Dim JigRes As PromptPointResult = JigPmt.AcquirePoint(JigOpt)

    'Get point vector
    Dim VcrMov As Vector3d = LstPnt.GetVectorTo(JigRes.Value)
    ' The "+" and "-" keywords add one unit up or down in Z on top of the cursor move.
    If JigRes.Status = PromptStatus.Keyword Then
      Select Case JigRes.StringResult
        Case "+"
          VcrMov = New Vector3d(VcrMov.X, VcrMov.Y, VcrMov.Z + 1.0)
        Case "-"
          VcrMov = New Vector3d(VcrMov.X, VcrMov.Y, VcrMov.Z - 1.0)
      End Select
    End If

    'Drag point object
    If Not VcrMov.IsZeroLength AndAlso Not PrcAct Then
      PrcAct = True

      'Initialize
      MsgStr = "Calculating ..."

      'Get pad points
      Dim PadLst As List(Of Point3d) = BldCls.GetPadBase
      ' The extents are taken before the move below, so the shown elevations come from the outline
      ' as it stood before this sample.
      Dim PadExt As Extents3d = SupExtPoint3d.Extents(PadLst)

      '...Update group and relative databases

      'Move pad base
      BldCls.MovePadBase(VcrMov)

      'Start transaction
      Using ActTrn As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction

        'Build vectors and verify boundaries
        BldCls.BuildVectors()
        BldCls.ProjectVectors()
        BldCls.BuildBoundary()

        'Done
        ActTrn.Commit()

      End Using

      'Set message
      MsgStr = ""
      MsgStr &= "MinElv: " & PadExt.MinPoint.Z.ToString("0.0") & vbCrLf
      MsgStr &= "MaxElv: " & PadExt.MaxPoint.Z.ToString("0.0")

      '...Output cut and fill information

      'If closed and display flag is set
      If CalVol And SupExtPoint3d.IsClosed(PadLst) Then

        'Iterate desgin surface item array and initialize cut fill arrays
        Dim VolRes As Dictionary(Of String, String)
        VolRes = BldCls.CalcVolumes()

        'Test for volumes
        For Each UseRes As KeyValuePair(Of String, String) In VolRes
          ' The line break goes only between entries, never before the first.
          MsgStr = MsgStr & IIf(DotNetSupp.GenStrings.IsValid(MsgStr), vbCrLf, "")
          MsgStr &= UseRes.Key & ": " & UseRes.Value
        Next

      End If

      'Clean up
      SupExtEditor.SetStatus(SupExtEditor.ActEdt(), MsgStr.Replace(vbCrLf, "   "))
      PrcAct = False

    End If

    'Set last point
    LstPnt = JigRes.Value

    ' An unchanged point returns NoChange so no redraw happens. A point or an up or down
    ' keyword returns OK; any other status falls to Cancel.
    If JigRes.Value = JigPnt Then
      Return SamplerStatus.NoChange
    Else
      JigPnt = JigRes.Value
      Select Case JigRes.Status
        Case PromptStatus.OK, PromptStatus.Keyword
          Return SamplerStatus.OK
        Case Else
          Return SamplerStatus.Cancel
      End Select
    End If

  End Function
  Protected Overrides Function WorldDraw(WldDrw As WorldDraw) As Boolean

    'Initialize
    Dim PadLst As List(Of Point3d) = BldCls.GetPadBase
    Dim VecLst As List(Of Segment) = BldCls.GetVectors
    Dim BndLst As List(Of Point3d) = BldCls.GetBoundary

    '...Draw jigged objects
    WldDrw.SubEntityTraits.Color = CShort(DrwCol)
    ' The pad and boundary lists repeat their first point, so drawing consecutive pairs closes
    ' each loop.
    For PntInd As Integer = 0 To PadLst.Count - 1
      If PntInd > 0 Then
        WldDrw.Geometry.WorldLine(PadLst(PntInd - 1), PadLst(PntInd))
      End If
    Next
    For SegInd As Integer = 0 To VecLst.Count - 1
      WldDrw.Geometry.WorldLine(VecLst(SegInd).BegPnt,
                                VecLst(SegInd).EndPnt)
    Next

    '...Boundary

    For BndInd As Integer = 0 To BndLst.Count - 1
      If BndInd > 0 Then
        WldDrw.Geometry.WorldLine(BndLst(BndInd - 1),
                                  BndLst(BndInd))
      End If
    Next

    'Done
    Return True

  End Function

#End Region

End Class
