using System;
using Microsoft.Win32;
using System.Security.Permissions;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;


namespace WelraVan
{
	
	
	[ComImport()]
	[Guid("A666F83D-1235-4673-8B5C-1FFCD747A253")]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[TypeLibType(4240)]
	public interface __xnDialogs
	{
		
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(1)]
		void WMCommand([In()] int hDlg, [In()] [Out()] ref  int wParam, [In()] [Out()] ref  int lParam);
		
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(2)]
		void InitDialog([In()] int hDlg);
		
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(3)]
		void FileChange([In()] int hDlg);
		
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(4)]
		void FolderChange([In()] int hDlg);
		
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(5)]
		void DialogOK([In()] [Out()] ref  bool bCancel);
		
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(6)]
		void TypeChange([In()] int hDlg);
		
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(7)]
		void DialogClose();
	}
	
	[ComVisible(false)]
	public delegate void __xnDialogs_WMCommandEventHandler([In()] int hDlg, [In()] [Out()] ref  int wParam, [In()] [Out()] ref  int lParam);
	
	[ComVisible(false)]
	public delegate void __xnDialogs_InitDialogEventHandler([In()] int hDlg);
	
	[ComVisible(false)]
	public delegate void __xnDialogs_FileChangeEventHandler([In()] int hDlg);
	
	[ComVisible(false)]
	public delegate void __xnDialogs_FolderChangeEventHandler([In()] int hDlg);
	
	[ComVisible(false)]
	public delegate void __xnDialogs_DialogOKEventHandler([In()] [Out()] ref  bool bCancel);
	
	[ComVisible(false)]
	public delegate void __xnDialogs_TypeChangeEventHandler([In()] int hDlg);
	
	[ComVisible(false)]
	public delegate void __xnDialogs_DialogCloseEventHandler();
	
}
