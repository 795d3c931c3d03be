' Defines the designer-managed side of a Windows Forms window: its control fields, its disposal
' and its constructor. The constructor calls InitializeComponent before anything else can use the
' controls. Dispose releases the component container only on an explicit dispose. A few private
' fields hold per-window state, including a list of SurveyPoint objects that starts empty.
Imports System.Windows.Forms
Imports TorneTix.Projection
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PntAddTraverse
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base form's Dispose run even if disposing the component
        ' container throws.
        Try
            ' When disposing is False the call comes from finalization, so the managed container
            ' is left untouched, and the Nothing check covers a form that never assigned
            ' components.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ColSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BegLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents EndLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents CmpLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents CloBar As System.Windows.Forms.ToolStrip
    ''' <summary>
    ''' CloLup, CloAdd, CloDel, CloIns and CloClr are toolbar buttons, and because they are
    ''' WithEvents their events can be bound with Handles clauses in this class.
    ''' </summary>
    Friend WithEvents CloLup As System.Windows.Forms.ToolStripButton
    Friend WithEvents CloLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents CloGrd As System.Windows.Forms.DataGridView
    Friend WithEvents CloLpt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CloAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents CloDel As System.Windows.Forms.ToolStripButton
    Friend WithEvents CloIns As System.Windows.Forms.ToolStripButton
    Friend WithEvents CloClr As System.Windows.Forms.ToolStripButton
    Friend WithEvents OptLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents StaLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents LinPro As System.Windows.Forms.ProgressBar
    Friend WithEvents PntPro As System.Windows.Forms.ProgressBar
    Friend WithEvents ShoCom As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TabSet As System.Windows.Forms.TabPage
    Friend WithEvents SetLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PrcEnt As System.Windows.Forms.CheckBox
    Friend WithEvents AutRow As System.Windows.Forms.CheckBox
    Friend WithEvents WrkPan As System.Windows.Forms.Panel
    ''' <summary>
    ''' RecTog is the only check-box column among these grid columns; every other column declared
    ''' here holds text cells.
    ''' </summary>
    Friend WithEvents RecTog As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents OccPnt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ShtCod As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AngTyp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BakPnt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents HorAng As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VerAng As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SlpDis As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents InsHgt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RodHgt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents StoPnt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RawNor As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RawEas As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RawElv As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BalNor As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BalEas As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BalElv As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PntDes As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' Starts as Nothing until code assigns it.
    ''' </summary>
    Private CurFil As String
    ''' <summary>
    ''' A fixed key string, set when each instance is constructed.
    ''' </summary>
    Private ObjKey As String = "PntAddTrv"
    ''' <summary>
    ''' A new list is created with each form instance, so each window keeps its own points and
    ''' starts with none.
    ''' </summary>
    Private TrvPts As New List(Of SurveyPoint)
    Private FrmCap = "MapWorks Traverse Editor"

    ''' <summary>
    ''' InitializeComponent must run first, because every WithEvents control field above is Nothing
    ''' until it is assigned.
    ''' </summary>
    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

End Class
