/*
 * Wraps a creatable COM coclass whose IMdElementCtrl methods are extern and run in the COM object.
 * The class also lists IMdControlSupport, but declares no members for it here.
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
	/// Casting an instance to IMdControlSupport or any listed interface is answered by the COM
	/// object's QueryInterface, not by managed code.
	/// </summary>
	[ComImport]
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[Guid("F618CB52-29AE-49C8-BF32-9845F642276B")]
	public class MdFileCtrlClass : IMdFileCtrl, MdFileCtrl, IMdElementCtrl, IMdControlSupport
	{
     [MethodImpl(MethodImplOptions.InternalCall)]
     virtual public extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);
     [MethodImpl(MethodImplOptions.InternalCall)]
     virtual public extern void Uninitialize();
     [MethodImpl(MethodImplOptions.InternalCall)]
     virtual public extern void Refresh();
	}
}
