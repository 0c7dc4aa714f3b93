/*
 * Creatable COM wrapper whose members are all extern InternalCall, so the runtime forwards each
 * call to the native object behind the GUID.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace ESRI.ArcGIS.GeoprocessingUI
{
  [Guid("FE028F5B-0E2B-4892-91A3-DCAEB9FAA5B0")]
  [ClassInterface(ClassInterfaceType.None)]
  [ComImport()] 
  [TypeLibType(TypeLibTypeFlags.FCanCreate)]
  public class MdSpatialReferenceCtrlClass:
    IMdSpatialReferenceCtrl, 
    MdSpatialReferenceCtrl, 
    IMdElementCtrl
  {
    /// <summary>
    /// Receives the hosting IMdElementEditor plus two BSTR strings; the propname given here is the
    /// key the editor's lookup methods accept.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);
    
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern void Uninitialize();
    
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern void Refresh();
  }
}
