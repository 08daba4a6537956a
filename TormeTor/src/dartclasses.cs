/*
 * Binds managed classes to COM coclasses by CLSID. Each class is marked ComImport with FCanCreate,
 * so new creates the COM object and every extern InternalCall method is forwarded to that object
 * instead of running as managed code. With ClassInterfaceType.None no class interface is
 * generated, and each DispId ties a method to the matching dispatch member of the COM type. The
 * collection classes hold and return stream and HTTP variable objects, and HttpHeaderFieldsClass
 * addresses its fields by HttpLabelConstants values.
 */
using System;
using System.Collections;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace TormeTor
{
	/// <summary>
	/// Stream collection. DefaultMember Item, together with DispId 0 on Item, makes Item the
	/// default dispatch member, so late-bound callers can index the object directly. GetEnumerator
	/// sits at DispId -4, the standard COM enumerator id, and EnumeratorToEnumVariantMarshaler
	/// wraps it so foreach can walk the COM enumerator.
	/// </summary>
	[ComImport]
	[DefaultMember("Item")]
	[Guid("B22FE43C-D1E8-432A-A862-9F83D5F04732")]
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	public class DartStreamsClass : IDartStreams, DartStreams, IEnumerable
	{
		// Methods
		[MethodImpl(MethodImplOptions.InternalCall)]
		[TypeLibFunc(TypeLibFuncFlags.FRestricted)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		[DispId(-4)]
		public virtual extern IEnumerator GetEnumerator();
		/// <summary>
		/// The int Index goes straight to the COM object, which alone decides whether counting
		/// starts at 0 or 1 and what happens when the index is out of range.
		/// </summary>
		[DispId(0)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern DartStream Item(int Index);
		/// <summary>
		/// The stream crosses as an interface pointer, so any object implementing DartStream can be
		/// passed, not only DartStreamClass instances.
		/// </summary>
		[DispId(2)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Add([MarshalAs(UnmanagedType.Interface)] DartStream pStream);
		/// <summary>
		/// Takes the same kind of int index as Item and, unlike Add and Clear, hands a DartStream
		/// back to the caller.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(3)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern DartStream Remove(int Index);
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(4)]
		public virtual extern void Clear();
	}

	/// <summary>
	/// Single stream. The visible Read, Write, ReadString and ReadBytes pass data as VARIANTs
	/// (UnmanagedType.Struct). The hidden members from DispId 97 up take ref byte plus a length,
	/// which sends the native side only the address of one byte. A caller therefore passes the
	/// first element of a byte array, and the length is the only bound the COM object gets.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("0C1F87AE-AE62-11D3-911C-00105A17B608")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ComImport]
	public class DartStreamClass : IDartStream, DartStream
	{
		// Methods
		[DispId(8)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern int Read([MarshalAs(UnmanagedType.Struct)] ref object Buffer, [In, Optional] int Count);
		/// <summary>
		/// Buffer is an in-only VARIANT, whereas Read takes it by ref so the COM side can place
		/// data into it. An omitted Count reaches the COM object as 0, since C# fills an [Optional]
		/// int with its default.
		/// </summary>
		[DispId(9)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern int Write([In, MarshalAs(UnmanagedType.Struct)] object Buffer, [In, Optional] int Count);
		[DispId(10)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Clear();
		/// <summary>
		/// The marshaler converts the BSTR result to a managed string.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(11)]
		public virtual extern string ReadString([In, Optional] int Count);
		/// <summary>
		/// The result arrives as a VARIANT typed as object, so callers must cast it to whatever the
		/// COM object stored in it.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(12)]
		[return: MarshalAs(UnmanagedType.Struct)]
		public virtual extern object ReadBytes([In, Optional] int Count);
		/// <summary>
		/// FHidden only hides the member from type-library browsers; it stays callable from C#.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[DispId(97)]
		public virtual extern void SyncWrite([In] ref byte pcbuffer, [In] int lbufferlength);
		/// <summary>
		/// The handle is passed by reference, so if the COM object replaces the DartStream it
		/// points to, the caller's variable sees the new one.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(98)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		public virtual extern void AsyncRead([In] ref byte pcbuffer, [In] int lbufferlength, [In, MarshalAs(UnmanagedType.Interface)] ref DartStream handle);
		[DispId(99)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		public virtual extern void AsyncWrite([In] ref byte pcbuffer, [In] int lbufferlength);
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[DispId(100)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void MemoryRead([In] ref byte pcbuffer, [In] int lbufferlength);
		[DispId(101)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		public virtual extern void MemoryWrite([In] ref byte pcbuffer, [In] int lbufferlength);
		/// <summary>
		/// Omitting Wait passes false.
		/// </summary>
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[DispId(102)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void CRead([In] ref byte pcbuffer, [In] int lbufferlength, [In, MarshalAs(UnmanagedType.Interface)] ref DartStream handle, [In, Optional] bool Wait);
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(103)]
		public virtual extern void CWrite([In] ref byte pcbuffer, [In] int lbufferlength);
		/// <summary>
		/// put_FileNameEx and get_SizeEx are property accessors declared as plain methods, so C#
		/// code calls them by these names rather than through property syntax.
		/// </summary>
		[DispId(104)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void put_FileNameEx([In, MarshalAs(UnmanagedType.BStr)] string newVal);
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(105)]
		public virtual extern int get_SizeEx();
		/// <summary>
		/// Open receives the file name as a BSTR; OpenExisting at DispId 111 takes no argument at
		/// all.
		/// </summary>
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[DispId(109)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Open([In, MarshalAs(UnmanagedType.BStr)] string FileName);
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(110)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		public virtual extern void Close();
		[DispId(111)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void OpenExisting();
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(112)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		public virtual extern bool get_Locked();
	}

	/// <summary>
	/// String list without a DefaultMember, so late-bound callers must name Find, Remove or Add
	/// explicitly.
	/// </summary>
	[Guid("E9D55102-9683-11D2-BA68-0040053687FE")]
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ComImport]
	public class DartStringsClass : IDartStrings, DartStrings, IEnumerable
	{
		// Methods
		[MethodImpl(MethodImplOptions.InternalCall)]
		[TypeLibFunc(TypeLibFuncFlags.FRestricted)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		[DispId(-4)]
		public virtual extern IEnumerator GetEnumerator();
		/// <summary>
		/// StartAfter is an optional ref VARIANT; because it is ref, any value the COM object
		/// writes to it is visible to the caller after the call.
		/// </summary>
		[DispId(4)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern string Find([MarshalAs(UnmanagedType.BStr)] string SubString, [Optional, MarshalAs(UnmanagedType.Struct)] ref object StartAfter);
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(6)]
		public virtual extern void Clear();
		/// <summary>
		/// Index is a VARIANT passed by ref, so it can carry a number or a string, and the COM
		/// object decides how to read it.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(5)]
		public virtual extern string Remove([MarshalAs(UnmanagedType.Struct)] ref object Index);
		/// <summary>
		/// An omitted Index reaches the COM object as 0.
		/// </summary>
		[DispId(7)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Add([MarshalAs(UnmanagedType.BStr)] string Item, [Optional] int Index);
	}

	/// <summary>
	/// The lookup method here is Index at DispId 4, not an Item at DispId 0, so the class has no
	/// default dispatch member. Remove takes its VARIANT index by value, unlike
	/// DartStringsClass.Remove.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("01512C50-A0E9-11D3-9114-00105A17B608")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ComImport]
	public class HttpVariablesClass : IHttpVariables, HttpVariables, IEnumerable
	{
		// Methods
		[DispId(2)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Add([MarshalAs(UnmanagedType.Interface)] HttpVariable HttpVariable);
		[DispId(3)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Remove([MarshalAs(UnmanagedType.Struct)] object Index);
		[MethodImpl(MethodImplOptions.InternalCall)]
		[TypeLibFunc(TypeLibFuncFlags.FRestricted)]
		[DispId(-4)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		public virtual extern IEnumerator GetEnumerator();
		[DispId(4)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern HttpVariable Index(int Index);
	}

	/// <summary>
	/// Header field list keyed by HttpLabelConstants. Item at DispId 0 is the default member and
	/// returns a field as a string.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	[DefaultMember("Item")]
	[Guid("01512C56-A0E9-11D3-9114-00105A17B608")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ComImport]
	public class HttpHeaderFieldsClass : IHttpHeaderFields, HttpHeaderFields, IEnumerable
	{
		// Methods
		[DispId(0)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern string Item([In] int Index);
		/// <summary>
		/// Returns an int; an omitted Unique flag reaches the COM object as false.
		/// </summary>
		[DispId(3)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern int Add([In] HttpLabelConstants Label, [In, MarshalAs(UnmanagedType.BStr)] string Value, [Optional, In] bool Unique);
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(4)]
		public virtual extern void Clear();
		/// <summary>
		/// Label selects the header kind, and the optional Index, 0 when omitted, is passed
		/// alongside it.
		/// </summary>
		[DispId(5)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string Remove([In] HttpLabelConstants Label, [Optional, In] int Index);
		/// <summary>
		/// StartAfter is a ref int, so any value the COM object writes back is seen by the caller
		/// once the call returns.
		/// </summary>
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(6)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern string Find([In] HttpLabelConstants Label, [Optional, In, MarshalAs(UnmanagedType.BStr)] string LabelString, [In, Optional] ref int StartAfter);
		[MethodImpl(MethodImplOptions.InternalCall)]
		[TypeLibFunc(TypeLibFuncFlags.FRestricted)]
		[DispId(-4)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		public virtual extern IEnumerator GetEnumerator();
	}
}
