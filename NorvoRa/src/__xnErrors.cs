/*
 * Declares the outgoing event interface whose single OnError call hands subscribed sinks an error
 * number, the description, source and help texts, a help context and the last DLL error.
 */
namespace NorvoRa
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, Guid("64BA12A8-DB0E-4D01-B916-E5A8199957A6"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FHidden), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface __xnErrors
    {
        /// <summary>
        /// The source calls this through IDispatch by DispId 1, so a sink must keep that id to be
        /// reached.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig|MethodImplOptions.InternalCall), DispId(1)]
        void OnError([In] int ErrNumber, [In, MarshalAs(UnmanagedType.BStr)] string ErrDescription, [In, MarshalAs(UnmanagedType.BStr)] string ErrSource, [In, MarshalAs(UnmanagedType.BStr)] string ErrHelpFile, [In] int ErrHelpContext, [In] int LastDllError);
    }
}
