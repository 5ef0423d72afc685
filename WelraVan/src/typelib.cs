using System.Runtime.InteropServices;

namespace WelraVan
{
	// Types of the WelraVan type library that the interfaces use; only the members used here.

	public enum xn_eBalloonTipsFlags
	{
	}

	public enum xn_eBallontipIcons
	{
	}

	public enum xn_eDataType
	{
	}

	public enum xn_eProviderType
	{
		SQLServer = 0,
	}

	public enum xn_eCodify
	{
	}

	public enum xn_eSystemMetrics
	{
	}

	public struct xn_tCollectionItem
	{
	}

	[ComEventInterface(typeof(__xnTimer), typeof(__xnTimer_EventProvider))]
	[ComVisible(false)]
	public interface __xnTimer_Event
	{
		void add_OnTimer(__xnTimer_OnTimerEventHandler handler);
		void remove_OnTimer(__xnTimer_OnTimerEventHandler handler);
	}

	[ComEventInterface(typeof(__xnDialogs), typeof(__xnDialogs_EventProvider))]
	[ComVisible(false)]
	public interface __xnDialogs_Event
	{
		void add_WMCommand(__xnDialogs_WMCommandEventHandler handler);
		void remove_WMCommand(__xnDialogs_WMCommandEventHandler handler);
		void add_InitDialog(__xnDialogs_InitDialogEventHandler handler);
		void remove_InitDialog(__xnDialogs_InitDialogEventHandler handler);
		void add_FileChange(__xnDialogs_FileChangeEventHandler handler);
		void remove_FileChange(__xnDialogs_FileChangeEventHandler handler);
		void add_FolderChange(__xnDialogs_FolderChangeEventHandler handler);
		void remove_FolderChange(__xnDialogs_FolderChangeEventHandler handler);
		void add_DialogOK(__xnDialogs_DialogOKEventHandler handler);
		void remove_DialogOK(__xnDialogs_DialogOKEventHandler handler);
		void add_TypeChange(__xnDialogs_TypeChangeEventHandler handler);
		void remove_TypeChange(__xnDialogs_TypeChangeEventHandler handler);
		void add_DialogClose(__xnDialogs_DialogCloseEventHandler handler);
		void remove_DialogClose(__xnDialogs_DialogCloseEventHandler handler);
	}
}
