/*
 * Managed face of a native control class created by GUID; it offers the three IMdElementCtrl
 * calls, each implemented in native code.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace ESRI.ArcGIS.GeoprocessingUI
{
  [Guid("DCFB42B0-3FB4-4067-A9C7-702E7E9543A0")]
  [ClassInterface(ClassInterfaceType.None)]
  [ComImport()] 
  [TypeLibType(TypeLibTypeFlags.FCanCreate)]
  public class MdValueTableCtrlClass:
    IMdValueTableCtrl, 
    MdValueTableCtrl, 
    IMdElementCtrl
  {
    /// <summary>
    /// Any IMdElementEditor, including the two table control classes, can be the host; propname
    /// identifies the property the host serves.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);
    
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern void Uninitialize();
    
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern void Refresh();
  }
}
