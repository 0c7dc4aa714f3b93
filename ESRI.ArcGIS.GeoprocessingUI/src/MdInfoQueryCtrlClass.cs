/*
 * COM wrapper class exposing a creatable coclass through IMdInfoQueryCtrl, MdInfoQueryCtrl and
 * IMdElementCtrl. Each extern method forwards to the COM object created from the class GUID.
 */
namespace ESRI.ArcGIS.GeoprocessingUI
{
	using System;
	using System.Runtime.CompilerServices;
	using System.Runtime.InteropServices;
	using ESRI.ArcGIS.esriSystem;
	using ESRI.ArcGIS.CatalogUI;
	using ESRI.ArcGIS.Geoprocessing;
  
	/// <summary>
	/// ComImport with this Guid makes construction create the COM object by CLSID;
	/// ClassInterfaceType.None leaves only the listed interfaces as entry points.
	/// </summary>
	[ComImport]
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[Guid("C99DBEED-9502-4020-8AB7-58C37EF539E1")]
	public class MdInfoQueryCtrlClass : IMdInfoQueryCtrl, MdInfoQueryCtrl, IMdElementCtrl
	{
     [MethodImpl(MethodImplOptions.InternalCall)]
     virtual public extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);
     [MethodImpl(MethodImplOptions.InternalCall)]
     virtual public extern void Uninitialize();
     [MethodImpl(MethodImplOptions.InternalCall)]
     virtual public extern void Refresh();
	}
}
