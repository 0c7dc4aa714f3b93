/*
 * Declares .NET wrappers for COM classes of the geoprocessing UI. Each class is marked ComImport
 * with a fixed Guid, so creating one with new asks COM for that class. Every method is an extern
 * InternalCall, which the runtime forwards to the underlying COM object, so no state is kept on
 * the .NET side. Ten classes implement IMdElementCtrl (Initialize, Refresh, Uninitialize), and two
 * of them also implement IMdElementEditor, so either can be passed as the editor to another
 * control's Initialize. MdDefaultElementDialogClass hands out default editors and raises its
 * events through COM connection points.
 */
namespace ESRI.ArcGIS.GeoprocessingUI
{
    using ESRI.ArcGIS.Geodatabase;
    using ESRI.ArcGIS.Geoprocessing;
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// ClassInterfaceType.None makes the runtime generate no class interface, so COM clients reach
    /// the object only through the interfaces it lists. The TypeLibType value 2 matches
    /// TypeLibTypeFlags.FCanCreate, which marks the coclass as creatable. Every class in this
    /// namespace carries both attributes.
    /// </summary>
    [ComImport, Guid("8FF11934-D076-4202-9C45-14D8F1532592"), TypeLibType((short) 2), ClassInterface(ClassInterfaceType.None)]
    public class MdCLSelectionCriteriaCtrlClass : IMdCLSelectionCriteriaCtrl, MdCLSelectionCriteriaCtrl, IMdElementCtrl
    {
        /// <summary>
        /// The editor is marshalled as a COM interface pointer and both strings as BSTRs. The
        /// dependencies argument is a single string, not a list, so any splitting of it happens
        /// inside the COM object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);
        /// <summary>
        /// The wrapper declares no fields, so whatever Refresh works from is held inside the COM
        /// object and was set up through Initialize.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Refresh();
        /// <summary>
        /// Takes no arguments and returns nothing. It is the third member of the IMdElementCtrl
        /// surface shared by the control classes here.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Uninitialize();
    }

