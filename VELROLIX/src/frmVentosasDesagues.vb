' Declares the controls and form-level state of a Windows Forms dialog, marked as
' designer-generated and declared Partial so the class can be split across declarations. The
' controls are text boxes, check boxes, radio buttons, buttons, group boxes, a tab control and
' labels. The state is held in fields: a project reference, a list of cTab_Ramals items, profile
' configuration, section types, a Double, and Excel field names with a path and sheet.
Imports VELROLIX.modSigoExtension
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports Microsoft.Office
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ArcMapUI.SelectFromLayerCommand
Imports Newtonsoft
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Editor
Imports System.Data.OleDb
Imports ESRI.ArcGIS.DataSourcesGDB

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmVentosasDesagues
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Designer-generated forms use this container to collect components so they can be disposed
    ''' along with the form.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses attach event handlers to these controls, and Friend makes
    ''' them reachable from any code in the same assembly.
    ''' </summary>
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents txtDistanciaGuitarraPerfil As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtBoxAlturaEscavacion As System.Windows.Forms.TextBox
    Friend WithEvents txtBoxPendienteH As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents txtBoxBazeZanjaH As System.Windows.Forms.TextBox
    Friend WithEvents txtBoxZH As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtSeparaV As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtSeparaH As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtYOrigenPerfil As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtXOrigenPerfil As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents chkImportarExcel As System.Windows.Forms.CheckBox
    Friend WithEvents txtExcelPath As System.Windows.Forms.TextBox
    Friend WithEvents cmdSelectXls As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdVerLyr As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents chkAddElementos As System.Windows.Forms.CheckBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtMDT As System.Windows.Forms.TextBox
    Friend WithEvents cmdMDT As System.Windows.Forms.Button
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents cmdEliminaMDT As System.Windows.Forms.Button
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents optPEst As System.Windows.Forms.RadioButton
    Friend WithEvents optPMax As System.Windows.Forms.RadioButton
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents txtMargeP As System.Windows.Forms.TextBox
    Friend WithEvents txtCoefSegur As System.Windows.Forms.TextBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents txtDensidad As System.Windows.Forms.TextBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents GroupBox11 As GroupBox
    Friend WithEvents Label30 As Label
    Friend WithEvents txtdeltaPKBox As TextBox

#Region "Variables"

    ''' <summary>
    ''' Declared without WithEvents, so Handles clauses cannot bind to this object's events;
    ''' AddHandler would be needed.
    ''' </summary>
    Private m_gEvent As cGlobalEvents

    ''' <summary>
    ''' A property with no access modifier in a class is Public, so any code holding the form can
    ''' replace the project.
    ''' </summary>
    Property m_oProjecte As cProjecte
    ''' <summary>
    ''' Public String field that stays Nothing until some code assigns it.
    ''' </summary>
    Public m_aRed As String

    ''' <summary>
    ''' Created with the form, so it starts empty rather than Nothing.
    ''' </summary>
    Public m_lTabRamals As New List(Of cTab_Ramals)

    ''' <summary>
    ''' Not initialized here, so it is Nothing until assigned.
    ''' </summary>
    Private oTab_PerfilConfig As cTab_PerfilesConfig

    ''' <summary>
    ''' Unlike m_lTabRamals, this list is not created here and stays Nothing until assigned.
    ''' </summary>
    Private m_lSecTipo As List(Of cTab_SeccionesTipo)

    ''' <summary>
    ''' A Double field starts at 0.0.
    ''' </summary>
    Private dL As Double

    ''' <summary>
    ''' A List allows the same field name twice.
    ''' </summary>
    Private m_lExcelFields As New List(Of String)
    ''' <summary>
    ''' Both Excel strings are Nothing until set.
    ''' </summary>
    Private m_xlsPath As String
    Private m_xlsHoja As String

    ''' <summary>
    ''' Starts as False, the default for a Boolean field.
    ''' </summary>
    Private m_OrderByNombre As Boolean
#End Region
End Class
