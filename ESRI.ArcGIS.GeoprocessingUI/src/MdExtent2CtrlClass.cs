/*
 * Wrapper for a creatable COM coclass. Constructing it creates the COM object from the class GUID,
 * and each extern method forwards its call and marshaled arguments to that object's IMdElementCtrl
 * implementation.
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
	[Guid("15F0D1C1-F783-49BC-8D16-619B8E92F668")]
	public class MdExtent2CtrlClass : IMdExtent2Ctrl, MdExtent2Ctrl, IMdElementCtrl
	{
     [MethodImpl(MethodImplOptions.InternalCall)]
     virtual public extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);
     [MethodImpl(MethodImplOptions.InternalCall)]
     virtual public extern void Uninitialize();
     [MethodImpl(MethodImplOptions.InternalCall)]
     virtual public extern void Refresh();
	}
}
