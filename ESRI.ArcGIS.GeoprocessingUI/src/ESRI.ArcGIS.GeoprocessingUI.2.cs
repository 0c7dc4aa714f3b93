/*
 * Declares managed wrappers for native COM classes that serve as geoprocessing parameter controls.
 * Constructing any of them with new makes the runtime create the native object from the class
 * GUID, and every method call is forwarded to it; no method has a managed body. Every control
 * shares one lifecycle through IMdElementCtrl: Initialize binds it to an IMdElementEditor, a
 * property name and a dependency string, and Refresh and Uninitialize follow. MdMultiCtrlClass
 * alone also implements IMdElementEditor, so it can host controls registered by property name
 * while also being initialized as a control under another editor.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using ESRI.ArcGIS.Geodatabase;
using ESRI.ArcGIS.Geoprocessing;

namespace ESRI.ArcGIS.GeoprocessingUI
{

    /// <summary>
    /// The Guid on this and every class below is the CLSID that new passes to COM creation.
    /// ClassInterfaceType.None means no class interface is generated, so callers reach the members
    /// through the listed interfaces. FCanCreate marks the class as creatable.
    /// </summary>
    [ComImport()]
    [Guid("330553E2-A5FD-11D5-A682-0008C711C8C1")]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class MdLongCtrlClass : IMdLongCtrl, MdLongCtrl, IMdElementCtrl
    {
        /// <summary>
        /// The editor is passed as a COM interface pointer. Both strings are copied into BSTRs that
        /// exist only for the call, and a null string arrives as a null BSTR. The dependencies text
        /// is handed to the native control as is; nothing in managed code parses it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);

        /// <summary>
        /// Takes no arguments, so whatever Initialize set up is released entirely on the native
        /// side.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Uninitialize();

        /// <summary>
        /// Takes no arguments and returns nothing. Any state it shows comes from the editor and
        /// property name given to Initialize.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Refresh();
    }

    /// <summary>
    /// Creatable COM control with the same IMdElementCtrl shape as the long control above; it
    /// differs only in CLSID and its own IMdMDFuncNamesCtrl interface.
    /// </summary>
    [ComImport()]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("30847C9E-7AE0-4BB0-BF49-D0AF0E3FBEEC")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class MdMDFuncNamesCtrlClass : IMdMDFuncNamesCtrl, MdMDFuncNamesCtrl, IMdElementCtrl
    {
        /// <summary>
        /// The [In] marking makes the call one-way: the marshaller sends the editor and strings to
        /// the native object and copies nothing back.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);

        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Uninitialize();

        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Refresh();
    }

    /// <summary>
    /// Creatable COM control exposing IMdMDomainCtrl alongside the shared IMdElementCtrl lifecycle.
    /// </summary>
    [ComImport()]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("A340595F-C4C7-4E88-ACF0-076091691A9F")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class MdMDomainCtrlClass : IMdMDomainCtrl, MdMDomainCtrl, IMdElementCtrl
    {
        /// <summary>
        /// Same Initialize contract as the other controls: an editor, a property name and a
        /// dependency string, each converted for COM as it is passed.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);

        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Uninitialize();

        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Refresh();
    }

    /// <summary>
    /// Creatable COM control exposing IMdMakeQueryTableCtrl besides IMdElementCtrl.
    /// </summary>
    [ComImport()]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("5BB0F32B-8011-4A2B-A4FF-386A9A677201")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class MdMakeQueryTableCtrlClass : IMdMakeQueryTableCtrl, MdMakeQueryTableCtrl, IMdElementCtrl
    {
        /// <summary>
        /// Because the method is virtual extern with InternalCall, the runtime dispatches it
        /// through the interface slot of the native object instead of any managed code.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);

        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Uninitialize();

        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Refresh();
    }

    /// <summary>
    /// This class is both an element editor and an element control. Other controls are registered
    /// with it under property names, and it answers the editor queries below by property name.
    /// Through IMdElementCtrl it can itself be initialized under a parent editor, which allows
    /// nesting.
    /// </summary>
    [ComImport()]
    [Guid("1BD455F0-CB33-11D5-A698-0008C711C8C1")]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class MdMultiCtrlClass : IMdElementEditor, MdMultiCtrl, IMdElementCtrl, IMdMultiCtrl
    {
        /// <summary>
        /// The control pointer, property name and dependency string go to the native editor. The
        /// same triple matches the arguments that IMdElementCtrl.Initialize takes on the control
        /// side.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void RegisterControl([In, MarshalAs(UnmanagedType.Interface)] IMdElementCtrl ctrl, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);

        /// <summary>
        /// Takes no argument, so it works on all registered controls at once rather than one
        /// property.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void UnregisterControls();

        /// <summary>
        /// Returns nothing and reports no result, so a native failure reaches managed callers only
        /// as the exception the runtime raises from the returned HRESULT.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ApplyChanges();

        /// <summary>
        /// Takes no property name, so it is a notification for the editor as a whole.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void OnElementChanged();
        
        /// <summary>
        /// The esriMdDirection result crosses COM as its underlying integer and is read back as the
        /// enum.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern esriMdDirection GetDirection([In, MarshalAs(UnmanagedType.BStr)] string propname);
        
        /// <summary>
        /// The returned interface pointer is wrapped in a runtime callable wrapper; a null pointer
        /// comes back as null.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IGPDataType GetDataType([In, MarshalAs(UnmanagedType.BStr)] string propname);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IGPDomain GetDomain([In, MarshalAs(UnmanagedType.BStr)] string propname);

        /// <summary>
        /// Paired with SetValue below, both keyed by the same property-name string.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IGPValue GetValue([In, MarshalAs(UnmanagedType.BStr)] string propname);

        /// <summary>
        /// The IGPValue crosses as an interface pointer marked [In], so the native side receives
        /// the reference and nothing is copied back into the argument.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SetValue([In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.Interface)] IGPValue value);

        /// <summary>
        /// The bool result is marshalled with the COM interop default for Boolean, VARIANT_BOOL.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool GetEnabled([In, MarshalAs(UnmanagedType.BStr)] string propname);

        /// <summary>
        /// Unlike the other lookups, this one takes a data type and a domain instead of a property
        /// name. A caller can feed it the results of GetDataType and GetDomain for one property.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IEnumGPValue GetChoiceList([In, MarshalAs(UnmanagedType.Interface)] IGPDataType pDataType, [In, MarshalAs(UnmanagedType.Interface)] IGPDomain pDomain);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IGPMessage GetMessage([In, MarshalAs(UnmanagedType.BStr)] string propname);

        /// <summary>
        /// The native BSTR result is converted to a managed string, and the marshaller then frees
        /// the BSTR.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetDisplayName([In, MarshalAs(UnmanagedType.BStr)] string propname);

        /// <summary>
        /// The parent is a window handle typed as OLE_HANDLE and passed as a 32-bit int.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ShowHelp([In, ComAliasName("ESRI.ArcGIS.esriSystem.OLE_HANDLE")] int parent);

        /// <summary>
        /// Takes the same kind of parent window handle as ShowHelp.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void EditEnvironments([In, ComAliasName("ESRI.ArcGIS.esriSystem.OLE_HANDLE")] int parent);

        /// <summary>
        /// Returns an enumerator over the controls added through RegisterControl.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IEnumMDControls GetRegisteredControls();

        /// <summary>
        /// This is the control-side Initialize of the multi control: it binds to a parent editor
        /// while still serving as an editor for its own registered controls.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);

        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Uninitialize();

        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Refresh();
    }

    /// <summary>
    /// Creatable COM control exposing IMdPasswordCtrl with the shared lifecycle methods.
    /// </summary>
    [ComImport()]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("DC4D873E-0CC3-4AA9-A41F-034A79FFA255")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class MdPasswordCtrlClass : IMdPasswordCtrl, MdPasswordCtrl, IMdElementCtrl
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);

        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Uninitialize();

        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Refresh();
    }

    /// <summary>
    /// Creatable COM control exposing IMdPointCtrl with the shared lifecycle methods.
    /// </summary>
    [ComImport()]
    [Guid("6F61DB8B-0006-4565-9E09-116505745E50")]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class MdPointCtrlClass : IMdPointCtrl, MdPointCtrl, IMdElementCtrl
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);

        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Uninitialize();

        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Refresh();
    }

    /// <summary>
    /// Creatable COM control exposing IMdRSCtrl with the shared lifecycle methods.
    /// </summary>
    [ComImport()]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("D6D9B0AB-9339-4895-B69C-00CD49ECC7AE")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class MdRSCtrlClass : IMdRSCtrl, MdRSCtrl, IMdElementCtrl
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);

        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Uninitialize();

        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Refresh();
    }

    /// <summary>
    /// Creatable COM control exposing IMdRadioCtrl with the shared lifecycle methods.
    /// </summary>
    [ComImport()]
    [Guid("485D3503-E739-42A0-B3FC-B71F393110A7")]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class MdRadioCtrlClass : IMdRadioCtrl, MdRadioCtrl, IMdElementCtrl
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);

        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Uninitialize();

        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Refresh();
    }

    /// <summary>
    /// Creatable COM control exposing IMdRandomDistributionCtrl with the shared lifecycle methods.
    /// </summary>
    [ComImport()]
    [Guid("D4894A0C-8A0F-4674-9EBF-2C182E3C43C6")]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class MdRandomDistributionCtrlClass : IMdRandomDistributionCtrl, MdRandomDistributionCtrl, IMdElementCtrl
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);

        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Uninitialize();

        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Refresh();
    }

    /// <summary>
    /// Creatable COM control exposing IMdRandomGeneratorCtrl with the shared lifecycle methods.
    /// </summary>
    [ComImport()]
    [Guid("108DA0D3-A7A1-4EA1-8251-777C9629E022")]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class MdRandomGeneratorCtrlClass : IMdRandomGeneratorCtrl, MdRandomGeneratorCtrl, IMdElementCtrl
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);

        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Uninitialize();

        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Refresh();
    }

    /// <summary>
    /// This is the first of four raster controls below that share the MdRasterGDBEnv prefix. Each
    /// has its own CLSID and interface but the same three IMdElementCtrl methods.
    /// </summary>
    [ComImport()]
    [Guid("99BA8ECB-46EF-414D-9D4F-2C596F0E7EF2")]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class MdRasterGDBEnvCompressionCtrlClass : IMdRasterGDBEnvCompressionCtrl, MdRasterGDBEnvCompressionCtrl, IMdElementCtrl
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);

        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Uninitialize();

        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Refresh();
    }

    /// <summary>
    /// Creatable COM control exposing IMdRasterGDBEnvPyramidCtrl.
    /// </summary>
    [ComImport()]
    [Guid("3DBB19A8-237F-49C8-81A4-EA977E783891")]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class MdRasterGDBEnvPyramidCtrlClass : IMdRasterGDBEnvPyramidCtrl, MdRasterGDBEnvPyramidCtrl, IMdElementCtrl
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);

        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Uninitialize();

        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Refresh();
    }

    /// <summary>
    /// Attribute order differs from the classes above, but attribute order has no effect. The Guid
    /// still sets the CLSID.
    /// </summary>
    [ComImport()]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("29DB575F-767E-4B03-B301-47ECF09909CA")]
    public class MdRasterGDBEnvStatisticsCtrlClass : IMdRasterGDBEnvStatisticsCtrl, MdRasterGDBEnvStatisticsCtrl, IMdElementCtrl
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);

        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Uninitialize();

        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Refresh();
    }

    /// <summary>
    /// Creatable COM control exposing IMdRasterGDBEnvTileSizeCtrl.
    /// </summary>
    [ComImport()]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("B3720114-008A-4D20-8565-D05730812A56")]
    public class MdRasterGDBEnvTileSizeCtrlClass : IMdRasterGDBEnvTileSizeCtrl, MdRasterGDBEnvTileSizeCtrl, IMdElementCtrl
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);

        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Uninitialize();

        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Refresh();
    }

    /// <summary>
    /// Creatable COM control exposing IMdRasterInputCtrl with the shared lifecycle methods.
    /// </summary>
    [ComImport()]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("A7CB6E9D-18A8-4943-942E-3C591DB4DA50")]
    public class MdRasterInputCtrlClass : IMdRasterInputCtrl, MdRasterInputCtrl, IMdElementCtrl
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);

        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Uninitialize();

        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Refresh();
    }

    /// <summary>
    /// This is the last control in the set. It exposes IMdRasterTypeCtrl and follows the same
    /// Initialize, Uninitialize and Refresh shape as every other class here.
    /// </summary>
    [ComImport()]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("E91BE068-D021-4D86-8D5C-52082DC18316")]
    public class MdRasterTypeCtrlClass : IMdRasterTypeCtrl, MdRasterTypeCtrl, IMdElementCtrl
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);

        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Uninitialize();

        /// <summary>
        /// Like every Refresh here, it is forwarded to the native object. Any exception comes from
        /// the runtime translating a failing HRESULT.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Refresh();
    }
}
