/*
 * Managed COM wrapper for a control activated by GUID, exposing only Initialize, Uninitialize and
 * Refresh from IMdElementCtrl, all native.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace ESRI.ArcGIS.GeoprocessingUI
{
  [Guid("CE4954E4-A51A-4AF0-8D18-E4CD9F9BD529")]
  [ClassInterface(ClassInterfaceType.None)]
  [ComImport()] 
  [TypeLibType(TypeLibTypeFlags.FCanCreate)]
  public class MdXYDomainCtrlClass:
    IMdXYDomainCtrl, 
    MdXYDomainCtrl, 
    IMdElementCtrl
  {
    /// <summary>
    /// The editor argument may be any IMdElementEditor implementer, and propname is the key the
    /// editor's Get and Set methods accept.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);
    
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern void Uninitialize();
    
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern void Refresh();
  }
}
