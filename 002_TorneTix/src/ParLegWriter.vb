' Declares the designer half of a Windows Forms dialog that works with AutoCAD drawing data, with
' its toolbar buttons, layout panels, property grid, combo boxes and numeric input, plus the
' private state its other code reads and writes. The constructor builds the controls, and Dispose
' releases the designer's component container before the base form cleans up.
Imports System.IO
Imports System.Windows.Forms
Imports WDB = WordDoc
Imports RDB = RtfDoc
Imports CDB = ConDoc
Imports LDB = RtfDocEx
Imports HDB = HtmlDoc

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ParLegWriter
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods with Handles clauses receive these controls' events; each field
    ''' stays Nothing until a control is assigned to it.
    ''' </summary>
    Friend WithEvents TplBld As System.Windows.Forms.ToolStripButton
    Friend WithEvents TplIta As System.Windows.Forms.ToolStripButton
    Friend WithEvents TplUnd As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TplCut As System.Windows.Forms.ToolStripButton
    Friend WithEvents TplCpy As System.Windows.Forms.ToolStripButton
    Friend WithEvents TplPst As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents SetLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TplLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TooTip As System.Windows.Forms.ToolTip
    Friend WithEvents PrpGrd As System.Windows.Forms.PropertyGrid
    Friend WithEvents PrpFrm As System.Windows.Forms.GroupBox
    Friend WithEvents TplTyp As System.Windows.Forms.ComboBox
    Friend WithEvents TolVal As System.Windows.Forms.NumericUpDown
    Friend WithEvents AliLst As System.Windows.Forms.ComboBox
    Friend WithEvents TbrBro As System.Windows.Forms.ToolStripButton
    Friend WithEvents TopLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ActMod As System.Windows.Forms.Button
    Friend WithEvents RtfPan As System.Windows.Forms.Panel
    Friend WithEvents TbrWav As System.Windows.Forms.ToolStripButton

    ''' <summary>
    ''' These initializers run before the constructor body, so LegSet, DesCol and VarDic already
    ''' exist when InitializeComponent runs.
    ''' </summary>
    Private LegSet As New LegSetClass
    Private DesCol As New List(Of PntDesRec)
    Private ObjKey As String = "ParLegWrt"
    Private IsInit As Boolean = True
    ''' <summary>
    ''' The masks start as empty strings rather than Nothing, so string calls on them cannot throw
    ''' before they are set.
    ''' </summary>
    Private DisMsk As String = ""
    Private CrdMsk As String = ""
    Private Ar1Msk As String = ""
    Private Ar2Msk As String = ""
    Private ParNam As String = ""
    Private ParDes As String = ""
    ''' <summary>
    ''' Both polylines start as Nothing, so any use must check for a selection first.
    ''' </summary>
    Private RefPln As Autodesk.AutoCAD.DatabaseServices.Polyline = Nothing
    Private BndPln As Autodesk.AutoCAD.DatabaseServices.Polyline = Nothing
    Private PrcClo As Boolean = True
    ''' <summary>
    ''' Declared without a size, so NumberText is Nothing until an array is assigned.
    ''' </summary>
    Private NumberText() As String
    Private TplNam As String = ""
    Private CurPos As Integer = 0
    Private VarDic As New Dictionary(Of String, Object)

    ''' <summary>
    ''' Positions in these lists are fixed; for example, index 2 of CasLst is "Lower Case" and index
    ''' 1 of RawLst is "Clipboard".
    ''' </summary>
    Private CasLst As New List(Of String)(New String() {"No Change", "Upper Case", "Lower Case", "Sentence Case", "Title Case"})
    Private RawLst As New List(Of String)(New String() {"Nothing", "Clipboard", "Save File"})
    Private DesLst As New List(Of String)(New String() {"Full", "Raw"})

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes MyBase.Dispose run even if components.Dispose throws.
        Try
            ' When disposing is False, the call comes from finalization, so managed components are
            ' left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
