' Provides the ArcMap command captioned Combina Turnos, which opens one shared form for the item
' selected in the cbxSimuls combo of theRedesListCtrl. COM registration adds the class to ArcMap's
' command category. OnCreate stores the application in g_App and enables the command only inside
' ArcMap. Enabled also requires a connection string, and OnClick reuses one global form across
' clicks.
Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs


<ComClass(cmdRI_CombinaTurnos.ClassId, cmdRI_CombinaTurnos.InterfaceId, cmdRI_CombinaTurnos.EventsId), ProgId("VELROLIX.cmdRI_CombinaTurnos")> _
Public NotInheritable Class cmdRI_CombinaTurnos
	Inherits BaseCommand
	
	#Region "COM Registration Function(s)"
	<ComRegisterFunction(), ComVisibleAttribute(False)> Public Shared Sub RegisterFunction(ByVal registerType As Type)
		 
		'Required for ArcGIS Component Category Registrar support
		ArcGISCategoryRegistration(registerType)
		 
	End Sub
	<ComUnregisterFunction(), ComVisibleAttribute(False)> Public Shared Sub UnregisterFunction(ByVal registerType As Type)
		 
		'Required for ArcGIS Component Category Registrar support
		ArcGISCategoryUnregistration(registerType)
		 
	End Sub
	
	Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
		' Doubled braces make Format emit literal braces around the GUID, giving the class's CLSID
		' key path.
		Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
		MxCommands.Register(regKey)
		
	End Sub
	Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
		Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
		MxCommands.Unregister(regKey)
		
	End Sub
	
	#End Region
	 
	Public Const ClassId As String = "631f0882-fee1-4bf0-9ad1-b859cff3213f"
	Public Const InterfaceId As String = "f666d1cf-a889-4f4b-b61d-7286778345ec"
	Public Const EventsId As String = "729b5503-eab8-4039-8eef-b4528f95d49f"
	
	Private m_application As IApplication
	
	Public Sub New()
		MyBase.New()
		
		MyBase.m_category = ""
		MyBase.m_caption = "Combina Turnos"
		MyBase.m_message = "Combina Turnos"
		MyBase.m_toolTip = "Combina Turnos"
		MyBase.m_name = ""
		
		Try
			' The icon comes from an embedded resource named after the class, e.g.
			' cmdRI_CombinaTurnos.bmp; if it is missing, the error is only traced and the command
			' has no image.
			Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
			MyBase.m_bitmap = New Bitmap(Me.GetType(), bitmapResourceName)
		Catch ex As Exception
			System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
		End Try
	End Sub
	
	Public Overrides ReadOnly Property Enabled() As Boolean
		Get
			
			' The button stays disabled until a connection string exists; after that, the base
			' class reports the m_enabled value set in OnCreate.
			If (g_oGlobals.sConnString Is Nothing) Then
				Return False
			Else
				Return MyBase.Enabled
			End If
			
		End Get
	End Property
	
	Public Overrides Sub OnCreate(ByVal hook As Object)
		If hook Is Nothing Then Exit Sub
		
		m_application = CType(hook, IApplication)
		' OnClick later reads the owner window handle from this global.
		g_App = m_application
		
		'Disable if it is not ArcMap
		If TypeOf hook Is IMxApplication Then
			m_enabled = True
		Else
			m_enabled = False
		End If
		
	End Sub
	
	Public Overrides Sub OnClick()
		g_oGlobalsArcGis.GetProjectFClasses(False)
		Dim aRed As String = getSelectedTextFromCombo(theRedesListCtrl.cbxSimuls, True)
		
		' Without a selection the click does nothing.
		If aRed Is Nothing Then
			Exit Sub
		End If
		
		If g_oLicense.bDemoMode = True Then
			If CheckMododemo(aRed) = False Then
				Exit Sub
			End If
		End If
		
		' The first click creates the form; later clicks reuse it and only change m_aRed.
		If theRICombinaTurnosForm Is Nothing Then
			theRICombinaTurnosForm = New frmRI_CombinaTurnos
			theRICombinaTurnosForm.m_aRed = aRed
			theRICombinaTurnosForm.Show(New Win32HWNDWrapper(g_App.hWnd))
			' This makes ArcMap's window the Win32 owner of the form.
			SetWindowLong(theRICombinaTurnosForm.Handle.ToInt32, GWL_HWNDPARENT, m_application.hWnd)
		Else
			theRICombinaTurnosForm.m_aRed = aRed
			' Show with an owner cannot run on a form that is already visible, so the form is
			' hidden first.
			theRICombinaTurnosForm.Visible = False
			theRICombinaTurnosForm.Show(New Win32HWNDWrapper(g_App.hWnd))
			SetWindowLong(theRICombinaTurnosForm.Handle.ToInt32, GWL_HWNDPARENT, m_application.hWnd)
		End If
		
	End Sub
End Class
