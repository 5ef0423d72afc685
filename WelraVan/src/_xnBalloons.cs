namespace WelraVan
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, Guid("E34A83CF-5232-4A13-B603-156312FCC8F5"), TypeLibType(0x10d0)]
    public interface _xnBalloons
    {
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(0x60030000), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        string xnWhoCreatedMe();
        [DispId(0x60030001), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void xnBalloonTip([In, MarshalAs(UnmanagedType.BStr)] string Prompt, [In] xn_eBalloonTipsFlags mFlags, [In, MarshalAs(UnmanagedType.BStr)] string Title, [In] short Time, [In, Optional, MarshalAs(UnmanagedType.IDispatch), IDispatchConstant] object objReference, [In, Out, Optional] ref float x, [In, Out, Optional] ref float y, [ComAliasName("stdole.OLE_COLOR"), In, Out, Optional] ref uint BckColor, [In, Out, Optional] ref short Intensity);
        [DispId(0x60030002), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        xn_eBalloonTipsFlags xnBalloonBox([In, MarshalAs(UnmanagedType.BStr)] string Prompt, [In] xn_eBalloonTipsFlags mFlags, [In, MarshalAs(UnmanagedType.BStr)] string Title, [In, Out, Optional] ref bool NoPointer, [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string CheckBoxText, [In, Out, Optional] ref bool Checked, [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string Button1, [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string Button2, [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string Button3, [ComAliasName("stdole.OLE_COLOR"), In, Out, Optional] ref uint BckColor, [In, Out, Optional] ref float x, [In, Out, Optional] ref float y, [In, Out, Optional] ref short Intensity);
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(0x60030003), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        string xnBalloonInput([In, MarshalAs(UnmanagedType.BStr)] string Prompt, [In] xn_eBalloonTipsFlags mFlags, [In, MarshalAs(UnmanagedType.BStr)] string Title, [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string DefaultText, [In, Out, Optional] ref bool NoPointer, [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string CheckBoxText, [In, Out, Optional] ref bool Checked, [ComAliasName("stdole.OLE_COLOR"), In, Out, Optional] ref uint BckColor, [In, Out, Optional] ref float x, [In, Out, Optional] ref float y, [In, Out, Optional] ref short Intensity);
        [DispId(0x60030004), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void xnXPBalloonTip([In, MarshalAs(UnmanagedType.IDispatch)] object targetTextBox, [In, MarshalAs(UnmanagedType.BStr)] string Title, [In, MarshalAs(UnmanagedType.BStr)] string Text, [In] xn_eBallontipIcons tipIcon, [In] bool UseMousePosition=false);
    }
}
