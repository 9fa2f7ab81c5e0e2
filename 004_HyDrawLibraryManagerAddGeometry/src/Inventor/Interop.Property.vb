' Declares late-bound COM dispatch interfaces for reading document properties. Indexing a
' PropertySets collection yields a PropertySet, indexing that yields a Property, and
' Property.Value carries the Variant payload. Both collections can also be enumerated.
Imports HyDrawLibraryManager_AddGeometry
Imports System.Runtime.InteropServices

Namespace Global.Inventor
	<Guid("73F35CC9-ED6E-11D2-B785-0060B0F159EF"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), ComImport()> _
	Public Interface [Property]
		<DispId(50339075)> _
		Property Value() As <MarshalAs(UnmanagedType.Struct)> Object
	End Interface

	<Guid("73F35CC8-ED6E-11D2-B785-0060B0F159EF"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), ComImport()> _
	Public Interface PropertySets
		Inherits System.Collections.IEnumerable

		''' <summary>
		''' DispId 0 marks Item as the COM default member, so VB code can index the collection
		''' directly, and Index is marshaled as a VARIANT.
		''' </summary>
		<DispId(0)> _
		Default ReadOnly Property Item(<[In], MarshalAs(UnmanagedType.Struct)> ByVal Index As Object) As <MarshalAs(UnmanagedType.Interface)> PropertySet
	End Interface

	<Guid("73F35CC7-ED6E-11D2-B785-0060B0F159EF"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), ComImport()> _
	Public Interface PropertySet
		Inherits System.Collections.IEnumerable

		<DispId(0)> _
		Default ReadOnly Property Item(<[In], MarshalAs(UnmanagedType.Struct)> ByVal Index As Object) As <MarshalAs(UnmanagedType.Interface)> [Property]
	End Interface
End Namespace
