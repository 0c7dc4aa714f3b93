/*
 * Wraps the COM object with the GUID below, so new creates it and every call goes into native
 * code. Because it implements both IMdElementCtrl and IMdElementEditor, it can be initialized
 * inside a parent editor while acting as the editor for its own registered child controls. Those
 * children ask it, by property name, for direction, data type, domain, value, enabled state and
 * messages.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace ESRI.ArcGIS.GeoprocessingUI
{
  /// <summary>
  /// With ClassInterfaceType.None no class interface is generated, so members are reached through
  /// the interfaces listed, and ComImport makes construction a COM activation by this GUID.
  /// </summary>
  [Guid("ECC50417-8F28-4829-89E2-E7026BEBFBB7")]
  [ClassInterface(ClassInterfaceType.None)]
  [ComImport()] 
  [TypeLibType(TypeLibTypeFlags.FCanCreate)]
  public class MdTableCtrlClass:
    IMdTableCtrl, 
    MdTableCtrl, 
    IMdElementCtrl,
    IMdElementEditor
  {
    /// <summary>
    /// Because this class is itself an IMdElementEditor, an instance of it or of
    /// MdSimpleTableCtrlClass can be passed as the editor argument here.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);
    
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern void Uninitialize();
    
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern void Refresh();
    
    /// <summary>
    /// Accepts any IMdElementCtrl with propname and dependencies strings matching those the child's
    /// own Initialize receives.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern void RegisterControl([In, MarshalAs(UnmanagedType.Interface)] IMdElementCtrl ctrl, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);
    
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern void UnregisterControls();
    
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern void ApplyChanges();
    
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern void OnElementChanged();
    
    /// <summary>
    /// Returns the esriMdDirection value by value as an enum, unlike the interface-returning
    /// lookups that follow.
    /// </summary>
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
    /// Shares its property-name key with GetValue; the IGPValue crosses as an interface pointer.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern void SetValue([In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.Interface)] ESRI.ArcGIS.Geodatabase.IGPValue value);
    
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern bool GetEnabled([In, MarshalAs(UnmanagedType.BStr)] string propname);
    
    /// <summary>
    /// Keyed by an IGPDataType and IGPDomain pair instead of a name, so a caller with only a
    /// property name needs GetDataType and GetDomain first.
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
    /// The parent window is an OLE_HANDLE typed as int, so an IntPtr handle has to be cast to int
    /// before the call.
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
