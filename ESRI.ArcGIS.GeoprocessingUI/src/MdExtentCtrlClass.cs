/*
 * COM wrapper class whose Initialize, Uninitialize and Refresh have no managed body. The runtime
 * routes each call through the IMdElementCtrl interface to the COM object created from the class
 * GUID.
 */
namespace ESRI.ArcGIS.GeoprocessingUI
{
	using System;
	using System.Runtime.CompilerServices;
	using System.Runtime.InteropServices;
	using ESRI.ArcGIS.esriSystem;
	using ESRI.ArcGIS.CatalogUI;
	using ESRI.ArcGIS.Geoprocessing;
  
	[ComImport]
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[Guid("AD1931E6-1861-43F6-BA1E-49F7A168AA02")]
	public class MdExtentCtrlClass : IMdExtentCtrl, MdExtentCtrl, IMdElementCtrl
	{
     /// <summary>
     /// [In] marks the editor pointer and both BSTR strings as passed to the COM object only, with
     /// nothing marshaled back to the caller.
     /// </summary>
     [MethodImpl(MethodImplOptions.InternalCall)]
     virtual public extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);
     [MethodImpl(MethodImplOptions.InternalCall)]
     virtual public extern void Uninitialize();
     [MethodImpl(MethodImplOptions.InternalCall)]
     virtual public extern void Refresh();
	}
}
