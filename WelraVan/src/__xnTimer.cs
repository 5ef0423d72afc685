using System;
using Microsoft.Win32;
using System.Security.Permissions;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;


namespace WelraVan
{
	
	
	[ComImport()]
	[Guid("2FF7E3A6-9E05-4130-B41D-43D604C0FD93")]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[TypeLibType(4240)]
	public interface __xnTimer
	{
		
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(1)]
		void OnTimer();
	}
	
	[ComVisible(false)]
	public delegate void __xnTimer_OnTimerEventHandler();
}
