' Imports polyline contours from an ESRI shapefile into the active drawing's model space as
' lightweight polylines. On load, the form fills its layer lists and restores saved settings.
' Picking a .shp file requires a .dbf beside it, whose field names are offered as "<Field>"
' entries for elevation and layer choices. Accept reads each record, reprojects its parts when the
' file's coordinate system differs from the drawing's, sets elevation from the chosen field, and
' puts each polyline on a major or minor layer by contour interval. All polylines are added in a
' single transaction.
Imports System.IO

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Imports DotNetSupp
Imports ShapeSupport

Public Class PlcShapeRead
	''' <summary>
	''' Path of the attribute file beside the chosen .shp; it is set only by ShpSel_Click.
	''' </summary>
	Private DbfFil As String = ""
	''' <summary>
	''' Coordinate code of the drawing, read on load; if it is empty, CrdSel stays disabled and no
	''' reprojection happens.
	''' </summary>
	Private DwgCod As String = ""
	''' <summary>
	''' Registry subkey for saved settings, also used as the help topic.
	''' </summary>
	Private ObjKey As String = "PlcShpRed"
	''' ----------------------------------------------------------------------------------------------------
	''' <summary>
	''' read polylines from shapefile
	''' </summary>
	''' <remarks></remarks>
	''' ----------------------------------------------------------------------------------------------------
	Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
		Dim Msg As String = ""
		Using Shp As New ShapeFile
			Shp.Open(ShpFil.Text)
			If Shp.FileType = ShapeType.Polyline Then
				Dim Fnt As String
				Dim vrb As Object
				Dim Cnt As Integer = CInt(Shp.Count)
				Dim Com As New Dictionary(Of String, String)
				ProgressInit(ActEdt, "Processing", Cnt)
				EchoString(ActEdt, "DS> Drawing PolyContours ... ", False)
				' Field entries are shown as "<NAME>", so the brackets are stripped to get the key
				' into each record's data dictionary.
				Dim Elv As String = ElvLst.Text.Replace("<", "").Replace(">", "")
				Using TrX As Transaction = ActDbs.TransactionManager.StartTransaction
					Dim BkR As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
					For Idx As Integer = 0 To Cnt - 1
						Dim Geo As List(Of List(Of Point3d)) = Shp.ReadPoints(Idx)
						If Geo.Count > 0 Then
							Com = Shp.ReadData(Idx)
							For Each Pnt As List(Of Point3d) In Geo
								' Reprojection runs only when both codes are set and differ
								' ignoring case. A new ProjectX is built for every part.
								If GenStrings.IsValid(CrdSys.Text) AndAlso GenStrings.IsValid(DwgCod) Then
									If CrdSys.Text.ToUpper <> DwgCod.ToUpper Then
										Using PrX As New ProjectX(CrdSys.Text, DwgCod)
											' Pnt is drawn after this call without being
											' reassigned, so the drawn points depend on
											' TransformList changing the list itself.
											PrX.TransformList(Pnt)
										End Using
									End If
								End If
								Dim PlL As Polyline = AddLwPolyline(BkR, Pnt, Nothing)
								PlL.SetDatabaseDefaults()
								If ElvLst.SelectedIndex > -1 Then
									vrb = Com.Item(Elv)
									' String field values are cleaned and parsed; any other value
									' is cast straight to Double.
									If TypeOf vrb Is String Then
										Fnt = CType(vrb, String)
										Fnt = GenStrings.StripAlpha(GenStrings.StripSpaces(Fnt))
										PlL.Elevation = GenStrings.ToDouble(Fnt)
									Else
										PlL.Elevation = CType(Com(Elv), Double)
									End If
								End If
								Dim Dbl As Double
								If LayTog.Checked Then
									' Elevation is rounded to 3 places before the Mod, so float
									' noise such as 199.9999999 does not turn a major contour into
									' a minor one. With an interval of 100, 200 gives 0 and goes
									' to the major layer, while 250 gives 50 and goes to the minor
									' layer. An interval of 0 makes Chk NaN, so every contour goes
									' to the minor layer.
									Dbl = Math.Round(PlL.Elevation, 3)
									Dim Chk As Double = Dbl Mod System.Convert.ToDouble(ConInt.Value)
									If Chk = 0 Then
										Fnt = MajLst.Text
										' A "<FIELD>" choice takes the layer name from that
										' record's field value instead of a fixed layer.
										If Fnt.StartsWith("<") And Fnt.EndsWith(">") Then Fnt = Com.Item(Fnt.Replace("<", "").Replace(">", ""))
										PlL.LayerId = LayerAdd(ActDbs, Fnt, -1)
									Else
										Fnt = MinLst.Text
										If Fnt.StartsWith("<") And Fnt.EndsWith(">") Then Fnt = Com.Item(Fnt.Replace("<", "").Replace(">", ""))
										PlL.LayerId = LayerAdd(ActDbs, Fnt, -1)
									End If
								End If
								' Color 256 is ByLayer, so the polyline shows its layer's color.
								PlL.ColorIndex = 256
							Next
						End If
						' The progress bar is bumped for every record, including records with no
						' geometry, so it reaches Cnt.
						ProgressBump(ActEdt)
					Next
					' There is a single commit after all records; an exception before this point
					' leaves none of the polylines in the drawing.
					TrX.Commit()
				End Using
				EchoString(ActEdt, "DS> Drawing PolyContours ... Done.", True)
				ProgressStop(ActEdt)
			Else
				Msg = "Shape File Does Not Contain Polylines !!!"
			End If
		End Using
		' On an error the form stays open so another file can be picked; on success it closes.
		If IsValid(Msg) Then
			MsgBox(Msg, MsgBoxStyle.Exclamation, Me.Text)
		Else
			Me.Close()
		End If
	End Sub
	Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
		Me.Close()
	End Sub
	Private Sub LayTog_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LayTog.CheckedChanged
		MajLab.Enabled = LayTog.Checked
		MajLst.Enabled = LayTog.Checked
		MinLab.Enabled = LayTog.Checked
		MinLst.Enabled = LayTog.Checked
		ConLab.Enabled = LayTog.Checked
		ConInt.Enabled = LayTog.Checked
	End Sub
	Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		' These values are read back in MainForm_Load.
		Call RegPutValue("MapWorks", ObjKey, "LayTog", LayTog.Checked)
		Call RegPutValue("MapWorks", ObjKey, "ConInt", ConInt.Value)
	End Sub
	Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
		If ActEdt.DarkTheme Then GenForms.SetDark(Me, AppSupport.AppUseBlu)
		If Not Debugger.IsAttached Then Me.Text = "MapWorks " & Me.Text
		' First-run defaults are layer splitting on and an interval of 100.
		Me.LayTog.Checked = CType(RegGetValue("MapWorks", ObjKey, "LayTog", True), Boolean)
		Me.ConInt.Value = CType(RegGetValue("MapWorks", ObjKey, "ConInt", 100.0), Decimal)
		Using TrX As Transaction = ActDbs.TransactionManager.StartTransaction
			Dim PlV As List(Of String) = LayerList(ActDbs, False)
			If PlV.Count > 0 Then
				Me.MajLst.Items.AddRange(PlV.ToArray)
				Me.MinLst.Items.AddRange(PlV.ToArray)
			End If
			Me.DwgCod = Project.DwgCodeGet
			Me.CrdSel.Enabled = IsValid(Me.DwgCod)
		End Using
		' Setting Checked raises CheckedChanged only if the value changes, so this call syncs the
		' enabled states in every case.
		Call LayTog_CheckedChanged(Nothing, Nothing)
	End Sub
	Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
		Call ShowHelp(ActEdt, ObjKey)
	End Sub
	Private Sub ShpSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShpSel.Click
		Using DlgBox As New OpenFileDialog
			DlgBox.Filter = "ESRI Files (*.shp)|*.shp"
			DlgBox.Title = "Select Shape File"
			If DlgBox.ShowDialog = DialogResult.OK Then
				Dim Fil As String = Path.GetFileNameWithoutExtension(DlgBox.FileName)
				Me.ShpFil.Text = DlgBox.FileName
				Me.DbfFil = Path.ChangeExtension(Me.ShpFil.Text, ".dbf")
				If File.Exists(Me.DbfFil) Then
					Dim Flds As List(Of GenDataTable.DataField) = GenDataTable.DbfFields(DbfFil)
					' Fields from a previously picked file are dropped; the layer names stay.
					Me.ElvLst.Items.Clear()
					' Items are removed from the end backwards so the indexes still to be visited
					' stay valid.
					For Idx As Integer = Me.MajLst.Items.Count - 1 To 0 Step -1
						If Me.MajLst.Items(Idx).ToString.StartsWith("<") Then Me.MajLst.Items.RemoveAt(Idx)
					Next
					For Idx As Integer = Me.MinLst.Items.Count - 1 To 0 Step -1
						If Me.MinLst.Items(Idx).ToString.StartsWith("<") Then Me.MinLst.Items.RemoveAt(Idx)
					Next
					For Each Fld As GenDataTable.DataField In Flds
						Me.ElvLst.Items.Add("<" & Fld.FldNam & ">")
						Me.MajLst.Items.Add("<" & Fld.FldNam & ">")
						Me.MinLst.Items.Add("<" & Fld.FldNam & ">")
					Next
					' The elevation field is auto-selected only when the file has exactly one
					' field.
					If Me.ElvLst.Items.Count = 1 Then Me.ElvLst.SelectedIndex = 0
					Me.CrdSys.Text = Project.FindProjection(Me.ShpFil.Text)
					Me.Accept.Enabled = True
				Else
					MsgBox("Corresponding Data File Missing !!!", MsgBoxStyle.Exclamation, Me.Text)
					' Accept is disabled without the .dbf, because Accept_Click reads each
					' record's attributes from it.
					Me.Accept.Enabled = False
				End If
			End If
		End Using
	End Sub
	Private Sub CrdSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CrdSel.Click
		Dim Crd As String = Project.SelectSystem(Me.CrdSys.Text)
		If IsValid(Crd) Then
			Me.CrdSys.Text = Crd
		End If
	End Sub
End Class
