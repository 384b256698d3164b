/*
 * Declares just enough of the ADSI security objects to read and change a path's access rules. A
 * security utility returns a descriptor object for a path. The descriptor's DiscretionaryAcl
 * yields an access control list that can be enumerated and that adds or removes entries. New
 * entries come from the creatable entry class, and the utility writes a descriptor back to a path.
 * Rights, path kinds, formats and entry types are passed as plain ints taken from the enums.
 */
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

// COM interop declarations of the Active DS type library (activeds.tlb) in the shape tlbimp gives
// them, limited to the types and members ACLHelper uses. The interfaces are dual; they are declared
// as dispatch interfaces so that members are called by DISPID and the unused ones can be left out.
namespace ActiveDs
{
    public enum ADS_RIGHTS_ENUM
    {
        /// <summary>
        /// 0x80000000 is above int.MaxValue, so unchecked keeps the bit pattern and the member's
        /// value is -2147483648.
        /// </summary>
        ADS_RIGHT_GENERIC_READ = unchecked((int)0x80000000),
        ADS_RIGHT_GENERIC_WRITE = 0x40000000,
        ADS_RIGHT_GENERIC_EXECUTE = 0x20000000,
        /// <summary>
        /// Each generic right is a separate bit, so they can be ORed into an AccessMask. For
        /// example, read | write gives 0xC0000000, which is negative as an int.
        /// </summary>
        ADS_RIGHT_GENERIC_ALL = 0x10000000
    }

    public enum ADS_PATHTYPE_ENUM
    {
        /// <summary>
        /// Tells the utility how to interpret the varPath argument: a file or folder, a share, or a
        /// registry key.
        /// </summary>
        ADS_PATH_FILE = 1,
        ADS_PATH_FILESHARE = 2,
        ADS_PATH_REGISTRY = 3
    }

    public enum ADS_FORMAT_ENUM
    {
        ADS_FORMAT_WINDOWS = 1
    }

    public enum ADS_ACETYPE_ENUM
    {
        ADS_ACETYPE_ACCESS_ALLOWED = 0,
        ADS_ACETYPE_ACCESS_DENIED = 1
    }

    [ComImport, Guid("A63251B2-5F21-474B-AB52-4A8EFAD10895"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IADsSecurityUtility
    {
        [DispId(2)]
        object GetSecurityDescriptor([In, MarshalAs(UnmanagedType.Struct)] object varPath, [In] int lPathFormat, [In] int lFormat);

        [DispId(3)]
        void SetSecurityDescriptor([In, MarshalAs(UnmanagedType.Struct)] object varPath, [In] int lPathFormat, [In, MarshalAs(UnmanagedType.Struct)] object varData, [In] int lDataFormat);
    }

    /// <summary>
    /// This has the same GUID as IADsSecurityUtility and a CoClass attribute, so new
    /// ADsSecurityUtility() compiles to creating an ADsSecurityUtilityClass instance.
    /// </summary>
    [ComImport, Guid("A63251B2-5F21-474B-AB52-4A8EFAD10895"), CoClass(typeof(ADsSecurityUtilityClass))]
    public interface ADsSecurityUtility : IADsSecurityUtility
    {
    }

    /// <summary>
    /// The GUID here is the class ID used to create the COM object. The extern runtime members have
    /// no managed body, and calls are forwarded to that object.
    /// </summary>
    [ComImport, Guid("F270C64A-FFB8-4AE4-85FE-3A75E5347966"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class ADsSecurityUtilityClass : ADsSecurityUtility
    {
        /// <summary>
        /// These DispIds must equal the interface's, because dispatch calls go by DISPID. A
        /// mismatch would invoke a different COM member.
        /// </summary>
        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern object GetSecurityDescriptor([In, MarshalAs(UnmanagedType.Struct)] object varPath, [In] int lPathFormat, [In] int lFormat);

        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void SetSecurityDescriptor([In, MarshalAs(UnmanagedType.Struct)] object varPath, [In] int lPathFormat, [In, MarshalAs(UnmanagedType.Struct)] object varData, [In] int lDataFormat);
    }

    [ComImport, Guid("B8C787CA-9BDD-11D0-852C-00C04FD8D503"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IADsSecurityDescriptor
    {
        /// <summary>
        /// Typed as object, so callers cast the returned IDispatch to IADsAccessControlList.
        /// </summary>
        [DispId(8)]
        object DiscretionaryAcl { [return: MarshalAs(UnmanagedType.IDispatch)] get; [param: In, MarshalAs(UnmanagedType.IDispatch)] set; }
    }

    [ComImport, Guid("B7EE91CC-9BDD-11D0-852C-00C04FD8D503"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IADsAccessControlList : IEnumerable
    {
        [DispId(5)]
        void AddAce([In, MarshalAs(UnmanagedType.IDispatch)] object pAccessControlEntry);

        [DispId(6)]
        void RemoveAce([In, MarshalAs(UnmanagedType.IDispatch)] object pAccessControlEntry);

        /// <summary>
        /// DISPID -4 is the standard new-enum member. The custom marshaler turns the returned COM
        /// enumerator into an IEnumerator, so foreach walks the entries.
        /// </summary>
        [DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new IEnumerator GetEnumerator();
    }

    [ComImport, Guid("B4F3A14C-9BDD-11D0-852C-00C04FD8D503"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IADsAccessControlEntry
    {
        /// <summary>
        /// Being an int, a mask containing the generic read bit reads back negative.
        /// </summary>
        [DispId(2)]
        int AccessMask { get; set; }

        [DispId(3)]
        int AceType { get; set; }

        [DispId(4)]
        int AceFlags { get; set; }

        [DispId(8)]
        string Trustee { [return: MarshalAs(UnmanagedType.BStr)] get; [param: In, MarshalAs(UnmanagedType.BStr)] set; }
    }

    /// <summary>
    /// Being creatable, a new entry is made with new and then filled through its properties.
    /// </summary>
    [ComImport, Guid("B75AC000-9BDD-11D0-852C-00C04FD8D503"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class AccessControlEntryClass : IADsAccessControlEntry
    {
        [DispId(2)]
        public virtual extern int AccessMask
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set;
        }

        [DispId(3)]
        public virtual extern int AceType
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set;
        }

        [DispId(4)]
        public virtual extern int AceFlags
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set;
        }

        [DispId(8)]
        public virtual extern string Trustee
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [param: In, MarshalAs(UnmanagedType.BStr)]
            set;
        }
    }
}
