/*
 * Declares managed bindings for the COM types of a geoprocessing user interface. These are an
 * element editor that holds values keyed by property name, element controls that attach to such an
 * editor, a change callback, and several creatable control and command classes. None of these
 * members has a managed body; each is an interface member or an extern that the runtime forwards
 * to the COM object behind the type's GUID. A control's Initialize takes the same editor, property
 * name and dependency string that IMdElementEditor.RegisterControl pairs with a control. Every
 * per-property getter and SetValue on the editor is looked up by that same property name.
 */
namespace ESRI.ArcGIS.GeoprocessingUI
{
	using System;
	using System.Runtime.CompilerServices;
	using System.Runtime.InteropServices;
	using ESRI.ArcGIS.esriSystem;
	
	
	/// <summary>
	/// InterfaceIsIUnknown makes this a vtable-only interface, so the runtime calls each member by
	/// its slot position. Inserting, removing or reordering a method shifts every later slot and
	/// sends calls to the wrong native entry.
	/// </summary>
	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[TypeLibType(TypeLibTypeFlags.FOleAutomation)]
	[Guid("E85E3FD0-0C42-44aa-9ACA-715CCD9CC588")]
	public interface IMdElementEditor 
	{
		#region Methods
		/// <summary>
		/// Takes the property name and dependency string as two separate BSTRs, in the same order a
		/// control's Initialize receives them; dependencies arrives as a single string, not as a
		/// collection.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		void RegisterControl([In] [MarshalAs(UnmanagedType.Interface)] IMdElementCtrl ctrl, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);
		
		/// <summary>
		/// Takes no control or property name, so this interface offers no way to remove just one
		/// registration.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		void UnregisterControls();
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		void ApplyChanges();
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		void OnElementChanged();
		
		/// <summary>
		/// Returns the direction as an esriMdDirection enum value for the named property; nothing
		/// is marshalled beyond the integral enum value.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		ESRI.ArcGIS.Geoprocessing.esriMdDirection GetDirection([In, MarshalAs(UnmanagedType.BStr)] string propname);
		
