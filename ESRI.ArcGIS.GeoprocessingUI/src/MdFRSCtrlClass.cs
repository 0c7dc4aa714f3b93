/*
 * Wraps a creatable COM coclass whose extern methods all run in the COM object. Besides
 * IMdElementCtrl's Initialize, Uninitialize and Refresh, it exposes AddTemplate, which hands an
 * IEditTemplate to the object as an interface pointer.
 */
namespace ESRI.ArcGIS.GeoprocessingUI
{
	using System;
	using System.Runtime.CompilerServices;
	using System.Runtime.InteropServices;
	using ESRI.ArcGIS.esriSystem;
	using ESRI.ArcGIS.Geoprocessing;
	using ESRI.ArcGIS.CatalogUI;
	using ESRI.ArcGIS.Carto;
  
	[ComImport]
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[Guid("E8AA3206-F056-41DB-9D7C-3514BD1B8B51")]
	public class MdFRSCtrlClass : IMdFRSCtrl, MdFRSCtrl, IMdElementCtrl
	{
     /// <summary>
     /// DispId 1 is the dispatch identifier a late-bound IDispatch caller uses to reach
     /// AddTemplate.
     /// </summary>
     [DispId(1)]
     [MethodImpl(MethodImplOptions.InternalCall)]
     virtual public extern void AddTemplate([MarshalAs(UnmanagedType.Interface)] IEditTemplate pTemplate);
     [MethodImpl(MethodImplOptions.InternalCall)]
     virtual public extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);
     [MethodImpl(MethodImplOptions.InternalCall)]
     virtual public extern void Uninitialize();
     [MethodImpl(MethodImplOptions.InternalCall)]
     virtual public extern void Refresh();
	}
}
