namespace WelraVan
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, Guid("FF532E39-0163-43E4-9990-80C50D897140"), TypeLibType(0x10d0)]
    public interface _xnConvert
    {
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(0x60030000), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        string xnWhoCreatedMe();
        [return: MarshalAs(UnmanagedType.Struct)]
        [DispId(0x60030001), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        object xnCBoolean([In, MarshalAs(UnmanagedType.Struct)] object Value);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030002)]
        bool xnCBoolean_Ext([In, MarshalAs(UnmanagedType.Struct)] object Value, [In, MarshalAs(UnmanagedType.BStr)] string sTrue, [In, MarshalAs(UnmanagedType.BStr)] string sYes);
        [return: MarshalAs(UnmanagedType.Struct)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030003)]
        object xnCZero([In, MarshalAs(UnmanagedType.Struct)] object Value, [In, Optional, DefaultParameterValue(true)] bool bReturnEmpty);
        [return: MarshalAs(UnmanagedType.Struct)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030004)]
        object xnCNull([In, MarshalAs(UnmanagedType.Struct)] object Value, [In, Optional, DefaultParameterValue(true)] bool bReturnEmpty);
        [DispId(0x60030005), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        DateTime xnCDate([In, MarshalAs(UnmanagedType.Struct)] object Value);
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030006)]
        string xnCSql([In, MarshalAs(UnmanagedType.Struct)] object Value, [In] xn_eDataType iType, [In] xn_eProviderType iProviderType=xn_eProviderType.SQLServer);
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030007)]
        string xnSecToHh([In, MarshalAs(UnmanagedType.Struct)] object Value, [In, Optional, DefaultParameterValue(true)] bool bLongTime);
        [DispId(0x60030008), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int xnHhToSec([In, MarshalAs(UnmanagedType.Struct)] object Value);
        [DispId(0x60030009), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        DateTime xnExcelSecToHh([In, MarshalAs(UnmanagedType.Struct)] object Value);
        [DispId(0x6003000a), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        DateTime xnDate([In, MarshalAs(UnmanagedType.Struct)] object Value);
        [DispId(0x6003000b), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        DateTime xnTime([In, MarshalAs(UnmanagedType.Struct)] object Value);
        [DispId(0x6003000c), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        DateTime xnDateTime([In, MarshalAs(UnmanagedType.Struct)] object Value);
        [DispId(0x6003000d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        double xnCDouble([In, MarshalAs(UnmanagedType.Struct)] object Value);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003000e)]
        xn_eDataType xnGetTypeFromText([In, MarshalAs(UnmanagedType.BStr)] string sType, [In] bool bAllowUnicode=false, [In] bool bCounterAsInt=false);
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003000f)]
        string xnTextToAscii([In, MarshalAs(UnmanagedType.BStr)] string sText, [In] xn_eCodify eCodify);
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030010)]
        string xnAsciiToText([In, MarshalAs(UnmanagedType.BStr)] string sAscii);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030011)]
        double xnCKByte([In] int lSizeByte);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030012)]
        double xnGetQtaSecondary([In] double dCff, [In] double dPrimaryQta);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030013)]
        double xnGetQtaPrimary([In] double dCff, [In] double dSecondaryQta);
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030014)]
        string xnFormatFileName([In, MarshalAs(UnmanagedType.BStr)] string sFileName);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030015)]
        xn_eDataType xnGetDataTypeFromSQLTypeString([In, MarshalAs(UnmanagedType.BStr)] string sType, [In] xn_eProviderType iProviderType=xn_eProviderType.SQLServer);
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [DispId(0x60030016), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        object xnGetObjectFromPointer([In] int lObjectPointer);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030017)]
        int xnGetObjectPointer([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object objObject);
    }
}