		/// <summary>
		/// GetDataType, GetDomain and GetValue each return a COM interface pointer that the
		/// marshaller wraps in a runtime callable wrapper for the named property.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return:MarshalAs(UnmanagedType.Interface)]
		ESRI.ArcGIS.Geodatabase.IGPDataType GetDataType([In, MarshalAs(UnmanagedType.BStr)] string propname);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return:MarshalAs(UnmanagedType.Interface)]
		ESRI.ArcGIS.Geodatabase.IGPDomain GetDomain([In, MarshalAs(UnmanagedType.BStr)] string propname);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return:MarshalAs(UnmanagedType.Interface)]
		ESRI.ArcGIS.Geodatabase.IGPValue GetValue([In, MarshalAs(UnmanagedType.BStr)] string propname);
		
		/// <summary>
		/// Writes through the same property-name key that GetValue reads, so a value set here is
		/// addressed exactly as it is later fetched.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		void SetValue([In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.Interface)] ESRI.ArcGIS.Geodatabase.IGPValue value);

		/// <summary>
		/// With no MarshalAs on the return, the bool uses the COM interop default, a VARIANT_BOOL,
		/// rather than a 4-byte Win32 BOOL.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		bool GetEnabled([In, MarshalAs(UnmanagedType.BStr)] string propname);
		
		/// <summary>
		/// Unlike its neighbours this takes a data type and domain rather than a property name, so
		/// a caller starting from a name must first fetch both with GetDataType and GetDomain.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return:MarshalAs(UnmanagedType.Interface)]
		ESRI.ArcGIS.Geodatabase.IEnumGPValue GetChoiceList([In, MarshalAs(UnmanagedType.Interface)] ESRI.ArcGIS.Geodatabase.IGPDataType pDataType, [In, MarshalAs(UnmanagedType.Interface)] ESRI.ArcGIS.Geodatabase.IGPDomain pDomain);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return:MarshalAs(UnmanagedType.Interface)]
		ESRI.ArcGIS.Geodatabase.IGPMessage GetMessage([In, MarshalAs(UnmanagedType.BStr)] string propname);

		/// <summary>
		/// The marshaller converts the returned BSTR into a managed string and frees the native
		/// copy.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return:MarshalAs(UnmanagedType.BStr)]
		string GetDisplayName([In, MarshalAs(UnmanagedType.BStr)] string propname);
		
		/// <summary>
		/// The parent window handle travels as a 32-bit int tagged OLE_HANDLE, so a managed caller
		/// has to narrow an IntPtr handle, for example with ToInt32, before passing it.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		void ShowHelp([In, ComAliasName("ESRI.ArcGIS.esriSystem.OLE_HANDLE")] int parent);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		void EditEnvironments([In, ComAliasName("ESRI.ArcGIS.esriSystem.OLE_HANDLE")] int parent);
		
		/// <summary>
		/// Returns the registered controls as an IEnumMDControls enumerator, not as a managed
		/// collection.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return:MarshalAs(UnmanagedType.Interface)]
		IEnumMDControls GetRegisteredControls();

		#endregion
	}
	
	/// <summary>
	/// Has a single slot after the IUnknown methods; its OnElementChanged has the same signature as
	/// the one on IMdElementEditor but is a separate vtable entry on a separate interface.
	/// </summary>
	[ComImport]
	[Guid("80E6CEDA-68E0-4720-8488-A34B741EB2E7")]
	[TypeLibType(TypeLibTypeFlags.FOleAutomation)]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	public interface IMdElementEditorCallback 
	{
		#region Methods
		[MethodImpl(MethodImplOptions.InternalCall)]
		void OnElementChanged();
		#endregion
	}
	
	/// <summary>
	/// Has no InterfaceType attribute, so the runtime treats it as dual, which matches the FDual
	/// flag: it can be called by vtable slot or late-bound through IDispatch.
	/// </summary>
	[Guid("ED108178-E553-47ab-A5EB-FD440E01A554")]
	[ComImport]
	[TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
	public interface IMdFRSCtrl 
	{
		#region Methods
		/// <summary>
		/// DispId(1) is the member ID a late-bound IDispatch caller uses, while vtable callers rely
		/// on this being the first slot.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1)]
		void AddTemplate([MarshalAs(UnmanagedType.Interface)] ESRI.ArcGIS.Carto.IEditTemplate pTemplate);
		#endregion
	}
	
	/// <summary>
	/// Both members take plain ints; the ComAliasName attributes tie them to the OLE_HANDLE and
	/// OLE_COLOR type-library aliases without changing the 4-byte value that is marshalled.
	/// </summary>
	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("0F58A06D-097C-4ddb-9CF6-229D2E05A0C6")]
	public interface IProtectNameGeoprocessingUI
	{
		#region Methods
		[MethodImpl(MethodImplOptions.InternalCall)]
		void ProtectOLE_HANDLE([ComAliasName("ESRI.ArcGIS.esriSystem.OLE_HANDLE")] int aHandle);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		void ProtectOLE_COLOR([ComAliasName("ESRI.ArcGIS.esriSystem.OLE_COLOR")] int aColor);
		#endregion
	}
	
	/// <summary>
	/// As a ComImport class with FCanCreate, constructing it with new activates the COM coclass
	/// registered under this GUID. ClassInterfaceType.None means no class interface is generated,
	/// so its members are reached through the ICommand interface it lists.
	/// </summary>
	[ComImport]
	[Guid("E7862BF6-14EA-4dfa-8D7D-DAB066B673A4")]
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	public class ImportScriptToolMenuItemsClass : ImportScriptToolMenuItems, ESRI.ArcGIS.SystemUI.ICommand
	{
		#region Methods
		
		/// <summary>
		/// Every ICommand property here has only a getter, so the command's state and text can be
		/// read but never set from managed code.
		/// </summary>
		public virtual extern bool Enabled
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			get;
		}
		
		public virtual extern bool Checked
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			get;
		}
		
		public virtual extern string Name
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[return:MarshalAs(UnmanagedType.BStr)]
			get;
		}
		
		public virtual extern string Caption
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[return:MarshalAs(UnmanagedType.BStr)]
			get;
		}
		
		public virtual extern string Tooltip
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[return:MarshalAs(UnmanagedType.BStr)]
			get;
		}
		
		public virtual extern string Message
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[return:MarshalAs(UnmanagedType.BStr)]
			get;
		}
		
		public virtual extern string HelpFile
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[return:MarshalAs(UnmanagedType.BStr)]
			get;
		}
		
		public virtual extern int HelpContextID
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			get;
		}
		
		/// <summary>
		/// The bitmap is returned as a raw int tagged OLE_HANDLE rather than as a managed image, so
		/// any conversion to a drawable object is left to the caller.
		/// </summary>
		public virtual extern int Bitmap
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[return:ComAliasName("ESRI.ArcGIS.esriSystem.OLE_HANDLE")]
			get;
		}
		
		public virtual extern string Category
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[return:MarshalAs(UnmanagedType.BStr)]
			get;
		}
		
		/// <summary>
		/// The hook is marshalled as an IDispatch pointer, so whatever object is passed must be
		/// exposable to COM through IDispatch.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void OnCreate([In] [MarshalAs(UnmanagedType.IDispatch)] object Hook);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void OnClick();

		#endregion
	}
	
	/// <summary>
	/// Lists both IMdElementCtrl and IMdElementEditor, so one instance can be initialized against a
	/// parent editor and can also act as the editor that other controls register with.
	/// </summary>
	[ComImport]
	[Guid("EEE084C7-C330-443f-A137-CBFCE8A248A3")]
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	public class LreEventPropertiesCtrlClass : ILreEventPropertiesCtrl, LreEventPropertiesCtrl, IMdElementCtrl, IMdElementEditor
	{
		#region Methods

		/// <summary>
		/// Receives the parent editor together with the property name and dependency string, the
		/// same three values a parent passes to RegisterControl.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Initialize([In] [MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In] [MarshalAs(UnmanagedType.BStr)] string propname, [In] [MarshalAs(UnmanagedType.BStr)] string dependencies);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Uninitialize();
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Refresh();
		
		/// <summary>
		/// This editor-side registration sits on the same object as the control-side Initialize
		/// above, so the instance plays both roles through separate interface slots.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void RegisterControl([In] [MarshalAs(UnmanagedType.Interface)] IMdElementCtrl ctrl, [In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.BStr)] string dependencies);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void UnregisterControls();
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void ApplyChanges();
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void OnElementChanged();
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern ESRI.ArcGIS.Geoprocessing.esriMdDirection GetDirection([In, MarshalAs(UnmanagedType.BStr)] string propname);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return:MarshalAs(UnmanagedType.Interface)]
		public virtual extern ESRI.ArcGIS.Geodatabase.IGPDataType GetDataType([In, MarshalAs(UnmanagedType.BStr)] string propname);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return:MarshalAs(UnmanagedType.Interface)]
		public virtual extern ESRI.ArcGIS.Geodatabase.IGPDomain GetDomain([In, MarshalAs(UnmanagedType.BStr)] string propname);
		
		/// <summary>
		/// The attribute order here differs from the other getters, but [MarshalAs(BStr), In] and
		/// [In, MarshalAs(BStr)] marshal the string identically.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return:MarshalAs(UnmanagedType.Interface)]
		public virtual extern ESRI.ArcGIS.Geodatabase.IGPValue GetValue([MarshalAs(UnmanagedType.BStr), In()]string propname);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void SetValue([In, MarshalAs(UnmanagedType.BStr)] string propname, [In, MarshalAs(UnmanagedType.Interface)] ESRI.ArcGIS.Geodatabase.IGPValue value);

		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern bool GetEnabled([In, MarshalAs(UnmanagedType.BStr)] string propname);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return:MarshalAs(UnmanagedType.Interface)]
		public virtual extern ESRI.ArcGIS.Geodatabase.IEnumGPValue GetChoiceList([In, MarshalAs(UnmanagedType.Interface)] ESRI.ArcGIS.Geodatabase.IGPDataType pDataType, [In, MarshalAs(UnmanagedType.Interface)] ESRI.ArcGIS.Geodatabase.IGPDomain pDomain);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return:MarshalAs(UnmanagedType.Interface)]
		public virtual extern ESRI.ArcGIS.Geodatabase.IGPMessage GetMessage([In, MarshalAs(UnmanagedType.BStr)] string propname);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[return:MarshalAs(UnmanagedType.BStr)]
		public virtual extern string GetDisplayName([In, MarshalAs(UnmanagedType.BStr)] string propname);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void ShowHelp([In, ComAliasName("ESRI.ArcGIS.esriSystem.OLE_HANDLE")] int parent);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void EditEnvironments([In, ComAliasName("ESRI.ArcGIS.esriSystem.OLE_HANDLE")] int parent);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return:MarshalAs(UnmanagedType.Interface)]
		public virtual extern IEnumMDControls GetRegisteredControls();
		#endregion
	}
	
	/// <summary>
	/// Like each Md*CtrlClass that follows, this declares only the three IMdElementCtrl members, so
	/// it attaches to an editor but offers no editor methods of its own.
	/// </summary>
	[ComImport]
	[Guid("E1CD8AFA-D2DB-11d5-A69B-0008C711C8C1")]
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	public class MdArcInfoItemCtrlClass : IMdArcInfoItemCtrl, MdArcInfoItemCtrl, IMdElementCtrl
	{
		#region Methods

		/// <summary>
		/// The editor argument is typed as IMdElementEditor, so any object that exposes that
		/// interface can host this control, including LreEventPropertiesCtrlClass.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Initialize([In] [MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In] [MarshalAs(UnmanagedType.BStr)] string propname, [In] [MarshalAs(UnmanagedType.BStr)] string dependencies);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Uninitialize();
		
		/// <summary>
		/// Takes no arguments, so the control has to rely on the editor and property name it was
		/// given in Initialize.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Refresh();
		#endregion
	}
	
	/// <summary>
	/// Creatable through new by its GUID, the same way as the single-item control above; only the
	/// coclass GUID and the listed control interface differ between these classes.
	/// </summary>
	[ComImport]
	[Guid("FB9679EE-25CE-4C88-A260-237CC40C8043")]
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	public class MdArcInfoItemListCtrlClass : IMdArcInfoItemListCtrl, MdArcInfoItemListCtrl, IMdElementCtrl
	{
		#region Methods

		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Initialize([In] [MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In] [MarshalAs(UnmanagedType.BStr)] string propname, [In] [MarshalAs(UnmanagedType.BStr)] string dependencies);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Uninitialize();
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Refresh();
		#endregion
	}
	
	/// <summary>
	/// The member set is identical to the other Md*CtrlClass classes, so code that drives controls
	/// through IMdElementCtrl can treat this one the same way.
	/// </summary>
	[ComImport]
	[Guid("5F82A2CE-870E-4db3-9642-06F553DA494C")]
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	public class MdAreaUnitCtrlClass : IMdAreaUnitCtrl, MdAreaUnitCtrl, IMdElementCtrl
	{
		#region Methods

		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Initialize([In] [MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In] [MarshalAs(UnmanagedType.BStr)] string propname, [In] [MarshalAs(UnmanagedType.BStr)] string dependencies);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Uninitialize();
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Refresh();
		#endregion
	}
	
	/// <summary>
	/// Its three extern members follow the same Initialize, Uninitialize, Refresh signatures as
	/// every other element control class in this namespace.
	/// </summary>
	[ComImport]
	[Guid("989ED709-5E54-47E8-B534-2DDEBE1CCCBF")]
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	public class MdAssignFieldAliasCtrlClass : IMdAssignFieldAliasCtrl, MdAssignFieldAliasCtrl, IMdElementCtrl
	{
		#region Methods

		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Initialize([In] [MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In] [MarshalAs(UnmanagedType.BStr)] string propname, [In] [MarshalAs(UnmanagedType.BStr)] string dependencies);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Uninitialize();
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Refresh();
		#endregion
	}
	
	/// <summary>
	/// Listing IMdElementCtrl after the class-specific interfaces does not change dispatch; each
	/// extern member is routed to the matching COM interface method.
	/// </summary>
	[ComImport]
	[Guid("C2BC7F14-19A1-480F-9B53-B21B1EBA8FA6")]
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	public class MdBatchCtrlClass : IMdBatchCtrl, MdBatchCtrl, IMdElementCtrl
	{
		#region Methods

		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Initialize([In] [MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In] [MarshalAs(UnmanagedType.BStr)] string propname, [In] [MarshalAs(UnmanagedType.BStr)] string dependencies);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Uninitialize();
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Refresh();
		#endregion
	}
	
	/// <summary>
	/// Declared with ClassInterfaceType.None like its siblings, so a caller reaches Initialize,
	/// Uninitialize and Refresh through IMdElementCtrl or the object itself, not through a
	/// generated class interface.
	/// </summary>
	[ComImport]
	[Guid("330553DC-A5FD-11D5-A682-0008C711C8C1")]
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	public class MdBooleanCtrlClass : IMdBooleanCtrl, MdBooleanCtrl, IMdElementCtrl
	{
		#region Methods

		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Initialize([In] [MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In] [MarshalAs(UnmanagedType.BStr)] string propname, [In] [MarshalAs(UnmanagedType.BStr)] string dependencies);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Uninitialize();
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Refresh();
		#endregion
	}
	
	/// <summary>
	/// This is the last element control class here and has the same binding pattern as the others.
	/// </summary>
	[ComImport]
	[Guid("60309940-2655-4C80-AFDC-CF7B0B98D341")]
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	public class MdCLFieldMapCtrlClass : IMdCLFieldMapCtrl, MdCLFieldMapCtrl, IMdElementCtrl
	{
		#region Methods

		/// <summary>
		/// The propname and dependencies strings are marshalled as BSTRs, matching the editor's
		/// RegisterControl parameters.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Initialize([In] [MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In] [MarshalAs(UnmanagedType.BStr)] string propname, [In] [MarshalAs(UnmanagedType.BStr)] string dependencies);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Uninitialize();
		
		/// <summary>
		/// Like every Refresh in this namespace, it takes no arguments and returns nothing, so any
		/// failure reaches managed code only as an exception from the COM call.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Refresh();
		#endregion
	}
}
