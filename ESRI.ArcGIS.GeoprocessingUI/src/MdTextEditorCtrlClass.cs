/*
 * Managed COM wrapper for a text-editing control; creating it activates the object by GUID, and
 * the three IMdElementCtrl members run natively.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace ESRI.ArcGIS.GeoprocessingUI
{
  [Guid("E5456E51-0C41-4797-9EE4-5269820C6F0E")]
  [ClassInterface(ClassInterfaceType.None)]
  [ComImport()] 
  [TypeLibType(TypeLibTypeFlags.FCanCreate)]
  public class MdTextEditorCtrlClass:
    IMdTextEditorCtrl, 
    MdTextEditorCtrl, 
    IMdElementCtrl
  {
    /// <summary>
    /// Takes its host editor as an IMdElementEditor interface pointer, plus the property name and
    /// dependency list as BSTR strings.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);
    
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern void Uninitialize();
    
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern void Refresh();
  }
}
