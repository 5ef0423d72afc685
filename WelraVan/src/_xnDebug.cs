namespace WelraVan
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, Guid("03865956-7C2F-493B-8B78-1E4C641F2BC5"), TypeLibType(0x10d0)]
    public interface _xnDebug
    {
        [DispId(0x60030001), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void DebugToolTip([In, MarshalAs(UnmanagedType.IDispatch)] object xnCtr, [In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object BaseCtr);
        [DispId(0x60030002), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void FormDebugCaption([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object Form);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030003)]
        bool IsInIDE();
        [DispId(0x60030006), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void xnSendKeys([In, MarshalAs(UnmanagedType.BStr)] string sString, [In] bool bWait=false);
    }
}