    /// <summary>
    /// Has the same three IMdElementCtrl members as the class above but a different Guid. Calls
    /// made through IMdCalculatorCtrl or MdCalculatorCtrl reach the same COM object.
    /// </summary>
    [ComImport, ClassInterface(ClassInterfaceType.None), TypeLibType((short) 2), Guid("CD56692A-4968-45D0-9D88-45E4946AB3DD")]
    public class MdCalculatorCtrlClass : IMdCalculatorCtrl, MdCalculatorCtrl, IMdElementCtrl
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Refresh();
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Uninitialize();
    }

    /// <summary>
    /// Has the same control surface with its own Guid. Because no class interface exists, callers
    /// should cast to one of the listed interfaces rather than rely on the class type.
    /// </summary>
    [ComImport, Guid("9562A8FD-9EC9-40AD-9A53-E887E5D0FCD9"), ClassInterface(ClassInterfaceType.None), TypeLibType((short) 2)]
    public class MdCellSizeXYCtrlClass : IMdCellSizeXYCtrl, MdCellSizeXYCtrl, IMdElementCtrl
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Refresh();
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Uninitialize();
    }

    /// <summary>
    /// Plays both roles: it is a control with Initialize, Refresh and Uninitialize, and it is an
    /// IMdElementEditor. That lets it be passed as the editor argument to child controls'
    /// Initialize while it is itself initialized against another editor.
    /// </summary>
    [ComImport, Guid("BEDF969C-20D2-4C41-96DA-32408CA72BF6"), ClassInterface(ClassInterfaceType.None), TypeLibType((short) 2)]
    public class MdCompositeCtrlClass : IMdCompositeCtrl, MdCompositeCtrl, IMdElementCtrl, IMdElementEditor
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ApplyChanges();
        /// <summary>
        /// The parent window arrives as an int under the OLE_HANDLE alias rather than as an IntPtr.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void EditEnvironments([In, ComAliasName("ESRI.ArcGIS.esriSystem.OLE_HANDLE")] int parent);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool GetEnabled([In, MarshalAs(UnmanagedType.BStr)] string propname);
        /// <summary>
        /// Unlike its neighbours, this method is not keyed by a property name. A caller can pass it
        /// the results of GetDataType and GetDomain for the same property name.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)][return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IEnumGPValue GetChoiceList([In, MarshalAs(UnmanagedType.Interface)] IGPDataType pDataType, [In, MarshalAs(UnmanagedType.Interface)] IGPDomain pDomain);
        [MethodImpl(MethodImplOptions.InternalCall)][return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetDisplayName([In, MarshalAs(UnmanagedType.BStr)] string propname);
        [MethodImpl(MethodImplOptions.InternalCall)][return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IGPDataType GetDataType([In, MarshalAs(UnmanagedType.BStr)] string propname);
        /// <summary>
        /// Returns an esriMdDirection enum value by value, so no COM object is created for the
        /// result.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern esriMdDirection GetDirection([In, MarshalAs(UnmanagedType.BStr)] string propname);
        [MethodImpl(MethodImplOptions.InternalCall)][return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IGPDomain GetDomain([In, MarshalAs(UnmanagedType.BStr)] string propname);
        [MethodImpl(MethodImplOptions.InternalCall)][return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IGPMessage GetMessage([In, MarshalAs(UnmanagedType.BStr)] string propname);
        /// <summary>
        /// The returned IEnumMDControls arrives as a COM interface pointer, which the runtime wraps
        /// in a runtime-callable wrapper.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)][return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IEnumMDControls GetRegisteredControls();
        /// <summary>
        /// Takes the same propname key as SetValue, GetDomain and GetMessage, so all of these look
        /// up one property by one string.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)][return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IGPValue GetValue([In, MarshalAs(UnmanagedType.BStr)] string propname);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void OnElementChanged();
        /// <summary>
        /// The arguments match Initialize except for the editor, which is not needed because this
        /// object implements IMdElementEditor itself.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void RegisterControl([In, MarshalAs(UnmanagedType.Interface)] IMdElementCtrl ctrl, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Refresh();
        /// <summary>
        /// The value crosses as an IGPValue interface pointer, so the COM side receives a
        /// reference, not a marshalled copy of its fields.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SetValue([In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.Interface)] IGPValue value);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ShowHelp([In, ComAliasName("ESRI.ArcGIS.esriSystem.OLE_HANDLE")] int parent);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Uninitialize();
        /// <summary>
        /// Takes no arguments and returns nothing, so it acts on every registration this object
        /// holds rather than on one control.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void UnregisterControls();
    }

    /// <summary>
    /// Also lists IMdControlSupport, yet it declares only the three IMdElementCtrl members.
    /// </summary>
    [ComImport, ClassInterface(ClassInterfaceType.None), TypeLibType((short) 2), Guid("330553E6-A5FD-11D5-A682-0008C711C8C1")]
    public class MdDatasetCtrlClass : IMdDatasetCtrl, MdDatasetCtrl, IMdElementCtrl, IMdControlSupport
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Refresh();
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Uninitialize();
    }

    /// <summary>
    /// Has the same three-member control surface and is registered under its own Guid.
    /// </summary>
    [ComImport, Guid("330553E4-A5FD-11D5-A682-0008C711C8C1"), TypeLibType((short) 2), ClassInterface(ClassInterfaceType.None)]
    public class MdDateCtrlClass : IMdDateCtrl, MdDateCtrl, IMdElementCtrl
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Refresh();
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Uninitialize();
    }

    /// <summary>
    /// ComSourceInterfaces names IMdElementDialogEvents as the outgoing interface. Through
    /// IMdElementDialogEvents_Event, .NET handlers are attached via the connection points this
    /// class exposes as an IConnectionPointContainer. The class implements no IMdElementCtrl or
    /// IMdElementEditor members.
    /// </summary>
    [ComImport, Guid("06E90260-39CE-482B-AF24-65C2E1B8EF62"), ClassInterface(ClassInterfaceType.None), TypeLibType((short) 2), ComSourceInterfaces(typeof(IMdElementDialogEvents))]
    public class MdDefaultElementDialogClass : MdDefaultElementDialog, IMdElementDialog, IMdElementDialogEvents_Event, IConnectionPointContainer
    {
        /// <summary>
        /// Returns a bool, unlike Show, which returns nothing. The parent window handle is passed
        /// as an int under the OLE_HANDLE alias.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool DoModal([In, ComAliasName("ESRI.ArcGIS.esriSystem.OLE_HANDLE")] int hWndParent);
        /// <summary>
        /// The enumerator comes back through an out parameter, as in the standard
        /// IConnectionPointContainer signature.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void EnumConnectionPoints([MarshalAs(UnmanagedType.Interface)] out IEnumConnectionPoints ppEnum);
        /// <summary>
        /// The interface id is passed by ref, and the matching connection point is returned through
        /// the out parameter. An example of such an id is the Guid of IMdElementDialogEvents.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void FindConnectionPoint([In] ref Guid riid, [MarshalAs(UnmanagedType.Interface)] out IConnectionPoint ppCP);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Hide();
        /// <summary>
        /// Element is marshalled as IUnknown, so any COM object can be passed. The result is an
        /// IMdElementEditor, the same type the control classes' Initialize takes as its editor.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)][return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IMdElementEditor GetDefaultElementEditor([In, MarshalAs(UnmanagedType.IUnknown)] object Element);
        /// <summary>
        /// The esriElementDialogButtonType value crosses by value as an enum.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SetButtons([In] esriElementDialogButtonType buttons);
        /// <summary>
        /// Returns nothing, so unlike DoModal it gives the caller no result. Hide is its
        /// counterpart on this class.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Show([In, ComAliasName("ESRI.ArcGIS.esriSystem.OLE_HANDLE")] int hWndParent);
    }

    /// <summary>
    /// Has the same three-member control surface under its own Guid.
    /// </summary>
    [ComImport, ClassInterface(ClassInterfaceType.None), TypeLibType((short) 2), Guid("330553E0-A5FD-11D5-A682-0008C711C8C1")]
    public class MdDoubleCtrlClass : IMdDoubleCtrl, MdDoubleCtrl, IMdElementCtrl
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Refresh();
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Uninitialize();
    }

    /// <summary>
    /// Has the same three-member control surface under its own Guid.
    /// </summary>
    [ComImport, TypeLibType((short) 2), ClassInterface(ClassInterfaceType.None), Guid("E494F50E-63EE-482D-B847-784D87924E5E")]
    public class MdDynamicListCtrlClass : IMdDynamicListCtrl, MdDynamicListCtrl, IMdElementCtrl
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Refresh();
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Uninitialize();
    }

    /// <summary>
    /// Has the same members as MdCompositeCtrlClass, so it too can serve as the editor for child
    /// controls while being a control itself.
    /// </summary>
    [ComImport, ClassInterface(ClassInterfaceType.None), Guid("C2F00CB7-B008-4D78-A56F-B636623F1B0B"), TypeLibType((short) 2)]
    public class MdEnvSpatRefCtrlClass : IMdEnvSpatRefCtrl, MdEnvSpatRefCtrl, IMdElementCtrl, IMdElementEditor
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ApplyChanges();
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void EditEnvironments([In, ComAliasName("ESRI.ArcGIS.esriSystem.OLE_HANDLE")] int parent);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool GetEnabled([In, MarshalAs(UnmanagedType.BStr)] string propname);
        [MethodImpl(MethodImplOptions.InternalCall)][return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IEnumGPValue GetChoiceList([In, MarshalAs(UnmanagedType.Interface)] IGPDataType pDataType, [In, MarshalAs(UnmanagedType.Interface)] IGPDomain pDomain);
        [MethodImpl(MethodImplOptions.InternalCall)][return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetDisplayName([In, MarshalAs(UnmanagedType.BStr)] string propname);
        [MethodImpl(MethodImplOptions.InternalCall)][return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IGPDataType GetDataType([In, MarshalAs(UnmanagedType.BStr)] string propname);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern esriMdDirection GetDirection([In, MarshalAs(UnmanagedType.BStr)] string propname);
        [MethodImpl(MethodImplOptions.InternalCall)][return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IGPDomain GetDomain([In, MarshalAs(UnmanagedType.BStr)] string propname);
        [MethodImpl(MethodImplOptions.InternalCall)][return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IGPMessage GetMessage([In, MarshalAs(UnmanagedType.BStr)] string propname);
        [MethodImpl(MethodImplOptions.InternalCall)][return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IEnumMDControls GetRegisteredControls();
        [MethodImpl(MethodImplOptions.InternalCall)][return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IGPValue GetValue([In, MarshalAs(UnmanagedType.BStr)] string propname);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void OnElementChanged();
        /// <summary>
        /// The control, property name and dependencies string mirror Initialize's arguments, with
        /// this object acting as the editor.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void RegisterControl([In, MarshalAs(UnmanagedType.Interface)] IMdElementCtrl ctrl, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Refresh();
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SetValue([In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.Interface)] IGPValue value);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ShowHelp([In, ComAliasName("ESRI.ArcGIS.esriSystem.OLE_HANDLE")] int parent);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Uninitialize();
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void UnregisterControls();
    }

    /// <summary>
    /// Has the same three IMdElementCtrl members as the other single-value controls, registered
    /// under its own Guid.
    /// </summary>
    [ComImport, Guid("EE08B436-6DAB-4EF6-AF17-FD192693C7FE"), ClassInterface(ClassInterfaceType.None), TypeLibType((short) 2)]
    public class MdEnvelopeCtrlClass : IMdEnvelopeCtrl, MdEnvelopeCtrl, IMdElementCtrl
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Initialize([In, MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Refresh();
        /// <summary>
        /// As on every control here, this call is forwarded to the COM object, and the wrapper
        /// releases nothing of its own.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Uninitialize();
    }
}
