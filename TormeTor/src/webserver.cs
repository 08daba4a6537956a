#pragma warning disable 1591

namespace TormeTor
{

    /// <summary>
    /// Stream Interface
    /// </summary>
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4160)))]
    [global::System.Runtime.InteropServices.GuidAttribute("0C1F87AD-AE62-11D3-911C-00105A17B608")]
    [global::System.Runtime.InteropServices.ComImportAttribute()]
    public interface IDartStream
    {
        /// <summary>
        /// A ComImport interface without an InterfaceType attribute is treated as dual, so
        /// early-bound calls use vtable slots in declaration order. Inserting, removing or
        /// reordering members shifts every later slot and breaks calls into the component.
        /// DispIdAttribute only fixes the id used by late-bound IDispatch callers. Read fills
        /// Buffer through a by-ref VARIANT, so check the value's type before casting it. Omitting
        /// the optional Count in C# passes 0, the default for an [Optional] int with no default
        /// value.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(8)]
        int Read([global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Struct)] ref object Buffer, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] int Count);

        /// <summary>
        /// Write takes Buffer as an in-only VARIANT, so nothing is copied back into the caller's
        /// variable after the call. Omitting Count passes 0, as in Read.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(9)]
        int Write([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Struct)] object Buffer, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] int Count);

        /// <summary>
        /// No member here sets PreserveSig, so a failure HRESULT from the component surfaces as a
        /// COMException rather than a return value, for this call and every other one.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(10)]
        void Clear();

        /// <summary>
        /// ReadString receives a BSTR, which the marshaler turns into a managed string and frees.
        /// Omitting Count in C# passes 0.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(11)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        string ReadString([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] int Count);

        /// <summary>
        /// ReadBytes returns its data boxed in a VARIANT as object, so callers must cast to the
        /// type the component actually returns. Unlike Read, it writes nothing into a
        /// caller-supplied buffer.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(12)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Struct)]
        object ReadBytes([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] int Count);

        /// <summary>
        /// TypeLibFunc value 64 is FHidden, which hides this member and the ones after it from type
        /// browsers but not from C# calls. A ref byte is passed as a pointer to that byte. To hand
        /// over an array, callers pass ref array[0], and lbufferlength should stay within that
        /// array so the pointer and length describe the same memory.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(97)]
        [global::System.Runtime.InteropServices.TypeLibFuncAttribute(((short)(64)))]
        void SyncWrite([global::System.Runtime.InteropServices.InAttribute()] ref byte pcbuffer, [global::System.Runtime.InteropServices.InAttribute()] int lbufferlength);

        /// <summary>
        /// AsyncRead adds a DartStream handle, passed by reference as a COM interface pointer and
        /// marked in-only, to the pointer-and-length pair used by SyncWrite.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(98)]
        [global::System.Runtime.InteropServices.TypeLibFuncAttribute(((short)(64)))]
        void AsyncRead([global::System.Runtime.InteropServices.InAttribute()] ref byte pcbuffer, [global::System.Runtime.InteropServices.InAttribute()] int lbufferlength, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ref global::TormeTor.DartStream handle);

        /// <summary>
        /// AsyncWrite has the same signature as SyncWrite and CWrite. The three differ only in the
        /// component code behind dispatch ids 97, 99 and 103, not in anything a caller passes.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(99)]
        [global::System.Runtime.InteropServices.TypeLibFuncAttribute(((short)(64)))]
        void AsyncWrite([global::System.Runtime.InteropServices.InAttribute()] ref byte pcbuffer, [global::System.Runtime.InteropServices.InAttribute()] int lbufferlength);

        /// <summary>
        /// Byte is blittable, so the referenced array element is pinned and passed directly rather
        /// than copied. Any bytes the component writes therefore land in the caller's array.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(100)]
        [global::System.Runtime.InteropServices.TypeLibFuncAttribute(((short)(64)))]
        void MemoryRead([global::System.Runtime.InteropServices.InAttribute()] ref byte pcbuffer, [global::System.Runtime.InteropServices.InAttribute()] int lbufferlength);

        /// <summary>
        /// The length is a 32-bit int, so one call covers at most int.MaxValue bytes. A negative
        /// value is not checked here and reaches the component unchanged.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(101)]
        [global::System.Runtime.InteropServices.TypeLibFuncAttribute(((short)(64)))]
        void MemoryWrite([global::System.Runtime.InteropServices.InAttribute()] ref byte pcbuffer, [global::System.Runtime.InteropServices.InAttribute()] int lbufferlength);

        /// <summary>
        /// CRead combines AsyncRead's pointer, length and DartStream handle with an optional Wait
        /// flag. A bool crosses COM as VARIANT_BOOL by default, and omitting Wait in C# passes
        /// false.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(102)]
        [global::System.Runtime.InteropServices.TypeLibFuncAttribute(((short)(64)))]
        void CRead([global::System.Runtime.InteropServices.InAttribute()] ref byte pcbuffer, [global::System.Runtime.InteropServices.InAttribute()] int lbufferlength, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ref global::TormeTor.DartStream handle, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] bool Wait);

        /// <summary>
        /// CWrite takes only pointer and length, with neither the handle nor the Wait flag of its
        /// reading partner CRead.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(103)]
        [global::System.Runtime.InteropServices.TypeLibFuncAttribute(((short)(64)))]
        void CWrite([global::System.Runtime.InteropServices.InAttribute()] ref byte pcbuffer, [global::System.Runtime.InteropServices.InAttribute()] int lbufferlength);

        /// <summary>
        /// put_FileNameEx and get_SizeEx appear as plain methods, not C# properties. Callers write
        /// stream.put_FileNameEx(name) rather than assigning a property. The string travels as a
        /// BSTR.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(104)]
        [global::System.Runtime.InteropServices.TypeLibFuncAttribute(((short)(64)))]
        void put_FileNameEx([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string newVal);

        /// <summary>
        /// get_SizeEx returns a 32-bit int, so this signature cannot report a size above
        /// int.MaxValue.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(105)]
        [global::System.Runtime.InteropServices.TypeLibFuncAttribute(((short)(64)))]
        int get_SizeEx();

        /// <summary>
        /// Open passes FileName as a BSTR and returns nothing. A failure shows up only as a
        /// COMException.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(109)]
        [global::System.Runtime.InteropServices.TypeLibFuncAttribute(((short)(64)))]
        void Open([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string FileName);

        /// <summary>
        /// Close, like OpenExisting and get_Locked below, takes no arguments. The hidden flag keeps
        /// it out of browsers, not out of reach.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(110)]
        [global::System.Runtime.InteropServices.TypeLibFuncAttribute(((short)(64)))]
        void Close();

        /// <summary>
        /// OpenExisting takes no file name, unlike Open, which receives one directly.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(111)]
        [global::System.Runtime.InteropServices.TypeLibFuncAttribute(((short)(64)))]
        void OpenExisting();

        /// <summary>
        /// get_Locked is marshaled from VARIANT_BOOL, so any nonzero value the component returns
        /// reads as true.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(112)]
        [global::System.Runtime.InteropServices.TypeLibFuncAttribute(((short)(64)))]
        bool get_Locked();
    }

    /// <summary>
    /// CoClass lets C# code write new DartStream(), which creates ManagedDartStream, the managed
    /// stream of the component's replacement. This interface shares the IID of IDartStream.
    /// </summary>
    [global::System.Runtime.InteropServices.CoClassAttribute(typeof(ManagedDartStream))]
    [global::System.Runtime.InteropServices.GuidAttribute("0C1F87AD-AE62-11D3-911C-00105A17B608")]
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4160)))]
    [global::System.Runtime.InteropServices.ComImportAttribute()]
    public interface DartStream : IDartStream
    {
    }

    /// <summary>
    /// A Collection of Streams
    /// </summary>
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4160)))]
    [global::System.Reflection.DefaultMemberAttribute("Item")]
    [global::System.Runtime.InteropServices.GuidAttribute("8243AD9B-A8D4-474D-9C44-CE20C67D4662")]
    [global::System.Runtime.InteropServices.ComImportAttribute()]
    public interface IDartStreams : global::System.Collections.IEnumerable
    {
        /// <summary>
        /// DispId -4 is DISPID_NEWENUM. The custom marshaler wraps the component's IEnumVARIANT as
        /// a .NET IEnumerator, which lets foreach walk the collection. The new modifier hides
        /// IEnumerable.GetEnumerator so this declaration is the one used. TypeLibFunc 1 marks it
        /// restricted.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(-4)]
        [global::System.Runtime.InteropServices.TypeLibFuncAttribute(((short)(1)))]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new global::System.Collections.IEnumerator GetEnumerator();

        /// <summary>
        /// Item has DispId 0, the value member. Together with DefaultMemberAttribute, this lets
        /// late-bound callers index the collection directly. C# still calls it as a method,
        /// Item(index), and the component decides whether Index starts at 0 or 1.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(0)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        global::TormeTor.DartStream Item(int Index);

        /// <summary>
        /// Add passes pStream as a COM interface pointer, so the collection receives a reference to
        /// the caller's stream object.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(2)]
        void Add([global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] global::TormeTor.DartStream pStream);

        /// <summary>
        /// Remove takes an int position and returns a DartStream, so the caller can keep using the
        /// stream it took out.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(3)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        global::TormeTor.DartStream Remove(int Index);

        /// <summary>
        /// This Clear has dispatch id 4, while IDartStream.Clear has 10. Dispatch ids are per
        /// interface, so the two never collide.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(4)]
        void Clear();
    }

    /// <summary>
    /// DartStreams has the same Guid as IDartStreams. Its CoClass attribute makes new DartStreams()
    /// create DartStreamsClass and hand it back as this interface.
    /// </summary>
    [global::System.Runtime.InteropServices.CoClassAttribute(typeof(DartStreamsClass))]
    [global::System.Runtime.InteropServices.GuidAttribute("8243AD9B-A8D4-474D-9C44-CE20C67D4662")]
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4160)))]
    [global::System.Runtime.InteropServices.ComImportAttribute()]
    public interface DartStreams : IDartStreams
    {
    }

    /// <summary>
    /// A collection of strings
    /// </summary>
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4160)))]
    [global::System.Runtime.InteropServices.GuidAttribute("E9D55101-9683-11D2-BA68-0040053687FE")]
    [global::System.Runtime.InteropServices.ComImportAttribute()]
    public interface IDartStrings : global::System.Collections.IEnumerable
    {
        /// <summary>
        /// This uses the same enumerator arrangement as IDartStreams: DISPID_NEWENUM plus the
        /// enumerator marshaler give foreach over the strings.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(-4)]
        [global::System.Runtime.InteropServices.TypeLibFuncAttribute(((short)(1)))]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new global::System.Collections.IEnumerator GetEnumerator();

        /// <summary>
        /// Find takes the text to search for and an optional by-ref StartAfter VARIANT. Omitting
        /// StartAfter in C# passes Type.Missing, which reaches the component as a missing-argument
        /// VARIANT, so it can tell an absent start apart from any real position.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(4)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        string Find([global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string SubString, [global::System.Runtime.InteropServices.OptionalAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Struct)] ref object StartAfter);

        /// <summary>
        /// Clear is declared before Remove although its dispatch id is higher (6 against 5).
        /// Declaration order sets the vtable slot and the id sets the late-bound number, and both
        /// must keep matching the component.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(6)]
        void Clear();

        /// <summary>
        /// Remove takes Index as a by-ref VARIANT, so the key can be any type the component
        /// accepts. It returns the removed string as a BSTR.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(5)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        string Remove([global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Struct)] ref object Index);

        /// <summary>
        /// Add takes the string as a BSTR and an optional int Index. Omitting Index in C# passes 0.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(7)]
        void Add([global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string Item, [global::System.Runtime.InteropServices.OptionalAttribute()] int Index);
    }

    /// <summary>
    /// DartStrings shares IDartStrings's Guid, and its CoClass makes new DartStrings() create
    /// DartStringsClass.
    /// </summary>
    [global::System.Runtime.InteropServices.CoClassAttribute(typeof(DartStringsClass))]
    [global::System.Runtime.InteropServices.GuidAttribute("E9D55101-9683-11D2-BA68-0040053687FE")]
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4160)))]
    [global::System.Runtime.InteropServices.ComImportAttribute()]
    public interface DartStrings : IDartStrings
    {
    }

    /// <summary>
    /// HTTP Header Line and fields
    /// </summary>
    [global::System.Reflection.DefaultMemberAttribute("Item")]
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4160)))]
    [global::System.Runtime.InteropServices.GuidAttribute("01512C55-A0E9-11D3-9114-00105A17B608")]
    [global::System.Runtime.InteropServices.ComImportAttribute()]
    public interface IHttpHeaderFields : global::System.Collections.IEnumerable
    {
        /// <summary>
        /// Item takes an int Index and returns that header line as a string. DispId 0 and
        /// DefaultMemberAttribute make it the collection's default member for late-bound callers.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(0)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        string Item([global::System.Runtime.InteropServices.InAttribute()] int Index);

        /// <summary>
        /// Add names the header through HttpLabelConstants, sent as its integer value, and passes
        /// the value as a BSTR. Omitting Unique passes false. The int result comes from the
        /// component.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(3)]
        int Add([global::System.Runtime.InteropServices.InAttribute()] global::TormeTor.HttpLabelConstants Label, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] [global::System.Runtime.InteropServices.InAttribute()] string Value, [global::System.Runtime.InteropServices.OptionalAttribute()] [global::System.Runtime.InteropServices.InAttribute()] bool Unique);

        /// <summary>
        /// Clear here has dispatch id 4, the same number as IDartStreams.Clear. That is harmless
        /// because ids only need to be unique within one interface.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(4)]
        void Clear();

        /// <summary>
        /// Remove selects by label plus an optional Index, which C# fills with 0 when omitted. It
        /// returns the removed text as a BSTR.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(5)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        string Remove([global::System.Runtime.InteropServices.InAttribute()] global::TormeTor.HttpLabelConstants Label, [global::System.Runtime.InteropServices.OptionalAttribute()] [global::System.Runtime.InteropServices.InAttribute()] int Index);

        /// <summary>
        /// Find matches on the label, an optional LabelString that C# fills with null, and an
        /// optional by-ref StartAfter. When StartAfter is omitted, C# supplies a temporary holding
        /// 0.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(6)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        string Find([global::System.Runtime.InteropServices.InAttribute()] global::TormeTor.HttpLabelConstants Label, [global::System.Runtime.InteropServices.OptionalAttribute()] [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string LabelString, [global::System.Runtime.InteropServices.OptionalAttribute()] [global::System.Runtime.InteropServices.InAttribute()] ref int StartAfter);

        /// <summary>
        /// GetEnumerator is declared last here, while it comes first in IDartStreams and
        /// IDartStrings. Its position must match the component's interface layout like every other
        /// member.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(-4)]
        [global::System.Runtime.InteropServices.TypeLibFuncAttribute(((short)(1)))]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new global::System.Collections.IEnumerator GetEnumerator();
    }

    /// <summary>
    /// HttpHeaderFields shares IHttpHeaderFields's Guid, and its CoClass makes new
    /// HttpHeaderFields() create HttpHeaderFieldsClass.
    /// </summary>
    [global::System.Runtime.InteropServices.CoClassAttribute(typeof(HttpHeaderFieldsClass))]
    [global::System.Runtime.InteropServices.GuidAttribute("01512C55-A0E9-11D3-9114-00105A17B608")]
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4160)))]
    [global::System.Runtime.InteropServices.ComImportAttribute()]
    public interface HttpHeaderFields : IHttpHeaderFields
    {
    }

    /// <summary>
    /// Variables
    /// </summary>
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4160)))]
    [global::System.Runtime.InteropServices.GuidAttribute("01512C4F-A0E9-11D3-9114-00105A17B608")]
    [global::System.Runtime.InteropServices.ComImportAttribute()]
    public interface IHttpVariables : global::System.Collections.IEnumerable
    {
        /// <summary>
        /// Add accepts an HttpVariable as a COM interface pointer. This collection has no
        /// DefaultMemberAttribute, so items are read through Index rather than a default Item.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(2)]
        void Add([global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] global::TormeTor.HttpVariable HttpVariable);

        /// <summary>
        /// Remove takes Index by value as an in-only VARIANT and returns nothing, unlike the other
        /// collections' Remove, which hand back the removed element.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(3)]
        void Remove([global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Struct)] object Index);

        /// <summary>
        /// This uses the same DISPID_NEWENUM enumerator as the other collections, enabling foreach
        /// over the variables.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(-4)]
        [global::System.Runtime.InteropServices.TypeLibFuncAttribute(((short)(1)))]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new global::System.Collections.IEnumerator GetEnumerator();

        /// <summary>
        /// Index is the lookup member here, with dispatch id 4 rather than 0. It takes an int
        /// position and returns an HttpVariable.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(4)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        global::TormeTor.HttpVariable Index(int Index);
    }

    /// <summary>
    /// HttpVariables shares IHttpVariables's Guid, and its CoClass makes new HttpVariables() create
    /// HttpVariablesClass.
    /// </summary>
    [global::System.Runtime.InteropServices.CoClassAttribute(typeof(HttpVariablesClass))]
    [global::System.Runtime.InteropServices.GuidAttribute("01512C4F-A0E9-11D3-9114-00105A17B608")]
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4160)))]
    [global::System.Runtime.InteropServices.ComImportAttribute()]
    public interface HttpVariables : IHttpVariables
    {
    }

    /// <summary>
    /// Response Object
    /// </summary>
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4160)))]
    [global::System.Runtime.InteropServices.GuidAttribute("E0E04094-A0F5-11D3-9114-00105A17B608")]
    [global::System.Runtime.InteropServices.ComImportAttribute()]
    public partial interface IResponse
    {
        /// <summary>
        /// Send takes no arguments. Its dispatch id 9 must stay equal to the one on
        /// ResponseClass.Send.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(9)]
        void Send();
    }

    /// <summary>
    /// Response shares IResponse's Guid, and its CoClass makes new Response() create ResponseClass.
    /// </summary>
    [global::System.Runtime.InteropServices.CoClassAttribute(typeof(ResponseClass))]
    [global::System.Runtime.InteropServices.GuidAttribute("E0E04094-A0F5-11D3-9114-00105A17B608")]
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4160)))]
    [global::System.Runtime.InteropServices.ComImportAttribute()]
    public interface Response : IResponse
    {
    }

    /// <summary>
    /// List of sessions.
    /// </summary>
    [global::System.Reflection.DefaultMemberAttribute("Item")]
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4160)))]
    [global::System.Runtime.InteropServices.GuidAttribute("E0E04090-A0F5-11D3-9114-00105A17B608")]
    [global::System.Runtime.InteropServices.ComImportAttribute()]
    public interface ISessions : global::System.Collections.IEnumerable
    {
        /// <summary>
        /// This is the same enumerator pattern again, so foreach over Sessions yields whatever
        /// items the component's IEnumVARIANT returns.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(-4)]
        [global::System.Runtime.InteropServices.TypeLibFuncAttribute(((short)(1)))]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new global::System.Collections.IEnumerator GetEnumerator();

        /// <summary>
        /// Clear sits at dispatch id 3 in this collection, with Item at 0 and Remove at 5.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(3)]
        void Clear();

        /// <summary>
        /// Item takes Index as an in-only VARIANT, so one member can accept any key type the
        /// component supports. It returns a Session interface.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(0)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        global::TormeTor.Session Item([global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Struct)] [global::System.Runtime.InteropServices.InAttribute()] object Index);

        /// <summary>
        /// Remove takes the same VARIANT key as Item and returns a Session.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(5)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        global::TormeTor.Session Remove([global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Struct)] [global::System.Runtime.InteropServices.InAttribute()] object Index);
    }

    /// <summary>
    /// Sessions shares ISessions's Guid, and its CoClass makes new Sessions() create SessionsClass.
    /// </summary>
    [global::System.Runtime.InteropServices.CoClassAttribute(typeof(SessionsClass))]
    [global::System.Runtime.InteropServices.GuidAttribute("E0E04090-A0F5-11D3-9114-00105A17B608")]
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4160)))]
    [global::System.Runtime.InteropServices.ComImportAttribute()]
    public interface Sessions : ISessions
    {
    }

    [global::System.Runtime.InteropServices.ClassInterfaceAttribute(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    [global::System.Runtime.InteropServices.GuidAttribute("E0E04095-A0F5-11D3-9114-00105A17B608")]
    [global::System.Runtime.InteropServices.ComImportAttribute()]
    public partial class ResponseClass : IResponse, Response
    {

        /// <summary>
        /// As a ComImport class, ResponseClass is created through COM from its own Guid when code
        /// calls new. The extern InternalCall member has no managed body, and the runtime forwards
        /// the call to the object's IResponse.Send. ClassInterfaceType.None exposes only the listed
        /// interfaces.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(9)]
        public virtual extern void Send();
    }

    /// <summary>
    /// A Collection of sessions
    /// </summary>
    [global::System.Reflection.DefaultMemberAttribute("Item")]
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(2)))]
    [global::System.Runtime.InteropServices.ClassInterfaceAttribute(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    [global::System.Runtime.InteropServices.GuidAttribute("E0E04091-A0F5-11D3-9114-00105A17B608")]
    [global::System.Runtime.InteropServices.ComImportAttribute()]
    public class SessionsClass : ISessions, Sessions, global::System.Collections.IEnumerable
    {
        /// <summary>
        /// TypeLibType 2 marks SessionsClass as creatable. This enumerator, like all its members,
        /// is an extern InternalCall forwarded to the COM object, and it is what foreach uses on a
        /// SessionsClass variable.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(-4)]
        [global::System.Runtime.InteropServices.TypeLibFuncAttribute(((short)(1)))]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        public virtual extern global::System.Collections.IEnumerator GetEnumerator();

        /// <summary>
        /// Clear forwards to the component's Clear with dispatch id 3, matching ISessions.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(3)]
        public virtual extern void Clear();

        /// <summary>
        /// Item forwards the VARIANT index under dispatch id 0, matching ISessions.Item.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(0)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern global::TormeTor.Session Item([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Struct)] object Index);

        /// <summary>
        /// Remove forwards the VARIANT index to the component and returns the Session it gives
        /// back.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(5)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern global::TormeTor.Session Remove([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Struct)] object Index);
    }

    [global::System.Runtime.InteropServices.ClassInterfaceAttribute(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(6)))]
    [global::System.Runtime.InteropServices.GuidAttribute("E0E04098-A0F5-11D3-9114-00105A17B608")]
    [global::System.Runtime.InteropServices.ComSourceInterfacesAttribute("TormeTor._IWebServerEvents\0\0")]
    [global::System.Runtime.InteropServices.ComImportAttribute()]
    public partial class WebServerClass : IWebServer, WebServer, _IWebServerEvents_Event
    {
        /// <summary>
        /// Type-library flags 6 mark WebServerClass as creatable and licensed. ComSourceInterfaces
        /// names _IWebServerEvents as its event source in a null-separated, double-null-terminated
        /// string. In Start, DefaultParameterValue fills omitted ports: Start() passes LocalPort
        /// 80, LocalSecurePort 443, null addresses and backlogs 0, while Start(8080) changes only
        /// LocalPort.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(9)]
        public virtual extern void Start([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] [global::System.Runtime.InteropServices.DefaultParameterValueAttribute(80)] int LocalPort, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] [global::System.Runtime.InteropServices.DefaultParameterValueAttribute(443)] int LocalSecurePort, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] string LocalAddress, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] string LocalSecureAddress, [global::System.Runtime.InteropServices.InAttribute()] int Backlog=0, [global::System.Runtime.InteropServices.InAttribute()] int SecureBacklog=0);

        /// <summary>
        /// Stop takes no arguments and forwards to the component under dispatch id 10.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(10)]
        public virtual extern void Stop();

        /// <summary>
        /// Pause has dispatch id 14, not the next number after Stop's 10. The ids must stay exactly
        /// as the component defines them.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(14)]
        public virtual extern void Pause();

        /// <summary>
        /// About uses DISPID_ABOUTBOX (-552), the standard id hosts call to show a control's about
        /// box.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(-552)]
        public virtual extern void About();

        /// <summary>
        /// Trace passes Result as a by-ref VARIANT and Send and Receive as VARIANT_BOOL. The two
        /// optional prompt strings become null when omitted, but Send and Receive must always be
        /// given.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(23)]
        public virtual extern void Trace([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Struct)] ref object Result, [global::System.Runtime.InteropServices.InAttribute()] bool Send, [global::System.Runtime.InteropServices.InAttribute()] bool Receive, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] string SendPrompt, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] string ReceivePrompt);
    }

    /// <summary>
    /// Key usage flags
    /// </summary>
    [global::System.Runtime.InteropServices.GuidAttribute("422FD1D0-C9DA-11D3-912D-00105A17B608")]
    public enum KeyUsageConstants
    {

        /// <summary>
        /// usageAll is -1, with all 32 bits set, so it tests nonzero against every other flag. Each
        /// value from usageCrlSign to usageTimeStampSigning is a single bit, so they combine with |
        /// without overlap.
        /// </summary>
        usageAll = -1,

        /// <summary>
        /// usageNone is 0, so or-ing it in changes nothing, and x &amp; usageNone is always 0.
        /// </summary>
        usageNone = 0,

        /// <summary>
        /// The enum has no FlagsAttribute, so a combination prints as a number. For example,
        /// (usageDigitalSignature | usageKeyEncipherment).ToString() gives "160", since 0x80 | 0x20
        /// = 0xA0.
        /// </summary>
        usageCrlSign = 1,

        usageOfflineCrlSign = 2,

        usageCertSign = 4,

        usageKeyAgreement = 8,

        /// <summary>
        /// Test a single usage with (value &amp; usageDataEncipherment) != 0. Comparing with ==
        /// fails as soon as any other bit is also set.
        /// </summary>
        usageDataEncipherment = 0x10,

        usageKeyEncipherment = 0x20,

        usageNonRepudiation = 0x40,

        usageDigitalSignature = 0x80,

        /// <summary>
        /// usageServerAuthentication starts the second byte at 0x100. Bits from here up to 0x8000
        /// need at least 16 bits wherever the component stores them.
        /// </summary>
        usageServerAuthentication = 0x100,

        usageClientAuthentication = 0x200,

        usageCodeSigning = 0x400,

        usageEmailProtection = 0x800,

        usageIPSecEndSystem = 0x1000,

        usageIPSecTunnel = 0x2000,

        /// <summary>
        /// usageIPSecUser is 0x4000, bit 14, leaving only bit 15 for the timestamping value that
        /// follows.
        /// </summary>
        usageIPSecUser = 0x4000,

        /// Timestamping
        usageTimeStampSigning = 0x8000,
    }

    /// <summary>
    /// TLS/ SSL protocol type
    /// </summary>
    [global::System.Runtime.InteropServices.GuidAttribute("790C3370-66E2-11D3-90F0-00105A17B608")]
    public enum ProtocolConstants
    {

        /// <summary>
        /// secureAuto is 0, so default(ProtocolConstants) and any unset field of this type read as
        /// secureAuto.
        /// </summary>
        secureAuto = 0,

        /// <summary>
        /// These values count up one at a time instead of being bits, so they must not be combined
        /// with |.
        /// </summary>
        secureSSL3 = 1,

        secureSSL2 = 2,

        securePCT = 3,

        secureTLS = 4,

        /// <summary>
        /// secureNone is 5, not 0, so a zero protocol value does not mean no security here.
        /// </summary>
        secureNone = 5,

        /// <summary>
        /// HttpAndHttps is its own code 6, not a combination of others. For example, secureNone |
        /// secureTLS gives 5 | 4 = 5, which is still secureNone.
        /// </summary>
        HttpAndHttps = 6,
    }

    /// <summary>
    /// Cryptographic service provider
    /// </summary>
    [global::System.Runtime.InteropServices.GuidAttribute("1C42C6BF-EACD-4121-A244-149F12D5FB81")]
    public enum ProviderConstants
    {

        /// <summary>
        /// providerBase is 0 and the default for this enum. Values run consecutively from 0 to 12,
        /// and casting an int outside that range is not rejected by the cast; use Enum.IsDefined to
        /// check it.
        /// </summary>
        providerBase = 0,

        providerSicrypt = 1,

        providerGemSafe = 2,

        providerBaseDSSDH = 3,

        providerBaseDSS = 4,

        providerDHSchannel = 5,

        providerEnhancedBase = 6,

        providerEnhancedDSSDH = 7,

        providerEnhancedRSAAES = 8,

        providerExchange = 9,

        providerRSASchannel = 10,

        providerStrong = 11,

        providerSchlumberger = 12,
    }

    /// <summary>
    /// Location where the certificate store is stored
    /// </summary>
    [global::System.Runtime.InteropServices.GuidAttribute("67DB7750-C9CE-11D3-912D-00105A17B608")]
    public enum StoreLocationConstants
    {

        /// <summary>
        /// locationLocalMachine is 0, so default(StoreLocationConstants) selects it. Values outside
        /// 0 to 2 pass a cast unchecked.
        /// </summary>
        locationLocalMachine = 0,

        locationCurrentUser = 1,

        locationRemote = 2,
    }

    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4160)))]
    [global::System.Runtime.InteropServices.GuidAttribute("E0E04097-A0F5-11D3-9114-00105A17B608")]
    [global::System.Runtime.InteropServices.ComImportAttribute()]
    public partial interface IWebServer
    {

        /// <summary>
        /// This Start must keep the same parameters and defaults as WebServerClass.Start. Code
        /// calling through the class binds to the class's copy, and code calling through WebServer
        /// binds to this one. Example: web.Start(LocalSecurePort: 8443) keeps LocalPort at 80.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(9)]
        void Start([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] [global::System.Runtime.InteropServices.DefaultParameterValueAttribute(80)] int LocalPort, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] [global::System.Runtime.InteropServices.DefaultParameterValueAttribute(443)] int LocalSecurePort, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] string LocalAddress, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] string LocalSecureAddress, [global::System.Runtime.InteropServices.InAttribute()] int Backlog=0, [global::System.Runtime.InteropServices.InAttribute()] int SecureBacklog=0);

        /// <summary>
        /// Stop keeps dispatch id 10, as on WebServerClass.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(10)]
        void Stop();

        /// <summary>
        /// Pause keeps dispatch id 14, as on WebServerClass.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(14)]
        void Pause();

        /// <summary>
        /// About keeps DISPID_ABOUTBOX, as on WebServerClass.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(-552)]
        void About();

        /// <summary>
        /// Trace here must keep the same parameter list and marshaling as WebServerClass.Trace,
        /// because both describe a single component method.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(23)]
        void Trace([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Struct)] ref object Result, [global::System.Runtime.InteropServices.InAttribute()] bool Send, [global::System.Runtime.InteropServices.InAttribute()] bool Receive, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] string SendPrompt, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] string ReceivePrompt);
    }

    /// <summary>
    /// WebServer shares IWebServer's Guid, and its CoClass makes new WebServer() create
    /// WebServerClass.
    /// </summary>
    [global::System.Runtime.InteropServices.CoClassAttribute(typeof(WebServerClass))]
    [global::System.Runtime.InteropServices.GuidAttribute("E0E04097-A0F5-11D3-9114-00105A17B608")]
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4160)))]
    [global::System.Runtime.InteropServices.ComImportAttribute()]
    public interface WebServer : IWebServer
    {
    }
}
#pragma warning restore 1591
