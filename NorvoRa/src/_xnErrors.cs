/*
 * Declares the dual COM interface of the error-handling object. Its central call takes a VBA
 * ErrObject plus the calling application, module and function names, and answers with an
 * eErrorsManagement value. Callers reach members either by vtable slot in declaration order or by
 * DispId, so neither the order nor the ids may change.
 */
namespace NorvoRa
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using VBA;

    [ComImport, TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FHidden), Guid("831D0AE3-A621-4D9E-9E0C-6A988AAC60D3")]
    public interface _xnErrors
    {
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030010)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string WhoCreatedMe();
        /// <summary>
        /// bCustom is optional and is false when the caller leaves it out.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030011)]
        eErrorsManagement Monitoring([In, MarshalAs(UnmanagedType.Interface)] ErrObject objError, [In, MarshalAs(UnmanagedType.IDispatch)] object objApp, [In, MarshalAs(UnmanagedType.BStr)] string sModuleName, [In, MarshalAs(UnmanagedType.BStr)] string sFunctionName, [In, Optional, DefaultParameterValue(false)] bool bCustom);
        [DispId(0x60030012), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void ClearError();
        /// <summary>
        /// This is a COM method with its own DispId; as an interface member it is unrelated to the
        /// .NET finalizer.
        /// </summary>
        [DispId(0x6003001c), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Finalize();
    }
}
