/*
 * COM wrapper class exposing a creatable coclass through IMdLocaleIDCtrl, MdLocaleIDCtrl and
 * IMdElementCtrl. All three methods forward to the COM object created from the class GUID.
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
	[Guid("789CB8AF-151E-4BEC-9D39-0E63E6A96118")]
	public class MdLocaleIDCtrlClass : IMdLocaleIDCtrl, MdLocaleIDCtrl, IMdElementCtrl
	{
     /// <summary>
     /// Managed strings become BSTRs for this call and the editor crosses as a COM interface
     /// pointer.
     /// </summary>
     [MethodImpl(MethodImplOptions.InternalCall)]
     virtual public extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);
     [MethodImpl(MethodImplOptions.InternalCall)]
     virtual public extern void Uninitialize();
     [MethodImpl(MethodImplOptions.InternalCall)]
     virtual public extern void Refresh();
	}
}
