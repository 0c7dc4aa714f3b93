/*
 * Declares a COM control class by GUID, with only the IMdElementCtrl members, each forwarded to
 * the native object when called.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace ESRI.ArcGIS.GeoprocessingUI
{
  [Guid("B26D07E4-50E5-45EF-944A-3D7570226445")]
  [ClassInterface(ClassInterfaceType.None)]
  [ComImport()] 
  [TypeLibType(TypeLibTypeFlags.FCanCreate)]
  public class MdTimeZoneCtrlClass:
    IMdTimeZoneCtrl, 
    MdTimeZoneCtrl, 
    IMdElementCtrl
  {
    /// <summary>
    /// The editor argument is marshalled as a COM interface, and both strings are marshalled as
    /// BSTRs for the native call.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);
    
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern void Uninitialize();
    
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern void Refresh();
  }
}
