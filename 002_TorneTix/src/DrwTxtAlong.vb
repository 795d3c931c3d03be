' Lets the user define or edit text laid along a path, stored as DSMW_UPDATE extended data on a
' block reference, and places the characters of such text along a curve. ObjectText prompts for an
' entity and fills DrwTxtAlongForm, either from the xdata on a picked block reference or from
' database defaults. On OK it writes the settings back as xdata, first creating an anonymous block
' reference at the pick point when the picked entity is not a block reference, and passes the id
' to AppCommand.ObjectUpdate. Text takes a curve, a start point and a TextParameters value whose
' fields match the stored settings. It returns one rotated DBText per non-space character stepped
' along the curve.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Module DrwTxtAlong

    Public Sub ObjectText()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim CmdNam As String = "DrwTxtAlo"
        Dim PrmPnt As PromptEntityOptions = New PromptEntityOptions _
            (ControlChars.CrLf & _
             "DS> Select Existing Text or Linear Object at Start Point:")
        Dim PrmPntRes As PromptEntityResult = SupExtEditor.ActEdt().GetEntity(PrmPnt)

        ' A cancelled or failed pick ends the command before the dialog or the transaction exists.
        If Not PrmPntRes.Status = PromptStatus.OK Then
            Exit Sub
        End If

        ' Both the dialog and the transaction are disposed at End Using, so the early Exit Sub
        ' below leaves without Commit and the transaction is rolled back.
        Using DlgFrm As New DrwTxtAlongForm, _
            TxaTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim BlkTblRcdObj As BlockTableRecord = _
                SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs(), OpenMode.ForWrite)
            ' The name-keyed style dictionary both fills the style list and, at save time, maps
            ' the chosen name back to a style handle.
            Dim TxtSblDic As Dictionary(Of String, ObjectId) = SupExtDatabase.StyleDictionary(SupExtDatabase.ActDbs, False)
            For Each StlEnt As KeyValuePair(Of String, ObjectId) In TxtSblDic
                DlgFrm.TxtSty.Items.Add(StlEnt.Key)
            Next 'StlEnt
            Dim BlkRefObj As BlockReference = Nothing

            Dim EntObj As Entity = DirectCast _
                (PrmPntRes.ObjectId.GetObject(OpenMode.ForWrite), Entity)

            If TypeOf EntObj Is BlockReference Then
                ' Only block references carrying DSMW_UPDATE xdata can be edited, and any other
                ' block reference ends the command.
                Dim RbfXdt As ResultBuffer = EntObj.GetXDataForApplication("DSMW_UPDATE")
                If RbfXdt Is Nothing Then Exit Sub
                ' Item 0 is the application name, and items 1 to 8 follow the order written at
                ' save time: tag, text, position, spacing, height, style handle, reverse flag,
                ' offset.
                Dim RbfOld As Array = RbfXdt.AsArray
                Dim TxtInp As String = CStr(DirectCast(RbfOld(1), TypedValue).Value)
                DlgFrm.TxtStr.Text = CStr(DirectCast(RbfOld(2), TypedValue).Value)
                ' Position is stored 1-based and the list index is 0-based, so a stored 2 selects
                ' index 1.
                DlgFrm.LinPos.SelectedIndex = CInt(DirectCast(RbfOld(3), TypedValue).Value - 1)
                DlgFrm.SpcFac.Value = CDec(DirectCast(RbfOld(4), TypedValue).Value)
                DlgFrm.TxtHgt.Value = CDec(DirectCast(RbfOld(5), TypedValue).Value)
                Dim TxtSty As ObjectId = SupExtObjectId.ObjMix2Oid(DirectCast(RbfOld(6), TypedValue).Value.ToString)
                Dim TxtSet As TextStyleTableRecord = _
                    DirectCast(TxtSty.GetObject(OpenMode.ForRead), TextStyleTableRecord)
                DlgFrm.TxtSty.Text = TxtSet.Name
                DlgFrm.TxtRev.Checked = CBool(DirectCast(RbfOld(7), TypedValue).Value)
                DlgFrm.VerOfs.Value = CDec(DirectCast(RbfOld(8), TypedValue).Value)
            Else
                Dim TxtSty As TextStyleTableRecord = _
                    DirectCast(SupExtDatabase.ActDbs.Textstyle.GetObject(OpenMode.ForRead), TextStyleTableRecord)
                DlgFrm.TxtStr.Text = ""
                DlgFrm.LinPos.SelectedIndex = 0
                DlgFrm.TxtSty.Text = TxtSty.Name
                DlgFrm.TxtHgt.Value = SupExtDatabase.ActDbs.Textsize
                DlgFrm.TxtRev.Checked = False
                ' Spacing and offset default to fractions of the text height. A height of 2.5
                ' gives spacing 0.0625 and offset 0.625.
                DlgFrm.SpcFac.Value = CDec(DlgFrm.TxtHgt.Value * 0.025)
                DlgFrm.VerOfs.Value = CDec(DlgFrm.TxtHgt.Value * 0.25)
                ' Under a debugger the text box is prefilled with a sample string.
                If Debugger.IsAttached Then
                    DlgFrm.TxtStr.Text = "1600 Pennsylvania Avenue"
                End If 'Debugger
            End If 'BlkRef
            DlgFrm.ShowDialog()

            If DlgFrm.DialogResult = DialogResult.OK Then
                If TypeOf EntObj Is BlockReference Then
                    BlkRefObj = DirectCast(EntObj, BlockReference)
                Else
                    ' A fresh anonymous block reference is inserted at the picked point, not at a
                    ' point computed on the selected object.
                    BlkRefObj = New BlockReference(PrmPntRes.PickedPoint, _
                        SupExtDatabase.BlockAddAnon(SupExtDatabase.ActDbs).ObjectId)
                    BlkRefObj.SetDatabaseDefaults()
                    BlkTblRcdObj.AppendEntity(BlkRefObj)
                    TxaTrn.AddNewlyCreatedDBObject(BlkRefObj, True)
                End If
                ' The application name must be registered before xdata under that name can be
                ' attached.
                SupExtDatabase.RegAppAdd(SupExtDatabase.ActDbs, "DSMW_UPDATE")
                Dim RbfNew As New ResultBuffer
                RbfNew.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSMW_UPDATE"))
                ' The "TAO" tag is item 1, which the edit branch reads but does not check.
                RbfNew.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "TAO"))
                RbfNew.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, DlgFrm.TxtStr.Text))
                RbfNew.Add(New TypedValue(DxfCode.ExtendedDataInteger16, DlgFrm.LinPos.SelectedIndex + 1))
                RbfNew.Add(New TypedValue(DxfCode.ExtendedDataReal, DlgFrm.SpcFac.Value))
                RbfNew.Add(New TypedValue(DxfCode.ExtendedDataReal, DlgFrm.TxtHgt.Value))
                ' The style is saved as a handle and is turned back into an ObjectId when the
                ' xdata is read.
                RbfNew.Add(New TypedValue(DxfCode.ExtendedDataHandle, TxtSblDic.Item(DlgFrm.TxtSty.Text).Handle))
                RbfNew.Add(New TypedValue(DxfCode.ExtendedDataInteger16, DotNetSupp.GenBoolean.ToInteger(DlgFrm.TxtRev.Checked)))
                RbfNew.Add(New TypedValue(DxfCode.ExtendedDataReal, DlgFrm.VerOfs.Value))
                BlkRefObj.XData = RbfNew
                AppCommand.ObjectUpdate(BlkRefObj.ObjectId)
            End If 'DialogResult
            ' Commit also runs when the dialog is cancelled. Nothing has been changed in that
            ' case.
            TxaTrn.Commit()
        End Using
    End Sub 'DrwTxtAlong

