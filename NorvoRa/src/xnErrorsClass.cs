/*
 * Binds the error-handling COM class to managed code. Creating it with new activates the COM
 * object by this class GUID, and every member is an extern stub that the runtime routes to that
 * object. It implements the dual interface, the xnErrors interface and the managed event
 * interface, whose add and remove accessors attach and detach OnError handlers.
 */
namespace NorvoRa
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using VBA;

    /// <summary>
    /// The source-interface list is a null-separated string that ends in a double null. Here it
    /// names only __xnErrors as the events this class raises.
    /// </summary>
    [ComImport, ClassInterface(ClassInterfaceType.None), Guid("870F597B-A997-4652-98CF-B81266D0E99F"), TypeLibType(TypeLibTypeFlags.FCanCreate), ComSourceInterfaces("NorvoRa.__xnErrors\0\0")]
    public class xnErrorsClass : _xnErrors, xnErrors, __xnErrors_Event
    {
        [DispId(0x60030010), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string WhoCreatedMe();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030011)]
        public virtual extern eErrorsManagement Monitoring([In, MarshalAs(UnmanagedType.Interface)] ErrObject objError, [In, MarshalAs(UnmanagedType.IDispatch)] object objApp, [In, MarshalAs(UnmanagedType.BStr)] string sModuleName, [In, MarshalAs(UnmanagedType.BStr)] string sFunctionName, [In, Optional, DefaultParameterValue(false)] bool bCustom);
        [DispId(0x60030012), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void ClearError();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003001c)]
        public virtual extern void Finalize();
        /// <summary>
        /// These accessors carry no DispId, because they belong to the managed event interface
        /// rather than to the COM interface.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void add_OnError(__xnErrors_OnErrorEventHandler handler);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void remove_OnError(__xnErrors_OnErrorEventHandler handler);
    }
}
