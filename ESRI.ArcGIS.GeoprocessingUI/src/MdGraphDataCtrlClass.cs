/*
 * Wrapper for a creatable COM coclass. Its three IMdElementCtrl methods are extern, so each call
 * and its marshaled arguments go to the COM object, which holds all state.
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
	[Guid("38485B56-4975-4917-AA61-C5958129B0C5")]
	public class MdGraphDataCtrlClass : IMdGraphDataCtrl, MdGraphDataCtrl, IMdElementCtrl
	{
     /// <summary>
     /// The editor goes over as an interface pointer and both strings as BSTRs; all three are
     /// input-only.
     /// </summary>
     [MethodImpl(MethodImplOptions.InternalCall)]
     virtual public extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);
     [MethodImpl(MethodImplOptions.InternalCall)]
     virtual public extern void Uninitialize();
     [MethodImpl(MethodImplOptions.InternalCall)]
     virtual public extern void Refresh();
	}
}