#Region "New_Procedure"

    ''' <summary>
    ''' Holds the same settings as xdata items 2 to 8. Text only acts on LinPos 1 or 2 and on TxtRev
    ''' 0 or 1.
    ''' </summary>
    Public Structure TextParameters
        Dim DrwStr As String
        Dim LinPos As Int16
        Dim SpcFac As Single
        Dim TxtHgt As Single
        Dim TxtSty As ObjectId
        Dim TxtRev As Int16
        Dim VerOfs As Single
    End Structure

    ''' <summary>
    ''' The first pass measures the width of each distinct character using temporary text. The
    ''' second pass walks the curve by distance and builds the placed text objects.
    ''' </summary>
    Public Function Text(ByVal CrvObj As Curve,
                  ByVal InsPnt As Point3d,
                  ByVal TxtPrm As TextParameters) As List(Of DBText)

        Dim TxtLst As New List(Of DBText)
        Dim ChrLen As Double
        Dim CapLen As Double = 0
        ' Caches one width per distinct character, so repeated letters are measured only once.
        Dim DicOfs As New Dictionary(Of String, Single)
        'Read all the letters in the TextStr and store them in some container

        For Indx As Int32 = 0 To TxtPrm.DrwStr.Length - 1
            ChrLen = 0
            Dim ChrStr As String = TxtPrm.DrwStr.Substring(Indx, 1)
            If Not ChrStr.Equals(" ") Then
                'Create a DBText object
                Using TxtObj As New DBText
                    TxtObj.TextStyleId = TxtPrm.TxtSty
                    TxtObj.TextString = ChrStr
                    TxtObj.Height = TxtPrm.TxtHgt
                    ' The temporary text is never positioned, so the maximum X of its extents is
                    ' taken as the character's advance width.
                    ChrLen = Math.Abs(TxtObj.GeometricExtents.MaxPoint.X)
                    CapLen = Math.Max(CapLen, ChrLen)
                    If Not DicOfs.ContainsKey(ChrStr) Then
                        DicOfs.Add(ChrStr, ChrLen)
                    End If 'Key
                End Using 'TxtObj
            End If 'ChrStr
        Next 'Indx

        Dim DifAng As Double = 0
        Dim RotAng As Double = 0
        Dim InfPnt As Point3d = InsPnt
        ' The walk starts at the curve distance of the insertion point. It moves forward when
        ' TxtRev is 0 and backward when TxtRev is 1.
        Dim PthMea As Double = CrvObj.GetDistAtPoint(InsPnt)

        For IdxStr As Int32 = 0 To TxtPrm.DrwStr.Length - 1

            Dim NxtPos As Boolean = False

            ' The walk stops within 1% of either end of the curve's 2D length, so characters that
            ' do not fit are dropped instead of placed past the end.
            If TxtPrm.TxtRev = 0 Then
                NxtPos = PthMea > SupExtCurve.Length2D(CrvObj) * 0.99
            ElseIf TxtPrm.TxtRev = 1 Then
                NxtPos = PthMea < SupExtCurve.Length2D(CrvObj) * 0.01
            End If 'Require.TxtRev

            If NxtPos Then Exit For

            InfPnt = CrvObj.GetPointAtDist(PthMea)
            RotAng = SupExtCurve.DirectionAtPoint(CrvObj, InfPnt, 0.01)

            If TxtPrm.TxtRev = 1 Then
                ' Reversed text is turned 180 degrees so that it reads in the direction of travel.
                RotAng = DotNetSupp.GenMath.AzimuthNormal(RotAng + 180)
            End If 'TxtRev

            Dim ChrTxs As String = TxtPrm.DrwStr.Substring(IdxStr, 1)

            If Not ChrTxs.Equals(" ") Then
                Dim TxtObj As New DBText
                TxtObj.SetDatabaseDefaults()

                ' LinPos 1 sets the baseline at VerOfs on the 270-degree side of the path. LinPos
                ' 2 sets the top at VerOfs on the 90-degree side. Any other value leaves the
                ' placement unset.
                If TxtPrm.LinPos = 1 Then
                    TxtObj.HorizontalMode = TextHorizontalMode.TextLeft
                    TxtObj.VerticalMode = TextVerticalMode.TextBase
                    TxtObj.Position = SupExtPoint3d.PointPolar(InfPnt, RotAng + 270, TxtPrm.VerOfs)
                ElseIf TxtPrm.LinPos = 2 Then
                    TxtObj.HorizontalMode = TextHorizontalMode.TextLeft
                    TxtObj.VerticalMode = TextVerticalMode.TextTop
                    TxtObj.AlignmentPoint = SupExtPoint3d.PointPolar(InfPnt, RotAng + 90, TxtPrm.VerOfs)
                End If 'LinPos

                ' The angles above are azimuths, and DBText.Rotation takes a math angle, so the
                ' value is converted.
                TxtObj.Rotation = DotNetSupp.GenMath.Azimuth2Math(RotAng)
                TxtObj.TextString = ChrTxs
                TxtObj.TextStyleId = TxtPrm.TxtSty
                TxtObj.Height = TxtPrm.TxtHgt
                ' These objects are not added to any database, so the caller must append or
                ' dispose them.
                TxtLst.Add(TxtObj)
                DifAng = DicOfs.Item(ChrTxs)

            Else
                ' A space draws nothing but advances by the widest character width.
                DifAng = CapLen

            End If 'ChrTxs

            ' The step is the character width plus CapLen times SpcFac. With width 2, CapLen 3 and
            ' SpcFac 0.1, the step is 2.3.
            If TxtPrm.TxtRev = 0 Then
                PthMea += DifAng + (CapLen * TxtPrm.SpcFac)
            ElseIf TxtPrm.TxtRev = 1 Then
                PthMea -= DifAng + (CapLen * TxtPrm.SpcFac)
            End If 'TxtRev

        Next 'IdxStr

        Return TxtLst
    End Function

#End Region

End Module
