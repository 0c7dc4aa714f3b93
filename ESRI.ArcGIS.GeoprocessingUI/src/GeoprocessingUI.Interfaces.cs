namespace ESRI.ArcGIS.GeoprocessingUI
{
	using System;
	using System.Runtime.CompilerServices;
	using System.Runtime.InteropServices;

	/// <summary>
	/// The element control lifecycle that every Md*CtrlClass carries: Initialize binds the control
	/// to one property of an editor, Refresh reloads it, Uninitialize unbinds. IUnknown-based like
	/// IMdElementEditor, so the member order is the vtable order. The GUID was generated for this
	/// project.
	/// </summary>
	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("B044F673-A9A8-4C2A-BC25-F14BCC3AC3AC")]
	public interface IMdElementCtrl
	{
		#region Methods
		[MethodImpl(MethodImplOptions.InternalCall)]
		void Initialize([In] [MarshalAs(UnmanagedType.Interface)] IMdElementEditor editor, [In] [MarshalAs(UnmanagedType.BStr)] string propname, [In] [MarshalAs(UnmanagedType.BStr)] string dependencies);

		[MethodImpl(MethodImplOptions.InternalCall)]
		void Uninitialize();

		[MethodImpl(MethodImplOptions.InternalCall)]
		void Refresh();
		#endregion
	}

	/// <summary>
	/// Implemented by MdDatasetCtrlClass and MdFileCtrlClass; neither carries a member for it, so
	/// it is declared empty. The GUID was generated for this project.
	/// </summary>
	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("2A8F004E-9544-4724-A5C2-2304056FCEB2")]
	public interface IMdControlSupport
	{
	}

	/// <summary>
	/// The enumerator that IMdElementEditor.GetRegisteredControls returns. No class here implements
	/// it, so it is declared empty. The GUID was generated for this project.
	/// </summary>
	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("D71A31F9-1F33-4EE0-BA04-364EFD0BE9F5")]
	public interface IEnumMDControls
	{
	}

	/// <summary>
	/// The button set of MdDefaultElementDialogClass.SetButtons. No value is named by these
	/// declarations, so none is declared.
	/// </summary>
	public enum esriElementDialogButtonType
	{
	}

	/// <summary>
	/// The dialog members of MdDefaultElementDialogClass, in the order that class carries them.
	/// The GUID was generated for this project.
	/// </summary>
	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("D1D5A650-04C1-4780-A1BC-A4191883C7D6")]
	public interface IMdElementDialog
	{
		#region Methods
		[MethodImpl(MethodImplOptions.InternalCall)]
		bool DoModal([In, ComAliasName("ESRI.ArcGIS.esriSystem.OLE_HANDLE")] int hWndParent);

		[MethodImpl(MethodImplOptions.InternalCall)]
		void Hide();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		IMdElementEditor GetDefaultElementEditor([In, MarshalAs(UnmanagedType.IUnknown)] object Element);

		[MethodImpl(MethodImplOptions.InternalCall)]
		void SetButtons([In] esriElementDialogButtonType buttons);

		[MethodImpl(MethodImplOptions.InternalCall)]
		void Show([In, ComAliasName("ESRI.ArcGIS.esriSystem.OLE_HANDLE")] int hWndParent);
		#endregion
	}

	/// <summary>
	/// The event source interface of MdDefaultElementDialogClass (its ComSourceInterfaces). The
	/// class carries no event, so it is declared empty. The GUID was generated for this project.
	/// </summary>
	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("669C2CFB-C838-4E23-AA59-DDB2F66241D4")]
	public interface IMdElementDialogEvents
	{
	}

	/// <summary>
	/// The managed event side of IMdElementDialogEvents; empty like its source interface.
	/// </summary>
	[ComVisible(false)]
	public interface IMdElementDialogEvents_Event
	{
	}

	/// <summary>
	/// Coclass interface of MdDefaultElementDialogClass: its default interface and its events.
	/// </summary>
	[ComImport]
	[Guid("D1D5A650-04C1-4780-A1BC-A4191883C7D6")]
	[CoClass(typeof(MdDefaultElementDialogClass))]
	public interface MdDefaultElementDialog : IMdElementDialog, IMdElementDialogEvents_Event
	{
	}

	/// <summary>
	/// Coclass interface of ImportScriptToolMenuItemsClass, whose default interface is the host's
	/// ICommand. The GUID was generated for this project.
	/// </summary>
	[ComImport]
	[Guid("ABC82219-BFC3-44F8-AB5A-79CA8CB60607")]
	[CoClass(typeof(ImportScriptToolMenuItemsClass))]
	public interface ImportScriptToolMenuItems : ESRI.ArcGIS.SystemUI.ICommand
	{
	}
}
