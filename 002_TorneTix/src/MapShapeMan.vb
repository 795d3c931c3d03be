' Declares the designer part of a Windows Forms class: its control fields, private state,
' constructor and disposal. Controls sit in WithEvents fields, so handlers declared with Handles
' attach when a field is assigned. The constructor must run InitializeComponent before the form is
' used.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MapShapeMan
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Reassigning a WithEvents field detaches handlers from the old control and attaches them to
    ''' the new one.
    ''' </summary>
    Friend WithEvents ImpFil As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImpOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PrpDel As System.Windows.Forms.ToolStripButton
    Friend WithEvents RevFld As System.Windows.Forms.DataGridView
    Friend WithEvents TabSet As System.Windows.Forms.TabPage
    Friend WithEvents TrnFrm As System.Windows.Forms.GroupBox
    Friend WithEvents TrnGrd As System.Windows.Forms.DataGridView
    Friend WithEvents TrnShp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TrnDat As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TrnStr As System.Windows.Forms.ToolStrip
    Friend WithEvents TrnLod As System.Windows.Forms.ToolStripButton
    Friend WithEvents TrnSav As System.Windows.Forms.ToolStripButton
    Friend WithEvents TrnOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TrnAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents TrnDel As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImpUpd As System.Windows.Forms.ToolStripButton
    Friend WithEvents ExpRgt As System.Windows.Forms.ToolStrip
    Friend WithEvents ExpCol As System.Windows.Forms.ToolStripButton
    Friend WithEvents ExpTre As System.Windows.Forms.TreeView
    Friend WithEvents ExpLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ConMnu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ConAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConNon As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExpSrt As System.Windows.Forms.ToolStripButton
    Friend WithEvents ExpOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExpChd As System.Windows.Forms.ToolStripButton
    Friend WithEvents ExpChp As System.Windows.Forms.ToolStripButton
    Friend WithEvents ExpChl As System.Windows.Forms.ToolStripButton
    Friend WithEvents ExpTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExpGrd As System.Windows.Forms.DataGridView
    Friend WithEvents ExpLft As System.Windows.Forms.ToolStrip
    Friend WithEvents ExpLbl As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ExpCbo As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ExpGrp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ExpCnt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ExpNum As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImpRgt As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents VerSpl As System.Windows.Forms.SplitContainer
    Friend WithEvents ImpLft As System.Windows.Forms.TableLayoutPanel

    Private IsInit As Boolean = True

    Private ObjKey As String = "MapShpMan"

    ''' <summary>
    ''' ImpDat, ShpLst, ExpDat and RevExt are created with the form, so they start empty rather than
    ''' Nothing.
    ''' </summary>
    Private ImpDat As DataSet = New DataSet
    Private ShpLst As List(Of String) = New List(Of String)

    ''' <summary>
    ''' Indexing a key that was never added throws KeyNotFoundException, so a key needs an entry
    ''' before its ObjectId list can be appended to.
    ''' </summary>
    Private ExpDic As Dictionary(Of String, List(Of ObjectId)) = New Dictionary(Of String, List(Of ObjectId))
    Private ExpDat As DataSet = New DataSet
    ''' <summary>
    ''' Starts as Nothing, so code reading it has to check for Nothing first.
    ''' </summary>
    Private ExpNod As TreeNode = Nothing

    Private RevDir As String = Nothing
    Private RevExt As List(Of Extents2d) = New List(Of Extents2d)

    Private TrnSmt As String = ""

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes MyBase.Dispose run even if disposing the components throws.
        Try
            ' Components are released only on an explicit Dispose, when disposing is True, and
            ' components can be Nothing if the designer added none.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
