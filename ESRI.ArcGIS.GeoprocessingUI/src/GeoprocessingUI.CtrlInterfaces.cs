/*
 * Declares pairs of COM interop types for the element controls and for the event-properties
 * control. The first type of a pair is an empty IUnknown-based interface that carries nothing but
 * an interface ID. The second is a coclass interface with the same ID; it derives from the first
 * and names its implementing class through CoClass. Writing new on a coclass interface, as in new
 * MdBooleanCtrl(), makes the runtime create the named class and return it typed as that interface.
 * Casting a control to either type of a pair asks it for one shared ID. MdFRSCtrl and MdMultiCtrl
 * take other bases and do not follow this pairing.
 */
namespace ESRI.ArcGIS.GeoprocessingUI
{
	using System;
	using System.Runtime.InteropServices;

	// The control-specific interfaces of the Md*CtrlClass/Lre*CtrlClass classes and their coclass
	// interfaces. No class carries a member of its own for them (every extern member of those classes
	// belongs to IMdElementCtrl, IMdElementEditor or IMdFRSCtrl), so they are empty. The GUIDs were
	// generated for this project; a coclass interface takes the GUID of its default interface.

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("7A9FBDE2-72EC-48CE-8B9C-40E343574088")]
	public interface ILreEventPropertiesCtrl
	{
	}

	/// <summary>
	/// Coclass interface of the event-properties control. It declares no InterfaceType attribute
	/// and adds no members, so only two things about it have any effect. The first is its GUID,
	/// copied from ILreEventPropertiesCtrl. The second is its CoClass target, which new
	/// LreEventPropertiesCtrl() instantiates.
	/// </summary>
	[ComImport]
	[Guid("7A9FBDE2-72EC-48CE-8B9C-40E343574088")]
	[CoClass(typeof(LreEventPropertiesCtrlClass))]
	public interface LreEventPropertiesCtrl : ILreEventPropertiesCtrl
	{
	}

	/// <summary>
	/// The vtable of an empty IUnknown interface holds just the three IUnknown slots. A cast to it
	/// therefore does no more than QueryInterface for this GUID. If the object does not answer that
	/// ID, the runtime throws InvalidCastException.
	/// </summary>
	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("9567FEF4-081E-44C6-AA94-AE560582E9B7")]
	public interface IMdArcInfoItemCtrl
	{
	}

	/// <summary>
	/// new MdArcInfoItemCtrl() creates MdArcInfoItemCtrlClass and returns it cast to this
	/// interface. The call succeeds only when the created object answers the ID it shares with
	/// IMdArcInfoItemCtrl.
	/// </summary>
	[ComImport]
	[Guid("9567FEF4-081E-44C6-AA94-AE560582E9B7")]
	[CoClass(typeof(MdArcInfoItemCtrlClass))]
	public interface MdArcInfoItemCtrl : IMdArcInfoItemCtrl
	{
	}

	/// <summary>
	/// Any methods added to an interface of this kind must follow the native vtable order after the
	/// IUnknown slots, because an IUnknown-based layout is positional. The same holds for the
	/// members of IMdElementCtrl.
	/// </summary>
	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("47747B10-DE3D-4878-867C-4145DF8F71D0")]
	public interface IMdArcInfoItemListCtrl
	{
	}

	/// <summary>
	/// This GUID equals IMdArcInfoItemListCtrl's, so a cast to either type of the pair queries one
	/// interface ID. If only one of the two GUIDs were changed, the two casts would ask the object
	/// for different interfaces.
	/// </summary>
	[ComImport]
	[Guid("47747B10-DE3D-4878-867C-4145DF8F71D0")]
	[CoClass(typeof(MdArcInfoItemListCtrlClass))]
	public interface MdArcInfoItemListCtrl : IMdArcInfoItemListCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("A57EF394-C1B7-443B-B81D-9E06E450B91D")]
	public interface IMdAreaUnitCtrl
	{
	}

	[ComImport]
	[Guid("A57EF394-C1B7-443B-B81D-9E06E450B91D")]
	[CoClass(typeof(MdAreaUnitCtrlClass))]
	public interface MdAreaUnitCtrl : IMdAreaUnitCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("3F2361AB-8C99-4837-8D5F-31F43263A234")]
	public interface IMdAssignFieldAliasCtrl
	{
	}

	[ComImport]
	[Guid("3F2361AB-8C99-4837-8D5F-31F43263A234")]
	[CoClass(typeof(MdAssignFieldAliasCtrlClass))]
	public interface MdAssignFieldAliasCtrl : IMdAssignFieldAliasCtrl
	{
	}

	/// <summary>
	/// The pairs declare no members, so neither type of a pair gives a caller anything to call.
	/// Their use is as type tests: obj is IMdBatchCtrl performs a QueryInterface and tells whether
	/// a control object is this kind.
	/// </summary>
	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("4317DB0A-6D7E-4821-ABC4-E7F467B5B0C4")]
	public interface IMdBatchCtrl
	{
	}

	[ComImport]
	[Guid("4317DB0A-6D7E-4821-ABC4-E7F467B5B0C4")]
	[CoClass(typeof(MdBatchCtrlClass))]
	public interface MdBatchCtrl : IMdBatchCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("AB5A9B47-62EF-4DCA-841F-9F407432A9E2")]
	public interface IMdBooleanCtrl
	{
	}

	[ComImport]
	[Guid("AB5A9B47-62EF-4DCA-841F-9F407432A9E2")]
	[CoClass(typeof(MdBooleanCtrlClass))]
	public interface MdBooleanCtrl : IMdBooleanCtrl
	{
	}

	/// <summary>
	/// Pairs follow ordinal, case-sensitive order of the control names. That is why
	/// MdCLFieldMapCtrl comes before MdCalculatorCtrl and MdRSCtrl comes before MdRadioCtrl.
	/// Placing a new pair by the same rule keeps it easy to find.
	/// </summary>
	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("C0AD6CA7-3C46-42F2-8EA6-5CE59CD32FB6")]
	public interface IMdCLFieldMapCtrl
	{
	}

	[ComImport]
	[Guid("C0AD6CA7-3C46-42F2-8EA6-5CE59CD32FB6")]
	[CoClass(typeof(MdCLFieldMapCtrlClass))]
	public interface MdCLFieldMapCtrl : IMdCLFieldMapCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("6DA198B7-46DA-466A-97D6-2662CFC4CF01")]
	public interface IMdCLSelectionCriteriaCtrl
	{
	}

	[ComImport]
	[Guid("6DA198B7-46DA-466A-97D6-2662CFC4CF01")]
	[CoClass(typeof(MdCLSelectionCriteriaCtrlClass))]
	public interface MdCLSelectionCriteriaCtrl : IMdCLSelectionCriteriaCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("2EE76282-BFDD-485C-A3B6-C2B2A7758BE1")]
	public interface IMdCalculatorCtrl
	{
	}

	[ComImport]
	[Guid("2EE76282-BFDD-485C-A3B6-C2B2A7758BE1")]
	[CoClass(typeof(MdCalculatorCtrlClass))]
	public interface MdCalculatorCtrl : IMdCalculatorCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("F23E7B48-40A2-485C-8385-AC5E793B8307")]
	public interface IMdCellSizeXYCtrl
	{
	}

	[ComImport]
	[Guid("F23E7B48-40A2-485C-8385-AC5E793B8307")]
	[CoClass(typeof(MdCellSizeXYCtrlClass))]
	public interface MdCellSizeXYCtrl : IMdCellSizeXYCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("753218BC-01B8-4FAC-BBDF-F3DA14E22415")]
	public interface IMdCompositeCtrl
	{
	}

	[ComImport]
	[Guid("753218BC-01B8-4FAC-BBDF-F3DA14E22415")]
	[CoClass(typeof(MdCompositeCtrlClass))]
	public interface MdCompositeCtrl : IMdCompositeCtrl
	{
	}

	/// <summary>
	/// Because this interface is empty, a maintainer can change its GUID without touching any call
	/// site. The coclass interface below must then be given the same GUID. Casts against an object
	/// that answers the old ID would begin to fail.
	/// </summary>
	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("294A52EA-B3E2-4765-B831-E0CBF83799FA")]
	public interface IMdDatasetCtrl
	{
	}

	[ComImport]
	[Guid("294A52EA-B3E2-4765-B831-E0CBF83799FA")]
	[CoClass(typeof(MdDatasetCtrlClass))]
	public interface MdDatasetCtrl : IMdDatasetCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("F6223CAA-1B48-4D89-A008-50664AD78171")]
	public interface IMdDateCtrl
	{
	}

	[ComImport]
	[Guid("F6223CAA-1B48-4D89-A008-50664AD78171")]
	[CoClass(typeof(MdDateCtrlClass))]
	public interface MdDateCtrl : IMdDateCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("E2049C0C-192B-43D2-831C-2258F0CAF4B9")]
	public interface IMdDoubleCtrl
	{
	}

	[ComImport]
	[Guid("E2049C0C-192B-43D2-831C-2258F0CAF4B9")]
	[CoClass(typeof(MdDoubleCtrlClass))]
	public interface MdDoubleCtrl : IMdDoubleCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("7777BE0E-EEFE-4E96-B0A0-5E535D766DFE")]
	public interface IMdDynamicListCtrl
	{
	}

	[ComImport]
	[Guid("7777BE0E-EEFE-4E96-B0A0-5E535D766DFE")]
	[CoClass(typeof(MdDynamicListCtrlClass))]
	public interface MdDynamicListCtrl : IMdDynamicListCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("3C6E9F17-7700-4634-8C1F-6F3A615EBDC9")]
	public interface IMdEnvSpatRefCtrl
	{
	}

	[ComImport]
	[Guid("3C6E9F17-7700-4634-8C1F-6F3A615EBDC9")]
	[CoClass(typeof(MdEnvSpatRefCtrlClass))]
	public interface MdEnvSpatRefCtrl : IMdEnvSpatRefCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("BF4D330B-03CF-490F-9B6C-A12E302E1D33")]
	public interface IMdEnvelopeCtrl
	{
	}

	[ComImport]
	[Guid("BF4D330B-03CF-490F-9B6C-A12E302E1D33")]
	[CoClass(typeof(MdEnvelopeCtrlClass))]
	public interface MdEnvelopeCtrl : IMdEnvelopeCtrl
	{
	}

	/// <summary>
	/// Extent2 sorts before Extent because the character 2 precedes C in ordinal comparison of the
	/// full names. This follows the file's ordering rule rather than the order of any numbering.
	/// </summary>
	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("88F2000D-CB10-458F-82C5-DE339E95172B")]
	public interface IMdExtent2Ctrl
	{
	}

	[ComImport]
	[Guid("88F2000D-CB10-458F-82C5-DE339E95172B")]
	[CoClass(typeof(MdExtent2CtrlClass))]
	public interface MdExtent2Ctrl : IMdExtent2Ctrl
	{
	}

	/// <summary>
	/// The same empty shape applies here. If an object answers this ID, only IUnknown is reachable
	/// through a reference typed IMdExtentCtrl.
	/// </summary>
	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("1A887BB4-A2C4-44BE-A8C0-C46320914402")]
	public interface IMdExtentCtrl
	{
	}

	[ComImport]
	[Guid("1A887BB4-A2C4-44BE-A8C0-C46320914402")]
	[CoClass(typeof(MdExtentCtrlClass))]
	public interface MdExtentCtrl : IMdExtentCtrl
	{
	}

	/// <summary>
	/// Unlike its neighbours, this coclass interface derives straight from IMdFRSCtrl and has no
	/// empty I-interface beside it. A cast to MdFRSCtrl queries its own GUID,
	/// ED108178-E553-47ab-A5EB-FD440E01A554, and the members of IMdFRSCtrl become callable on the
	/// result through inheritance. The lowercase hex digits make no difference, because Guid
	/// parsing ignores case.
	/// </summary>
	[ComImport]
	[Guid("ED108178-E553-47ab-A5EB-FD440E01A554")]
	[CoClass(typeof(MdFRSCtrlClass))]
	public interface MdFRSCtrl : IMdFRSCtrl
	{
	}

	/// <summary>
	/// Pairs resume here after MdFRSCtrl, in the same ordinal order: FRS precedes FeatureClass
	/// because R sorts before e.
	/// </summary>
	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("65F25CDB-57FF-47AF-A3F8-C119824279BB")]
	public interface IMdFeatureClassCtrl
	{
	}

	[ComImport]
	[Guid("65F25CDB-57FF-47AF-A3F8-C119824279BB")]
	[CoClass(typeof(MdFeatureClassCtrlClass))]
	public interface MdFeatureClassCtrl : IMdFeatureClassCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("B62FC304-381B-4DE4-9765-251A00BAB842")]
	public interface IMdFieldCtrl
	{
	}

	[ComImport]
	[Guid("B62FC304-381B-4DE4-9765-251A00BAB842")]
	[CoClass(typeof(MdFieldCtrlClass))]
	public interface MdFieldCtrl : IMdFieldCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("5F10B3FE-1274-4093-8FD1-2FEC584D629B")]
	public interface IMdFieldInfoCtrl
	{
	}

	[ComImport]
	[Guid("5F10B3FE-1274-4093-8FD1-2FEC584D629B")]
	[CoClass(typeof(MdFieldInfoCtrlClass))]
	public interface MdFieldInfoCtrl : IMdFieldInfoCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("A5851A37-A123-4A47-B97A-3F4DD2C8333B")]
	public interface IMdFieldListCtrl
	{
	}

	[ComImport]
	[Guid("A5851A37-A123-4A47-B97A-3F4DD2C8333B")]
	[CoClass(typeof(MdFieldListCtrlClass))]
	public interface MdFieldListCtrl : IMdFieldListCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("306AD0FA-E07D-49E2-BD5B-29E3B85697E0")]
	public interface IMdFieldMapCtrl
	{
	}

	[ComImport]
	[Guid("306AD0FA-E07D-49E2-BD5B-29E3B85697E0")]
	[CoClass(typeof(MdFieldMapCtrlClass))]
	public interface MdFieldMapCtrl : IMdFieldMapCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("0BCC3D5A-1C82-4E4D-915E-EA949CF503EF")]
	public interface IMdFileCtrl
	{
	}

	[ComImport]
	[Guid("0BCC3D5A-1C82-4E4D-915E-EA949CF503EF")]
	[CoClass(typeof(MdFileCtrlClass))]
	public interface MdFileCtrl : IMdFileCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("7E4BCB78-CA01-4587-A2DB-C5DD9E73D577")]
	public interface IMdGeoTransformationCtrl
	{
	}

	[ComImport]
	[Guid("7E4BCB78-CA01-4587-A2DB-C5DD9E73D577")]
	[CoClass(typeof(MdGeoTransformationCtrlClass))]
	public interface MdGeoTransformationCtrl : IMdGeoTransformationCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("0E203154-8288-4CE8-B509-19A6FA5817A1")]
	public interface IMdGraphDataCtrl
	{
	}

	[ComImport]
	[Guid("0E203154-8288-4CE8-B509-19A6FA5817A1")]
	[CoClass(typeof(MdGraphDataCtrlClass))]
	public interface MdGraphDataCtrl : IMdGraphDataCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("70121660-9662-4D2C-AF59-1A5DB2A55A82")]
	public interface IMdInfoQueryCtrl
	{
	}

	[ComImport]
	[Guid("70121660-9662-4D2C-AF59-1A5DB2A55A82")]
	[CoClass(typeof(MdInfoQueryCtrlClass))]
	public interface MdInfoQueryCtrl : IMdInfoQueryCtrl
	{
	}

	/// <summary>
	/// LineSimplify precedes LinearUnit because S sorts before e in ordinal order. Anyone
	/// reordering these pairs by a culture-aware sort would end up with a different sequence.
	/// </summary>
	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("19E4C7C4-752E-4A85-87AD-1F9FA041A81C")]
	public interface IMdLineSimplifyCtrl
	{
	}

	[ComImport]
	[Guid("19E4C7C4-752E-4A85-87AD-1F9FA041A81C")]
	[CoClass(typeof(MdLineSimplifyCtrlClass))]
	public interface MdLineSimplifyCtrl : IMdLineSimplifyCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("A1F87632-E0BF-4015-BF39-839C4028F595")]
	public interface IMdLinearUnitCtrl
	{
	}

	[ComImport]
	[Guid("A1F87632-E0BF-4015-BF39-839C4028F595")]
	[CoClass(typeof(MdLinearUnitCtrlClass))]
	public interface MdLinearUnitCtrl : IMdLinearUnitCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("64DBA819-F713-4680-8130-D3BFEA7884DC")]
	public interface IMdListCtrl
	{
	}

	[ComImport]
	[Guid("64DBA819-F713-4680-8130-D3BFEA7884DC")]
	[CoClass(typeof(MdListCtrlClass))]
	public interface MdListCtrl : IMdListCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("74C9B3EE-9CA0-4A64-A6EA-4F5C16C369F6")]
	public interface IMdLocaleIDCtrl
	{
	}

	[ComImport]
	[Guid("74C9B3EE-9CA0-4A64-A6EA-4F5C16C369F6")]
	[CoClass(typeof(MdLocaleIDCtrlClass))]
	public interface MdLocaleIDCtrl : IMdLocaleIDCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("0AE5CE3C-EB9A-48C5-A289-862B510EB9EF")]
	public interface IMdLocatorStyleCtrl
	{
	}

	[ComImport]
	[Guid("0AE5CE3C-EB9A-48C5-A289-862B510EB9EF")]
	[CoClass(typeof(MdLocatorStyleCtrlClass))]
	public interface MdLocatorStyleCtrl : IMdLocatorStyleCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("28D76E2F-6FA8-490B-BEF4-0D86FC9EFA93")]
	public interface IMdLongCtrl
	{
	}

	[ComImport]
	[Guid("28D76E2F-6FA8-490B-BEF4-0D86FC9EFA93")]
	[CoClass(typeof(MdLongCtrlClass))]
	public interface MdLongCtrl : IMdLongCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("E8413A58-B4EF-47FC-AD4F-F7B3953D87B2")]
	public interface IMdMDFuncNamesCtrl
	{
	}

	[ComImport]
	[Guid("E8413A58-B4EF-47FC-AD4F-F7B3953D87B2")]
	[CoClass(typeof(MdMDFuncNamesCtrlClass))]
	public interface MdMDFuncNamesCtrl : IMdMDFuncNamesCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("0E5D91D5-BFC0-4275-9DEA-F82DD3221A0D")]
	public interface IMdMDomainCtrl
	{
	}

	[ComImport]
	[Guid("0E5D91D5-BFC0-4275-9DEA-F82DD3221A0D")]
	[CoClass(typeof(MdMDomainCtrlClass))]
	public interface MdMDomainCtrl : IMdMDomainCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("77C7BFB3-E579-48EF-BBC4-0C9AE178C7DD")]
	public interface IMdMakeQueryTableCtrl
	{
	}

	[ComImport]
	[Guid("77C7BFB3-E579-48EF-BBC4-0C9AE178C7DD")]
	[CoClass(typeof(MdMakeQueryTableCtrlClass))]
	public interface MdMakeQueryTableCtrl : IMdMakeQueryTableCtrl
	{
	}

	/// <summary>
	/// No coclass interface in this file derives from IMdMultiCtrl. MdMultiCtrl, just below, takes
	/// a different base and a different GUID. A reference to the multi control is therefore not
	/// IMdMultiCtrl typed unless it is cast to this interface explicitly.
	/// </summary>
	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("89599437-C2B3-4239-BD98-4D9C683A0223")]
	public interface IMdMultiCtrl
	{
	}

	/// <summary>
	/// new MdMultiCtrl() creates MdMultiCtrlClass and queries E85E3FD0-0C42-44aa-9ACA-715CCD9CC588,
	/// not IMdMultiCtrl's ID. The result carries the members of IMdElementEditor. A caller that
	/// needs IMdMultiCtrl must cast separately, and that cast performs its own QueryInterface.
	/// </summary>
	[ComImport]
	[Guid("E85E3FD0-0C42-44aa-9ACA-715CCD9CC588")]
	[CoClass(typeof(MdMultiCtrlClass))]
	public interface MdMultiCtrl : IMdElementEditor
	{
	}

	/// <summary>
	/// The password control follows the empty pattern as well. Nothing here declares how it stores
	/// or returns the entered text; that is left to the members of IMdElementCtrl and
	/// IMdElementEditor on the implementing class.
	/// </summary>
	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("0A4BB746-D033-4E18-8E6A-4680B791864E")]
	public interface IMdPasswordCtrl
	{
	}

	[ComImport]
	[Guid("0A4BB746-D033-4E18-8E6A-4680B791864E")]
	[CoClass(typeof(MdPasswordCtrlClass))]
	public interface MdPasswordCtrl : IMdPasswordCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("DC0BD1AE-D6FF-4664-A3F3-C9AC8B6E9E12")]
	public interface IMdPointCtrl
	{
	}

	[ComImport]
	[Guid("DC0BD1AE-D6FF-4664-A3F3-C9AC8B6E9E12")]
	[CoClass(typeof(MdPointCtrlClass))]
	public interface MdPointCtrl : IMdPointCtrl
	{
	}

	/// <summary>
	/// RS sorts before Radio because S precedes a in ordinal comparison. That places this pair
	/// ahead of the radio and random pairs.
	/// </summary>
	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("3096BE67-4B55-42F3-8D22-31DA53650813")]
	public interface IMdRSCtrl
	{
	}

	[ComImport]
	[Guid("3096BE67-4B55-42F3-8D22-31DA53650813")]
	[CoClass(typeof(MdRSCtrlClass))]
	public interface MdRSCtrl : IMdRSCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("A6F04961-B2A3-4B55-9C24-96AAB628B82C")]
	public interface IMdRadioCtrl
	{
	}

	[ComImport]
	[Guid("A6F04961-B2A3-4B55-9C24-96AAB628B82C")]
	[CoClass(typeof(MdRadioCtrlClass))]
	public interface MdRadioCtrl : IMdRadioCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("A35B7A2C-2A95-4A2E-BA94-314319350608")]
	public interface IMdRandomDistributionCtrl
	{
	}

	[ComImport]
	[Guid("A35B7A2C-2A95-4A2E-BA94-314319350608")]
	[CoClass(typeof(MdRandomDistributionCtrlClass))]
	public interface MdRandomDistributionCtrl : IMdRandomDistributionCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("7569BEE5-B865-48FF-B587-961EFB88D437")]
	public interface IMdRandomGeneratorCtrl
	{
	}

	[ComImport]
	[Guid("7569BEE5-B865-48FF-B587-961EFB88D437")]
	[CoClass(typeof(MdRandomGeneratorCtrlClass))]
	public interface MdRandomGeneratorCtrl : IMdRandomGeneratorCtrl
	{
	}

	/// <summary>
	/// The four raster GDB environment pairs sort together by their shared prefix: Compression,
	/// Pyramid, Statistics and TileSize. Each pair again has one GUID shared by both of its types.
	/// </summary>
	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("AA1F78E6-2DD7-4ADC-B5D8-217BE1813987")]
	public interface IMdRasterGDBEnvCompressionCtrl
	{
	}

	[ComImport]
	[Guid("AA1F78E6-2DD7-4ADC-B5D8-217BE1813987")]
	[CoClass(typeof(MdRasterGDBEnvCompressionCtrlClass))]
	public interface MdRasterGDBEnvCompressionCtrl : IMdRasterGDBEnvCompressionCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("CCDB859B-6AFC-4687-B4BF-52F561480210")]
	public interface IMdRasterGDBEnvPyramidCtrl
	{
	}

	[ComImport]
	[Guid("CCDB859B-6AFC-4687-B4BF-52F561480210")]
	[CoClass(typeof(MdRasterGDBEnvPyramidCtrlClass))]
	public interface MdRasterGDBEnvPyramidCtrl : IMdRasterGDBEnvPyramidCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("24DCBD05-E3EA-4A08-82D4-8A3B9703A050")]
	public interface IMdRasterGDBEnvStatisticsCtrl
	{
	}

	[ComImport]
	[Guid("24DCBD05-E3EA-4A08-82D4-8A3B9703A050")]
	[CoClass(typeof(MdRasterGDBEnvStatisticsCtrlClass))]
	public interface MdRasterGDBEnvStatisticsCtrl : IMdRasterGDBEnvStatisticsCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("92A8D41F-662E-471D-B69E-EF782AFF4930")]
	public interface IMdRasterGDBEnvTileSizeCtrl
	{
	}

	[ComImport]
	[Guid("92A8D41F-662E-471D-B69E-EF782AFF4930")]
	[CoClass(typeof(MdRasterGDBEnvTileSizeCtrlClass))]
	public interface MdRasterGDBEnvTileSizeCtrl : IMdRasterGDBEnvTileSizeCtrl
	{
	}

	/// <summary>
	/// A cast with the as operator to an empty interface such as this one yields null instead of
	/// throwing when QueryInterface fails. This makes as the gentler way to test a control's kind.
	/// </summary>
	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("D53D2E60-0915-4E67-B6F3-161F050D12FE")]
	public interface IMdRasterInputCtrl
	{
	}

	[ComImport]
	[Guid("D53D2E60-0915-4E67-B6F3-161F050D12FE")]
	[CoClass(typeof(MdRasterInputCtrlClass))]
	public interface MdRasterInputCtrl : IMdRasterInputCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("218694B7-E20E-476F-83DC-7CB9A48F4EE9")]
	public interface IMdRasterTypeCtrl
	{
	}

	[ComImport]
	[Guid("218694B7-E20E-476F-83DC-7CB9A48F4EE9")]
	[CoClass(typeof(MdRasterTypeCtrlClass))]
	public interface MdRasterTypeCtrl : IMdRasterTypeCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("EDE2AC94-75EB-4113-9779-481BBAD500C6")]
	public interface IMdSimpleTableCtrl
	{
	}

	[ComImport]
	[Guid("EDE2AC94-75EB-4113-9779-481BBAD500C6")]
	[CoClass(typeof(MdSimpleTableCtrlClass))]
	public interface MdSimpleTableCtrl : IMdSimpleTableCtrl
	{
	}

	/// <summary>
	/// The slider pair declares no range or value members. Whatever such values the slider holds
	/// reach callers only through the element-control and element-editor interfaces of
	/// MdSliderCtrlClass.
	/// </summary>
	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("EC59A309-6641-47A6-A452-D08C1388A4AC")]
	public interface IMdSliderCtrl
	{
	}

	[ComImport]
	[Guid("EC59A309-6641-47A6-A452-D08C1388A4AC")]
	[CoClass(typeof(MdSliderCtrlClass))]
	public interface MdSliderCtrl : IMdSliderCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("DA9496B3-83FB-4AE2-A9CD-A052DF630B9A")]
	public interface IMdSpatialReferenceCtrl
	{
	}

	[ComImport]
	[Guid("DA9496B3-83FB-4AE2-A9CD-A052DF630B9A")]
	[CoClass(typeof(MdSpatialReferenceCtrlClass))]
	public interface MdSpatialReferenceCtrl : IMdSpatialReferenceCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("B9F5738F-758E-4634-8C8B-3B91259FB6DD")]
	public interface IMdStaticTextCtrl
	{
	}

	[ComImport]
	[Guid("B9F5738F-758E-4634-8C8B-3B91259FB6DD")]
	[CoClass(typeof(MdStaticTextCtrlClass))]
	public interface MdStaticTextCtrl : IMdStaticTextCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("605B473D-0A4D-449E-B2C7-D9111EB0A634")]
	public interface IMdStringCtrl
	{
	}

	[ComImport]
	[Guid("605B473D-0A4D-449E-B2C7-D9111EB0A634")]
	[CoClass(typeof(MdStringCtrlClass))]
	public interface MdStringCtrl : IMdStringCtrl
	{
	}

	/// <summary>
	/// Table sorts after String because T follows S. It also sorts before TextEditor, because a
	/// precedes e in ordinal comparison.
	/// </summary>
	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("9683AEF4-0439-4F9F-BD2B-2EAFDFAFC8D5")]
	public interface IMdTableCtrl
	{
	}

	[ComImport]
	[Guid("9683AEF4-0439-4F9F-BD2B-2EAFDFAFC8D5")]
	[CoClass(typeof(MdTableCtrlClass))]
	public interface MdTableCtrl : IMdTableCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("E03E721E-1D59-4C14-9BF7-7D24F05BEC52")]
	public interface IMdTextEditorCtrl
	{
	}

	[ComImport]
	[Guid("E03E721E-1D59-4C14-9BF7-7D24F05BEC52")]
	[CoClass(typeof(MdTextEditorCtrlClass))]
	public interface MdTextEditorCtrl : IMdTextEditorCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("E7B0F35C-D08E-422C-A578-7A8827454128")]
	public interface IMdTimeFormatCtrl
	{
	}

	[ComImport]
	[Guid("E7B0F35C-D08E-422C-A578-7A8827454128")]
	[CoClass(typeof(MdTimeFormatCtrlClass))]
	public interface MdTimeFormatCtrl : IMdTimeFormatCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("B2D95A61-2F7B-48CB-ADCC-7AE02CAE06DF")]
	public interface IMdTimeZoneCtrl
	{
	}

	[ComImport]
	[Guid("B2D95A61-2F7B-48CB-ADCC-7AE02CAE06DF")]
	[CoClass(typeof(MdTimeZoneCtrlClass))]
	public interface MdTimeZoneCtrl : IMdTimeZoneCtrl
	{
	}

	/// <summary>
	/// The value-table pair is empty like the others. Its GUID is declared twice, here and on
	/// MdValueTableCtrl, so the two strings must be kept identical when either one is edited.
	/// </summary>
	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("B69B66A0-47ED-43CB-A96F-9D65F6C5EC12")]
	public interface IMdValueTableCtrl
	{
	}

	[ComImport]
	[Guid("B69B66A0-47ED-43CB-A96F-9D65F6C5EC12")]
	[CoClass(typeof(MdValueTableCtrlClass))]
	public interface MdValueTableCtrl : IMdValueTableCtrl
	{
	}

	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("270C91C0-9BAC-45B4-B7F5-23F565BE15DD")]
	public interface IMdWhereClauseCtrl
	{
	}

	[ComImport]
	[Guid("270C91C0-9BAC-45B4-B7F5-23F565BE15DD")]
	[CoClass(typeof(MdWhereClauseCtrlClass))]
	public interface MdWhereClauseCtrl : IMdWhereClauseCtrl
	{
	}

	/// <summary>
	/// The last pair of the file. Its coclass interface closes the alphabetical run and, like most
	/// pairs, inherits the empty interface of the same GUID.
	/// </summary>
	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("CE341945-AF57-4CFD-BB33-07C33C188D6D")]
	public interface IMdXYDomainCtrl
	{
	}

	/// <summary>
	/// new MdXYDomainCtrl() creates MdXYDomainCtrlClass and returns it as this interface, after a
	/// QueryInterface for CE341945-AF57-4CFD-BB33-07C33C188D6D.
	/// </summary>
	[ComImport]
	[Guid("CE341945-AF57-4CFD-BB33-07C33C188D6D")]
	[CoClass(typeof(MdXYDomainCtrlClass))]
	public interface MdXYDomainCtrl : IMdXYDomainCtrl
	{
	}
}
