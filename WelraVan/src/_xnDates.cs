namespace WelraVan
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, TypeLibType(0x10d0), Guid("542D4AD3-1387-4420-BC32-0D5CFE079629")]
    public interface _xnDates
    {
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030000)]
        string xnWhoCreatedMe();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030001)]
        DateTime xnLastDayOfMonth([In, Optional, DateTimeConstant(599264352000000000L)] DateTime dtDate);
        [DispId(0x60030002), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        DateTime xnLastDayOfWeek([In, Optional, DateTimeConstant(599264352000000000L)] DateTime dtDate);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030003)]
        DateTime xnFirstDayOfWeek([In, Optional, DateTimeConstant(599264352000000000L)] DateTime dtDate);
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(0x60030004), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        string xnSerialDate([In, MarshalAs(UnmanagedType.Struct)] object vDateTime);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030005)]
        DateTime xnTimeRound([In] DateTime dtDate, [In] int iRoundMinutes, [In, Optional] bool bRoundDefect);
        [DispId(0x60030006), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        DateTime xnDateFromDateTime([In, MarshalAs(UnmanagedType.Struct)] object vDateTime);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030007)]
        bool xnIsValidDate([In, MarshalAs(UnmanagedType.Struct)] object Value);
        [DispId(0x60030008), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int xnMonthToNumber([In, MarshalAs(UnmanagedType.Struct)] object vValue);
    }
}
