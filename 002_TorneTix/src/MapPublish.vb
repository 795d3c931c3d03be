' Declares the controls and private state of a Windows Forms dialog that runs inside AutoCAD, as
' the imported AutoCAD namespaces show. The constructor builds the controls through
' InitializeComponent. The Dispose override releases the components container and then the base
' form.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MapPublish
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control is declared WithEvents, so methods can attach to its events with Handles
    ''' clauses. Friend access lets other code in the same assembly reach the controls.
    ''' </summary>
    Friend WithEvents KmlLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FinLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BegPan As System.Windows.Forms.Panel
    Friend WithEvents BegLbl As System.Windows.Forms.Label
    Friend WithEvents GeoPan As System.Windows.Forms.Panel
    Friend WithEvents GeoLbl As System.Windows.Forms.Label
    Friend WithEvents GeoUsd As System.Windows.Forms.RadioButton
    Friend WithEvents GeoUsl As System.Windows.Forms.RadioButton
    Friend WithEvents LeaPan As System.Windows.Forms.Panel
    Friend WithEvents LeaLbl As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents KmlPan As System.Windows.Forms.Panel
    Friend WithEvents KmlLbl As System.Windows.Forms.Label
    Friend WithEvents FinPan As System.Windows.Forms.Panel
    Friend WithEvents FinLbl As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents GmpLb1 As System.Windows.Forms.Label
    Friend WithEvents GmpKey As System.Windows.Forms.TextBox
    Friend WithEvents GmpBro As System.Windows.Forms.Button
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents RngLbl As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents GmpLb2 As System.Windows.Forms.Label
    Friend WithEvents GmpOpt As System.Windows.Forms.ComboBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents ColAdj As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents LinWid As System.Windows.Forms.NumericUpDown
    Friend WithEvents KmlPrp As System.Windows.Forms.CheckBox
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents KmlAsc As System.Windows.Forms.RadioButton
    Friend WithEvents KmlNod As System.Windows.Forms.CheckBox
    Friend WithEvents KmlZip As System.Windows.Forms.RadioButton
    Friend WithEvents GeoSel As System.Windows.Forms.Button
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents FilFlo As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents GeoFno As System.Windows.Forms.RadioButton
    Friend WithEvents GeoFal As System.Windows.Forms.RadioButton
    Friend WithEvents GeoFda As System.Windows.Forms.RadioButton
    Friend WithEvents GeoFpv As System.Windows.Forms.NumericUpDown
    Friend WithEvents GeoFlb As System.Windows.Forms.Label
    Friend WithEvents GeoEdg As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' This field starts as an empty string rather than Nothing, so string operations on it work
    ''' before it is ever assigned.
    ''' </summary>
    Private DwgCod As String = ""

    Private IsInit As Boolean = True

    ''' <summary>
    ''' Both zoom bounds are Integer fields with no initializer, so they hold 0 until code assigns
    ''' them.
    ''' </summary>
    Private MinZom As Integer
    Private MaxZom As Integer
    Private ObjKey As String = "MapFilPub"
    ''' <summary>
    ''' The list of AutoCAD ObjectId values is created with the form, so it starts empty rather than
    ''' Nothing.
    ''' </summary>
    Private OidLst As New System.Collections.Generic.List(Of ObjectId)

    Private FilKey As String = "MapPublish KML Settings"

    Private KmlSet As String = ""

    Private OrgCap As String = ""

    ''' <summary>
    ''' This field has no initializer, so it stays Nothing until a list is assigned and must be
    ''' checked before use.
    ''' </summary>
    Private SvyPts As List(Of SurveyPoint)

    ''' <summary>
    ''' InitializeComponent must run before any control field is touched, because it is the call
    ''' that creates the controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is still disposed even if releasing the
        ' components throws.
        Try
            ' When disposing is False, managed objects are left alone. The components check covers
            ' the case where no container was ever created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
