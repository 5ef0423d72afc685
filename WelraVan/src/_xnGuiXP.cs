/*
 * Declares a COM interface, matched to its native counterpart by GUID, whose members take device
 * contexts, window handles, colours and IDispatch form or control objects. Every call is routed by
 * the runtime through COM interop, strings cross as BSTRs, and members must keep their declared
 * order because a ComImport interface's vtable slots follow it.
 */
namespace WelraVan
{
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;

    [System.Runtime.InteropServices.TypeLibType(4304)]
    [System.Runtime.InteropServices.Guid("AE4B3887-47E4-47F4-9710-1E6A95CE4387")]
    [ComImport]
    public interface _xnGuiXP
    {
        /// <summary>
        /// Dispatch IDs run consecutively from this value, and each member's ID and position must
        /// stay in step with the native type library.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809344)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        string xnWhoCreatedMe();
        [DispId(1610809345)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool xnXPInterfaceActive();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809346)]
        bool xnInitCommonControls();
        /// <summary>
        /// Coordinates and colours cross as 32-bit ints, the end colour comes before the start
        /// colour, and omitting bVertical passes false.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809347)]
        void xnDrawGradient([In()] int hDC, [In()] int lLeft, [In()] int lTop, [In()] int lRight, [In()] int lBottom, [In()] int lEndColour, [In()] int lStartColour, [In()] bool bVertical = false);
        [DispId(1610809348)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void xnMakeTransparentControl([In()] [Out()] [MarshalAs(UnmanagedType.IDispatch)] ref object fControls);
        /// <summary>
        /// The form goes by reference as IDispatch, so the component may hand back a different
        /// object; lBckColor -1 and bResize false are used when callers omit them.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809349)]
        void xnPreparaTabs([In()] [Out()] [MarshalAs(UnmanagedType.IDispatch)] ref object objForm, [In()] int lBckColor = -1, [In()] bool bResize = false);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809350)]
        void xnPreparaTabsDeprecated([In()] [Out()] [MarshalAs(UnmanagedType.IDispatch)] ref object objForm, [In()] int lBckColor = -1, [In()] bool bResize = false);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809351)]
        void xnApplyXpTheme([In()] [Out()] [MarshalAs(UnmanagedType.IDispatch)] ref object obj, [In()] [MarshalAs(UnmanagedType.BStr)] string sClassTheme, [In()] int lPart);
        [DispId(1610809352)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        int xnGetFontsDPI();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809353)]
        double xnGetAspectRatio();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809354)]
        int xnGetSystemMetrics([In()] xn_eSystemMetrics iMetric);
        /// <summary>
        /// dLeft and dTop are in/out references, so values go in and the component's results are
        /// written back into the caller's variables.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809355)]
        void xnGetAbsolutePosition([In()] [MarshalAs(UnmanagedType.IDispatch)] object objControl, [In()] [Out()] ref double dLeft, [In()] [Out()] ref double dTop);
        [DispId(1610809356)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void xnLockWindow([In()] int hWnd);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809357)]
        void xnUnlockWindow();
    }
}
