/*
 * Wraps the COM object registered under the GUID below, so constructing this class creates that
 * object and every member call goes into native code. It implements both IMdElementCtrl and
 * IMdElementEditor. One instance can therefore be hosted by a parent editor and also serve as the
 * editor that child controls are registered with. Those children then query it by property name
 * for data types, domains, values, messages and display names.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace ESRI.ArcGIS.GeoprocessingUI
{
  /// <summary>
  /// ComImport with ClassInterfaceType.None means the runtime generates no class interface. Callers
  /// reach the members through the listed interfaces, and new activates the COM class by this GUID.
  /// </summary>
  [Guid("F604736F-06D8-47CD-AC15-7055F7FCDAC0")]
  [ClassInterface(ClassInterfaceType.None)]
  [ComImport()] 
  [TypeLibType(TypeLibTypeFlags.FCanCreate)]
  public class MdSimpleTableCtrlClass:
    IMdSimpleTableCtrl, 
    MdSimpleTableCtrl, 
    IMdElementCtrl, 
    IMdElementEditor
  {
    /// <summary>
    /// The editor parameter is typed IMdElementEditor, so another instance of this class or of
    /// MdTableCtrlClass can be passed. Both strings cross as BSTRs.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);
    
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern void Uninitialize();
    
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern void Refresh();
    
    /// <summary>
    /// Takes any IMdElementCtrl, such as the three-method control classes in this namespace, along
    /// with the same propname and dependencies strings that their Initialize accepts.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern void RegisterControl([In, MarshalAs(UnmanagedType.Interface)] IMdElementCtrl ctrl, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);
    
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern void UnregisterControls();
    
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern void ApplyChanges();
    
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern void OnElementChanged();
    
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern ESRI.ArcGIS.Geoprocessing.esriMdDirection GetDirection([In, MarshalAs(UnmanagedType.BStr)] string propname);
    
    [MethodImpl(MethodImplOptions.InternalCall)]
    [return: MarshalAs(UnmanagedType.Interface)]
    public virtual extern ESRI.ArcGIS.Geodatabase.IGPDataType GetDataType([In, MarshalAs(UnmanagedType.BStr)] string propname);
    
    [MethodImpl(MethodImplOptions.InternalCall)]
    [return: MarshalAs(UnmanagedType.Interface)]
    public virtual extern ESRI.ArcGIS.Geodatabase.IGPDomain GetDomain([In, MarshalAs(UnmanagedType.BStr)] string propname);
    
    [MethodImpl(MethodImplOptions.InternalCall)]
    [return: MarshalAs(UnmanagedType.Interface)]
    public virtual extern ESRI.ArcGIS.Geodatabase.IGPValue GetValue([In, MarshalAs(UnmanagedType.BStr)] string propname);
    
    /// <summary>
    /// Uses the same property-name key as GetValue; the IGPValue argument is passed as a COM
    /// interface pointer.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern void SetValue([In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.Interface)] ESRI.ArcGIS.Geodatabase.IGPValue value);
    
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern bool GetEnabled([In, MarshalAs(UnmanagedType.BStr)] string propname);
    
    /// <summary>
    /// Unlike the other lookups, this one is keyed by a data type and domain pair rather than a
    /// property name, so a caller holding only a name needs GetDataType and GetDomain first.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [return: MarshalAs(UnmanagedType.Interface)]
    public virtual extern ESRI.ArcGIS.Geodatabase.IEnumGPValue GetChoiceList([In, MarshalAs(UnmanagedType.Interface)] ESRI.ArcGIS.Geodatabase.IGPDataType pDataType, [In, MarshalAs(UnmanagedType.Interface)] ESRI.ArcGIS.Geodatabase.IGPDomain pDomain);
    
    [MethodImpl(MethodImplOptions.InternalCall)]
    [return: MarshalAs(UnmanagedType.Interface)]
    public virtual extern ESRI.ArcGIS.Geodatabase.IGPMessage GetMessage([In, MarshalAs(UnmanagedType.BStr)] string propname);
    
    [MethodImpl(MethodImplOptions.InternalCall)]
    [return: MarshalAs(UnmanagedType.BStr)]
    public virtual extern string GetDisplayName([In, MarshalAs(UnmanagedType.BStr)] string propname);
    
    /// <summary>
    /// The parent window arrives as an OLE_HANDLE carried in a 32-bit int, so an IntPtr handle has
    /// to be converted to int by the caller.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern void ShowHelp([In, ComAliasName("ESRI.ArcGIS.esriSystem.OLE_HANDLE")] int parent);
    
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern void EditEnvironments([In, ComAliasName("ESRI.ArcGIS.esriSystem.OLE_HANDLE")] int parent);
    
    [MethodImpl(MethodImplOptions.InternalCall)]
    [return: MarshalAs(UnmanagedType.Interface)]
    public virtual extern IEnumMDControls GetRegisteredControls();
  }
}
