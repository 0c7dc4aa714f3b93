/*
 * Managed wrapper for a COM control class identified by its GUID; it exposes only the three
 * IMdElementCtrl calls, each implemented in native code.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace ESRI.ArcGIS.GeoprocessingUI
{
  [Guid("7A47E79C-9734-4167-9698-BFB00F43AE41")]
  [ClassInterface(ClassInterfaceType.None)]
  [ComImport()] 
  [TypeLibType(TypeLibTypeFlags.FCanCreate)]
  public class MdSliderCtrlClass:
    IMdSliderCtrl, 
    MdSliderCtrl, 
    IMdElementCtrl
  {
    /// <summary>
    /// The editor is passed as a COM interface pointer, so any IMdElementEditor implementer works
    /// here, including MdTableCtrlClass and MdSimpleTableCtrlClass.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);
    
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern void Uninitialize();
    
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern void Refresh();
  }
}
