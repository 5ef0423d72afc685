/*
 * Declares a one-method COM interface, matched by GUID, whose call passes a BSTR string by
 * reference in both directions and returns another BSTR.
 */
namespace WelraVan
{
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;

    [System.Runtime.InteropServices.TypeLibType(4304)]
    [System.Runtime.InteropServices.Guid("F980907D-46CD-46CA-8E7A-A763A5FE4BE0")]
    [ComImport]
    public interface _xnMD5
    {
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(1610809360)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        string xnMD5([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string sValue);
    }
}
