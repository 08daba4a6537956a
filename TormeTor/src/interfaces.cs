/*
 * Declares COM interfaces for certificate stores, certificate lists and cookie lists. Each is
 * ComImport with no InterfaceType attribute, so it is treated as dual. Early-bound calls go
 * through vtable slots in declaration order and late-bound calls go by DispId, which means members
 * must keep both their order and their ids.
 */
using System;
using System.Collections;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace TormeTor
{
	/// <summary>
	/// Refresh, Find, CreateCert, DeleteCert and Load use DispIds 4, 5, 7, 8 and 9, and all four of
	/// Find's arguments are required.
	/// </summary>
	[TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
	[Guid("93D50103-C927-11D3-912C-00105A17B608")]
	[ComImport]
	public interface ICertificateStore
	{
		// Methods
		[DispId(4)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void Refresh();
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(5)]
		[return: MarshalAs(UnmanagedType.Interface)]
		Certificate Find([MarshalAs(UnmanagedType.BStr)] string Name, StoreLocationConstants Location, [MarshalAs(UnmanagedType.BStr)] string IssuedBy, [MarshalAs(UnmanagedType.BStr)] string SerialNumber);
		/// <summary>
		/// Omitted optional arguments reach the COM object as defaults: a null CACertificate,
		/// Lifetime 0, UseSignatureKey false and the zero value of ProviderConstants.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(7)]
		[return: MarshalAs(UnmanagedType.Interface)]
		Certificate CreateCert([MarshalAs(UnmanagedType.BStr)] string Name, KeyUsageConstants Usage, [MarshalAs(UnmanagedType.Interface), Optional] Certificate CACertificate, [Optional] int Lifetime, [Optional] bool UseSignatureKey, [Optional] ProviderConstants Provider);
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(8)]
		void DeleteCert([MarshalAs(UnmanagedType.Interface)] Certificate Cert);
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(9)]
		void Load([MarshalAs(UnmanagedType.BStr)] string CertFileName, [MarshalAs(UnmanagedType.BStr), Optional] string Password);
	}

	/// <summary>
	/// FHidden keeps the interface out of type-library browsers. GetEnumerator is redeclared with
	/// new so that DispId -4 and the enumerator marshaler apply to it instead of to IEnumerable's
	/// plain method.
	/// </summary>
	[Guid("93D50101-C927-11D3-912C-00105A17B608")]
	[ComImport]
	[DefaultMember("Item")]
	[TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FHidden)]
	public interface ICertificates : IEnumerable
	{
		// Properties
		[DispId(1)]
		int Count { [DispId(1)] [MethodImpl(MethodImplOptions.InternalCall)] get; }
		
		// Methods
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		[TypeLibFunc(TypeLibFuncFlags.FRestricted)]
		[DispId(-4)]
		new IEnumerator GetEnumerator();
		[DispId(0)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		Certificate Item(int Index);
	}

	[ComImport]
	[Guid("01512C53-A0E9-11D3-9114-00105A17B608")]
	[TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
	[DefaultMember("Item")]
	public partial interface ICookies : IEnumerable
	{
		// Methods
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		[DispId(-4)]
		[TypeLibFunc(TypeLibFuncFlags.FRestricted)]
		new IEnumerator GetEnumerator();
		/// <summary>
		/// Index is a VARIANT, so any value boxed as object can be passed and the COM object
		/// decides how to interpret it; Remove takes its index the same way.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0)]
		[return: MarshalAs(UnmanagedType.Interface)]
		Cookie Item([In, MarshalAs(UnmanagedType.Struct)] object Index);
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(2)]
		void Add([In, MarshalAs(UnmanagedType.Interface)] Cookie Cookie);
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[DispId(3)]
		Cookie Remove([In, MarshalAs(UnmanagedType.Struct)] object Index);
	}
}
