' A dialog that solves a circular curve from a chosen pair of known values. On load it can switch
' to a dark look, which inverts the picture box image and recolors its labels. It then fills the
' list of eight input pairs and locks every field. Choosing a pair unlocks only the matching
' boxes. Calculate reads those boxes into two numbers, passes them with a two-letter code to
' ExtCurveX, and on success writes every result back to the boxes and the picture labels.
Imports DotNetSupp.GenStrings
Imports DotNetSupp.GenFileIO
Imports DotNetSupp.GenConvert
Imports DotNetSupp.GenUnit
Imports DotNetSupp.GenColor
Imports DotNetSupp.GenForms
Imports DotNetSupp.GenTable
Imports DotNetSupp.GenFormat

Public Class CrvCalcDia
 ''' <summary>
 ''' Key passed with ActEdt to ShowHelp to pick this dialog's help topic.
 ''' </summary>
 Private ObjKey As String = "CrvCalDia"
 Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		If (DarkTheme(ActEdt) = True) Then
			SetDark(Me, AppUseBlu)
   Dim NewMat As System.Drawing.Imaging.ColorMatrix
   ' Rows 0 to 2 negate red, green and blue, and row 4 adds 1 to each, so every channel becomes 1
   ' minus its value: 0.2 becomes 0.8, and white becomes black.
   Dim MatAra(4)() As Single ' size of color matrix
   MatAra(0) = New Single() {-1.0F, 0.0F, 0.0F, 0.0F, 0.0F} ' red scaling factor
   MatAra(1) = New Single() {0.0F, -1.0F, 0.0F, 0.0F, 0.0F}
   MatAra(2) = New Single() {0.0F, 0.0F, -1.0F, 0.0F, 0.0F}
   MatAra(3) = New Single() {0.0F, 0.0F, 0.0F, 1.0F, 0.0F}
   MatAra(4) = New Single() {1.0F, 1.0F, 1.0F, 1.0F, 1.0F}
   NewMat = New System.Drawing.Imaging.ColorMatrix(MatAra) ' setup color matrix
   ' Blank bitmap the same size as InitialImage, used as the target for the inverted drawing.
   Dim NewMap As Bitmap = New Bitmap(Me.CrvVue.InitialImage.Width, Me.CrvVue.InitialImage.Height)
   Using NewGrf As Graphics = Graphics.FromImage(NewMap)
    Dim Adjs As System.Drawing.Imaging.ImageAttributes = New System.Drawing.Imaging.ImageAttributes()
    Adjs.SetColorMatrix(NewMat) ' set color matrix
    NewGrf.DrawImage(Me.CrvVue.InitialImage, New Rectangle(0, 0, Me.CrvVue.InitialImage.Width, _
                     Me.CrvVue.InitialImage.Height), 0, 0, Me.CrvVue.InitialImage.Width, _
                     Me.CrvVue.InitialImage.Height, GraphicsUnit.Pixel, Adjs) ' draw image
    Adjs.Dispose()
			CrvVue.BackColor = Color.Black
			CrvVue.BackgroundImageLayout = ImageLayout.Center
			' A clone is assigned because NewMap is disposed just after the Using block.
			CrvVue.BackgroundImage = CType(NewMap.Clone, Image)
   End Using
   NewMap.Dispose()
			LabLen.BackColor = Color.Black : LabLen.ForeColor = Color.LightSkyBlue
			LabChd.BackColor = Color.Black : LabChd.ForeColor = Color.LightSkyBlue
			LabAng.BackColor = Color.Black : LabAng.ForeColor = Color.LightSkyBlue
			LabDel.BackColor = Color.Black : LabDel.ForeColor = Color.LightSkyBlue
			LabMid.BackColor = Color.Black : LabMid.ForeColor = Color.LightSkyBlue
			LabRad.BackColor = Color.Black : LabRad.ForeColor = Color.LightSkyBlue
			LabTan.BackColor = Color.Black : LabTan.ForeColor = Color.LightSkyBlue
   ' Editable boxes take FilCol when a pair is chosen, so in dark mode they turn black instead of
   ' the SystemColors.Window default.
   FilCol = Color.Black
		End If
  ' The title prefix is added only when no debugger is attached.
  If System.Diagnostics.Debugger.IsAttached = False Then Me.Text = "MapWorks " & Me.Text
	 ' These texts must match the Case strings in CalcAll exactly, and they must contain the words
	 ' that the selection handler searches for.
	 CmdLst.Items.Add("Bulge, Chord")
	 CmdLst.Items.Add("Delta, Chord")
	 CmdLst.Items.Add("Delta, Length")
	 CmdLst.Items.Add("Delta, Radius")
	 CmdLst.Items.Add("Delta, Tangent")
	 CmdLst.Items.Add("Radius, Chord")
	 CmdLst.Items.Add("Radius, Length")
	 CmdLst.Items.Add("Radius, Tangent")
	 ' Lets the form see Escape in MainForm_KeyDown even when a child control has focus.
	 Me.KeyPreview = True
		' All fields start read-only until a pair is chosen.
		DoGray() : CalVal.Focus()
 End Sub
 ''' <summary>
 ''' Converts a DDD.MMSS entry with Dms2DD and puts the decimal degrees in DelAng, formatted with
 ''' FormatStr(8).
 ''' </summary>
 Private Sub DelDms_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EntDms.Click
  Dim CurInp As String = InputBox("Enter delta angle in DDD.MMSS format:", Me.Text)
  If IsValid(CurInp) Then DelAng.Text = Format(Dms2DD(CurInp), FormatStr(8))
End Sub

 Private FilCol As Color = SystemColors.Window
 ''' <summary>
 ''' DoGray first clears the previous choice. Then each word in the item text unlocks one box:
 ''' "Delta, Radius" unlocks DelAng and RadDis. In a single-line If, all the colon-joined statements
 ''' depend on the condition.
 ''' </summary>
 Private Sub CmdLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdLst.SelectedIndexChanged
  DoGray()
  If CmdLst.Text.Contains("Bulge") Then BulFac.ReadOnly = False : BulFac.TabStop = True : BulFac.BackColor = Me.FilCol
  If CmdLst.Text.Contains("Chord") Then ChdLen.ReadOnly = False : ChdLen.TabStop = True : ChdLen.BackColor = Me.FilCol
  If CmdLst.Text.Contains("Delta") Then DelAng.ReadOnly = False : DelAng.TabStop = True : DelAng.BackColor = Me.FilCol
  If CmdLst.Text.Contains("Length") Then ArcLen.ReadOnly = False : ArcLen.TabStop = True : ArcLen.BackColor = Me.FilCol
  If CmdLst.Text.Contains("Radius") Then RadDis.ReadOnly = False : RadDis.TabStop = True : RadDis.BackColor = Me.FilCol
  If CmdLst.Text.Contains("Tangent") Then TanDis.ReadOnly = False : TanDis.TabStop = True : TanDis.BackColor = Me.FilCol
 End Sub
 ''' <summary>
 ''' Makes every listed box read-only, removes it from the tab order and paints it in the form
 ''' color, marking it as output only.
 ''' </summary>
 Private Sub DoGray()
  ArcLen.ReadOnly = True : ArcLen.TabStop = False : ArcLen.BackColor = Me.BackColor
  BulFac.ReadOnly = True : BulFac.TabStop = False : BulFac.BackColor = Me.BackColor
  ChdLen.ReadOnly = True : ChdLen.TabStop = False : ChdLen.BackColor = Me.BackColor
  DelAng.ReadOnly = True : DelAng.TabStop = False : DelAng.BackColor = Me.BackColor
  SegAre.ReadOnly = True : SegAre.TabStop = False : SegAre.BackColor = Me.BackColor
  ExtDis.ReadOnly = True : ExtDis.TabStop = False : ExtDis.BackColor = Me.BackColor
  MidOrd.ReadOnly = True : MidOrd.TabStop = False : MidOrd.BackColor = Me.BackColor
  RadDis.ReadOnly = True : RadDis.TabStop = False : RadDis.BackColor = Me.BackColor
  TanDis.ReadOnly = True : TanDis.TabStop = False : TanDis.BackColor = Me.BackColor
  DelDms.ReadOnly = True : DelDms.TabStop = False : DelDms.BackColor = Me.BackColor
 End Sub
 Private Sub CalVal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalVal.Click
  CalcAll()
 End Sub
 ''' <summary>
 ''' The order of the two values and the code differ per case. For example, "Delta, Chord" passes
 ''' the chord first and the delta second under "CD". If nothing is selected, no case matches and
 ''' both values stay 0.
 ''' </summary>
 Private Sub CalcAll()
  Dim CurCrv As String = ""
  Dim FirVar As Double = 0
  Dim SecVar As Double = 0
  Select Case CmdLst.Text
   Case "Bulge, Chord" : CurCrv = "BC"
    FirVar = ToDouble(BulFac.Text)
    SecVar = ToDouble(ChdLen.Text)
   Case "Delta, Chord" : CurCrv = "CD"
    FirVar = ToDouble(ChdLen.Text)
    SecVar = ToDouble(DelAng.Text)
   Case "Delta, Length" : CurCrv = "DL"
    FirVar = ToDouble(DelAng.Text)
    SecVar = ToDouble(ArcLen.Text)
   Case "Delta, Radius" : CurCrv = "DR"
    FirVar = ToDouble(DelAng.Text)
    SecVar = ToDouble(RadDis.Text)
   Case "Delta, Tangent" : CurCrv = "DT"
    FirVar = ToDouble(DelAng.Text)
    SecVar = ToDouble(TanDis.Text)
   Case "Radius, Chord" : CurCrv = "CR"
    FirVar = ToDouble(ChdLen.Text)
    SecVar = ToDouble(RadDis.Text)
   Case "Radius, Length" : CurCrv = "LR"
    FirVar = ToDouble(ArcLen.Text)
    SecVar = ToDouble(RadDis.Text)
   Case "Radius, Tangent" : CurCrv = "RT"
    FirVar = ToDouble(RadDis.Text)
    SecVar = ToDouble(TanDis.Text)
  End Select
  Dim NewCrv As New ExtCurveX(CurCrv, FirVar, SecVar)
  ' Fields are written only when CrvSol reports a solution; otherwise everything keeps its prior
  ' text.
  If NewCrv.CrvSol Then
   ' Boxes get 8 decimals and the picture labels get 3, while angles are shown in DMS form through
   ' Dd2Dms.
   ArcLen.Text = NewCrv.ArcLen.ToString("n8")
   LabLen.Text = "L=" & NewCrv.ArcLen.ToString("n3")
   BulFac.Text = Format(NewCrv.BulFac, FormatStr(12))
   ChdLen.Text = NewCrv.ChdDis.ToString("n8")
   LabChd.Text = "C=" & NewCrv.ChdDis.ToString("n3")
   DelAng.Text = NewCrv.TotDeg.ToString("n8")
   LabAng.Text = "D=" & Dd2Dms(NewCrv.TotDeg)
   DelDms.Text = Dd2Dms(NewCrv.TotDeg)
   DegCrv.Text = Dd2Dms(NewCrv.DegCrv)
   ExtDis.Text = NewCrv.ExtDis.ToString("n8")
   LabDel.Text = "E=" & NewCrv.ExtDis.ToString("n3")
   MidOrd.Text = NewCrv.MidOrd.ToString("n8")
   LabMid.Text = "M=" & NewCrv.MidOrd.ToString("n3")
   RadDis.Text = NewCrv.Radius.ToString("n8")
   LabRad.Text = "R=" & NewCrv.Radius.ToString("n3")
   TanDis.Text = NewCrv.TanLen.ToString("n8")
   LabTan.Text = "T=" & NewCrv.TanLen.ToString("n3")
   SecAre.Text = NewCrv.SecAre.ToString("n8")
   SegAre.Text = NewCrv.SegAre.ToString("n8")
  End If
 End Sub
 Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
		ShowHelp(ActEdt, Me.ObjKey)
	End Sub
	Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
	 ' Escape closes the dialog; KeyPreview routes the key here first.
	 If e.KeyCode = Keys.Escape Then Me.Close()
 End Sub

End Class
