/*
 * Wraps a creatable COM coclass that acts both as an element control and as an element editor.
 * Besides IMdElementCtrl's Initialize, Uninitialize and Refresh, it implements IMdElementEditor,
 * whose members register controls and read or write per-property state keyed by a property name.
 * All bodies run in the COM object. Strings cross as BSTRs and geoprocessing objects as interface
 * pointers. Because the class is itself an IMdElementEditor, an instance can be passed as the
 * editor argument to another control's Initialize.
 */
namespace ESRI.ArcGIS.GeoprocessingUI
{
	using System;
	using System.Runtime.CompilerServices;
	using System.Runtime.InteropServices;
	using ESRI.ArcGIS.esriSystem;
	using ESRI.ArcGIS.CatalogUI;
	using ESRI.ArcGIS.Geodatabase;
	using ESRI.ArcGIS.Geoprocessing;
  
	[ComImport]
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[Guid("FBA8F061-971B-42DF-A918-AB8087C21013")]
	public class MdLineSimplifyCtrlClass : IMdLineSimplifyCtrl, MdLineSimplifyCtrl, IMdElementCtrl, IMdElementEditor
	{
     /// <summary>
     /// In the control role, the object receives an editor, a property name and a dependencies
     /// string, all marshaled input-only.
     /// </summary>
     [MethodImpl(MethodImplOptions.InternalCall)]
     virtual public extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);
     [MethodImpl(MethodImplOptions.InternalCall)]
     virtual public extern void Uninitialize();
     [MethodImpl(MethodImplOptions.InternalCall)]
     virtual public extern void Refresh();
     /// <summary>
     /// In the editor role, RegisterControl takes the same property name and dependencies strings
     /// that Initialize receives, with the control as the interface argument.
     /// </summary>
     [MethodImpl(MethodImplOptions.InternalCall)]
     virtual public extern void RegisterControl([In, MarshalAs(UnmanagedType.Interface)] IMdElementCtrl ctrl, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);
     [MethodImpl(MethodImplOptions.InternalCall)]
     virtual public extern void UnregisterControls();
     [MethodImpl(MethodImplOptions.InternalCall)]
     virtual public extern void ApplyChanges();
     [MethodImpl(MethodImplOptions.InternalCall)]
     virtual public extern void OnElementChanged();
     /// <summary>
     /// The propname string is the key for this getter, the following getters and SetValue. The
     /// esriMdDirection result returns as an enum value.
     /// </summary>
     [MethodImpl(MethodImplOptions.InternalCall)]
     virtual public extern esriMdDirection GetDirection([In, MarshalAs(UnmanagedType.BStr)] string propname);
     [MethodImpl(MethodImplOptions.InternalCall)]
     [return: MarshalAs(UnmanagedType.Interface)]
     virtual public extern IGPDataType GetDataType([In, MarshalAs(UnmanagedType.BStr)] string propname);
     [MethodImpl(MethodImplOptions.InternalCall)]
     [return: MarshalAs(UnmanagedType.Interface)]
     virtual public extern IGPDomain GetDomain([In, MarshalAs(UnmanagedType.BStr)] string propname);
     [MethodImpl(MethodImplOptions.InternalCall)]
     [return: MarshalAs(UnmanagedType.Interface)]
     virtual public extern IGPValue GetValue([In, MarshalAs(UnmanagedType.BStr)] string propname);
     /// <summary>
     /// SetValue passes the IGPValue to the COM object as an interface pointer alongside its
     /// property name.
     /// </summary>
     [MethodImpl(MethodImplOptions.InternalCall)]
     virtual public extern void SetValue([In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.Interface)] IGPValue value);
     [MethodImpl(MethodImplOptions.InternalCall)]
     virtual public extern bool GetEnabled([In, MarshalAs(UnmanagedType.BStr)] string propname);
     /// <summary>
     /// Unlike the neighbouring getters, GetChoiceList is keyed by a data type and a domain rather
     /// than a property name.
     /// </summary>
     [MethodImpl(MethodImplOptions.InternalCall)]
     [return: MarshalAs(UnmanagedType.Interface)]
     virtual public extern IEnumGPValue GetChoiceList([In, MarshalAs(UnmanagedType.Interface)] IGPDataType pDataType, [In, MarshalAs(UnmanagedType.Interface)] IGPDomain pDomain);
     [MethodImpl(MethodImplOptions.InternalCall)]
     [return: MarshalAs(UnmanagedType.Interface)]
     virtual public extern IGPMessage GetMessage([In, MarshalAs(UnmanagedType.BStr)] string propname);
     [MethodImpl(MethodImplOptions.InternalCall)]
     [return: MarshalAs(UnmanagedType.BStr)]
     virtual public extern string GetDisplayName([In, MarshalAs(UnmanagedType.BStr)] string propname);
     /// <summary>
     /// As the ComAliasName records, parent is an OLE_HANDLE carried as an int; EditEnvironments
     /// takes its parent the same way.
     /// </summary>
     [MethodImpl(MethodImplOptions.InternalCall)]
     virtual public extern void ShowHelp([In, ComAliasName("ESRI.ArcGIS.esriSystem.OLE_HANDLE")] int parent);
     [MethodImpl(MethodImplOptions.InternalCall)]
     virtual public extern void EditEnvironments([In, ComAliasName("ESRI.ArcGIS.esriSystem.OLE_HANDLE")] int parent);
     /// <summary>
     /// The result comes back as an IEnumMDControls COM interface pointer.
     /// </summary>
     [MethodImpl(MethodImplOptions.InternalCall)]
     [return: MarshalAs(UnmanagedType.Interface)]
     virtual public extern IEnumMDControls GetRegisteredControls();
	}
}
