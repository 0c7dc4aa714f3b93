/*
 * COM wrapper class for a creatable coclass. Initialize, Uninitialize and Refresh are extern and
 * are forwarded through IMdElementCtrl to the COM object built from the class GUID.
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
	[Guid("0625243D-AA23-4CD5-97ED-C1D6C2C18008")]
	public class MdLinearUnitCtrlClass : IMdLinearUnitCtrl, MdLinearUnitCtrl, IMdElementCtrl
	{
     /// <summary>
     /// [In] on every parameter means the editor pointer and both BSTRs are marshaled to the COM
     /// object only.
     /// </summary>
     [MethodImpl(MethodImplOptions.InternalCall)]
     virtual public extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);
     [MethodImpl(MethodImplOptions.InternalCall)]
     virtual public extern void Uninitialize();
     [MethodImpl(MethodImplOptions.InternalCall)]
     virtual public extern void Refresh();
	}
}
